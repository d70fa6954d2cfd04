/*
 * Static entry points that a host calls to drive an invoice dashboard library: initialize it and
 * its database connection, create per-company temp folders, update the database schema, open forms
 * that can be re-parented into a host window, store invoices and orders, and check an XML invoice
 * against XSD schemas. LibraryInit resets LastError and the parameter object, makes sure the
 * open-form handle list exists, and calls MainDllUtl.iLibraryInit before it reads
 * MainDllUtl.dataModule for the company code. The Show methods add each new form's window handle
 * to that shared list. ValidateXML runs on its own: it parses an XML parameter string, checks the
 * file, validates it, and can show an HTML report in a modal window. LibraryExit only shuts down
 * the wkhtml wrapper.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;

using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using System.Xml;
using System.Diagnostics;
using System.Reflection;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainDll
    {
        public static ICanFire CanFire;
        /// <summary>
        /// Cleared by LibraryInit. UpdateDBRelease sets it to the exception message when the schema
        /// update throws, so callers can read it after a failed return code.
        /// </summary>
        public static string LastError;


        /// <summary>
        /// Win32 SetParent makes the form's window a child of the host window whose handle the
        /// caller passes. Each Show method and the validation report use it when parentHandle is
        /// greater than 0.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SetParent")]
        public static extern IntPtr SetParent(IntPtr hWndChild, IntPtr hWndNewParent);


        [DllImport("user32.dll", SetLastError = true)]
        private static extern IntPtr FindWindow(string lpClassName, string lpWindowName);

        [DllImport("user32.dll", EntryPoint = "FindWindow", SetLastError = true)]
        private static extern IntPtr FindWindowByCaption(IntPtr ZeroOnly, string lpWindowName);

        /// <summary>
        /// Takes an int handle, so ValidateXML has to convert its uint parentHandle before calling
        /// it.
        /// </summary>
        [DllImport("User32.dll", ExactSpelling = true, CharSet = CharSet.Auto)]
        public static extern int SetForegroundWindow(int hWnd);

        /// <summary>
        /// Builds six folders, each shaped like temp path, then a subfolder constant, then the
        /// company code. For company code "ABC", each one ends in "\ABC". Folders that already
        /// exist are skipped, so repeated calls are harmless. FetTmpPathExist records whether every
        /// folder was created.
        /// </summary>
        public static void CreateTmpPath4DownlMail(string codditta)
        {
            try
            {
                if (!Directory.Exists(Path.GetTempPath() + @"\" + FepTmpSubPathFR + "\\" + codditta))
                {
                    // Directory.CreateDirectory also creates any missing parent folders, so the
                    // subfolder level does not need to exist beforehand.
                    Directory.CreateDirectory(Path.GetTempPath() + @"\" + FepTmpSubPathFR + "\\" + codditta);
                }

                if (!Directory.Exists(Path.GetTempPath() + @"\" + FepTmpSubPathNotif + "\\" + codditta))
                {
                    Directory.CreateDirectory(Path.GetTempPath() + @"\" + FepTmpSubPathNotif + "\\" + codditta);
                }

                if (!Directory.Exists(Path.GetTempPath() + @"\" + FepTmpSubPathEsitoVarHub + "\\" + codditta))
                {
                    Directory.CreateDirectory(Path.GetTempPath() + @"\" + FepTmpSubPathEsitoVarHub + "\\" + codditta);
                }

                if (!Directory.Exists(Path.GetTempPath() + @"\" + FepTmpSubPathApp + "\\" + codditta))
                {
                    Directory.CreateDirectory(Path.GetTempPath() + @"\" + FepTmpSubPathApp + "\\" + codditta);
                }

                if (!Directory.Exists(Path.GetTempPath() + @"\" + FepTmpSubPathEsitoVHCONSE + "\\" + codditta))
                {
                    Directory.CreateDirectory(Path.GetTempPath() + @"\" + FepTmpSubPathEsitoVHCONSE + "\\" + codditta);
                }

                if (!Directory.Exists(Path.GetTempPath() + @"\" + FepTmpSubPathReportVHCONSE + "\\" + codditta))
                {
                    Directory.CreateDirectory(Path.GetTempPath() + @"\" + FepTmpSubPathReportVHCONSE + "\\" + codditta);
                }

                // Set only after all six checks pass. If one creation throws, the later folders
                // are not attempted and the ones already made are left in place.
                FetTmpPathExist = true;
            }
            catch (Exception e)
            {
                // The failure is logged and kept in the flag rather than thrown, so LibraryInit
                // continues and returns its own code.
                DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Creazione temp path per salvataggio email fallita: " + e.Message);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] CreateTmpPath4DownlMail - Creazione temp path per salvataggio email fallita: " + e.Message);
                FetTmpPathExist = false;
            }
        }

        /// <summary>
        /// Returns the code from MainDllUtl.iLibraryInit unchanged. The optional flags choose which
        /// error dialogs appear: showMsg turns all of them off, isConfig enables the table-creation
        /// message and suppresses the missing-tables one, and isStandAlone picks the wording of the
        /// advice text.
        /// </summary>
        public static int LibraryInit(string parameter, bool createtables = false, bool isConfig = false, bool showMsg = true, bool isStandAlone = false, bool isMigrateDB = false)
        {
            // A fresh parameter object is created on every initialization, replacing any earlier
            // one.
            paramXml = new ParamXmlString();

            LastError = "";
            // Creates the handle list only when it is null, so a second LibraryInit keeps the
            // handles already recorded.
            InitOpenFormList();

            // DevExpress DPI awareness is set here, before any form is built by the Show methods.
            DevExpress.XtraEditors.WindowsFormsSettings.SetDPIAware();

            // The logger folder under the common application data directory is created if it is
            // missing.
            if (!Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\AlmeDexOBVARIX\\DPSLogger"))
            {
                Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\AlmeDexOBVARIX\\DPSLogger");
            }

            // The fourth argument is always false whatever showMsg is. The dialogs below, gated by
            // showMsg, are how failures reach the user. The temp folders are then created from
            // dataModule.ConfigData.CodDitta whatever retval is.
            int retval = MainDllUtl.iLibraryInit(parameter, createtables, isConfig, false, isStandAlone, isMigrateDB);

            //Inizializzazione directory temporanea per il download delle attachments 
            CreateTmpPath4DownlMail(MainDllUtl.dataModule.ConfigData.CodDitta);

            // Only -1, -3 and -4 get a dialog here. Any other code falls through the switch
            // silently and is still returned.
            switch (retval)
            {
                // -1 is reported as a database connection error, with the code included in the
                // text.
                case -1:
                    if (showMsg) {WinControl.DPErrorMessage("Errore in fase di connessione alla base dati (codice errore " + retval.ToString() + "). Impossibile procedere!", "Fattura Elettronica Pro");}
                    break;
                // -3 means the database level does not match the application. The advice names the
                // stand-alone Configuration or the OBVARIX one, depending on isStandAlone.
                case -3:
                    if (showMsg) { if (isStandAlone) { WinControl.DPErrorMessage("Il livello di aggiornamento della base dati Fattura Elettronica Pro non è coerente con la versione dell'applicazione. Utilizzare la Configurazione.", "Fattura Elettronica Pro"); } else { WinControl.DPErrorMessage("Il livello di aggiornamento della base dati Fattura Elettronica Pro non è coerente con la versione dell'applicazione. Utilizzare la Configurazione di OBVARIX.", "Fattura Elettronica Pro"); } }
                    break;
                // -4 means the module tables are missing. The dialog is skipped when isConfig is
                // true.
                case -4:
                    if ((!isConfig) && (showMsg)) { if (isStandAlone) { WinControl.DPErrorMessage("Tabelle del modulo Fattura Elettronica Pro non esistenti. Utilizzare la Configurazione.", "Fattura Elettronica Pro"); } else { WinControl.DPErrorMessage("Tabelle del modulo Fattura Elettronica Pro non esistenti. Utilizzare la Configurazione di OBVARIX.", "Fattura Elettronica Pro"); } }
                    break;
            }

            // Codes of -10 and below are reported only in configuration mode. For example, retval
            // -12 with isConfig and showMsg both true shows "Errore -12 ..."; the same code with
            // isConfig false shows nothing.
            if ((retval <= -10) && (isConfig) && (showMsg))
            {
                WinControl.DPErrorMessage("Errore " + retval.ToString() + " in fase di creazione/aggiornamento delle tabelle della base dati dell'applicazione. Impossibile procedere!", "Fattura Elettronica Pro");
            }

            return retval;
        }

        /// <summary>
        /// Safe to call repeatedly: the list is created once and never cleared here.
        /// </summary>
        public static void InitOpenFormList()
        {
            if (openForm == null)
            {
                openForm = new List<IntPtr>();
            }
        }

        /// <summary>
        /// Starts from -1, so if RefreshSchema throws before CreateTables runs, -1 is what gets
        /// logged and returned. Otherwise the result of CreateTables(false) is returned. The error
        /// dialog appears only when a nonzero parentHandle is given, so callers that pass 0 get
        /// logs only.
        /// </summary>
        public static int UpdateDBRelease(uint parentHandle = 0)
        {
            int retval = -1;

            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] " + "UpdateDBRelease - " + "Start" + ", parentHandle: " + parentHandle.ToString());
            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, MethodBase.GetCurrentMethod().Name + " - Start" + ", parentHandle: " + parentHandle.ToString());

            try
            {
                // Initialize connects without reading the schema, which CreateTables looks the tables up in.
                MainDllUtl.dataModule.dbConnection1.RefreshSchema();
                // The return code of CreateTables becomes the method's result. This line is
                // reached only if the schema refresh above succeeded.
                retval = MainDllUtl.dataModule.CreateTables(false);
            }
            catch (Exception e)
            {
                // The message is stored before logging so the caller can inspect it once the
                // method returns.
                LastError = e.Message;

                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] " + "UpdateDBRelease - " + "Errore in aggiornamento del database: " + LastError + " (RetVal = " + retval.ToString() + ").");
                DPSLogger.WriteLog(DPSLogger.LogLevel.Error, MethodBase.GetCurrentMethod().Name + " - Errore in aggiornamento del database: " + LastError + " (RetVal = " + retval.ToString() + ").");
                
                // A parentHandle of 0 is treated as "no UI", so the failure is only logged.
                if (parentHandle != 0)
                {
                    WinControl.DPErrorMessage("Errore in aggiornamento del database: " + LastError, "Fattura Elettronica Pro");
                }
            }

            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] " + "UpdateDBRelease - " + "End" + ", parentHandle: " + parentHandle.ToString() + " RetVal: " + retval.ToString());
            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, MethodBase.GetCurrentMethod().Name + " - End" + ", parentHandle: " + parentHandle.ToString() + " RetVal: " + retval.ToString());

            return retval;
        }

        /// <summary>
        /// Always reports success. It does not close or dispose the forms whose handles are in the
        /// open-form list.
        /// </summary>
        public static int LibraryExit()
        {
            //Chiusura di wkhtml// In ogni caso si prova a chiudere wkhtml
            WkHtmlWrapper.ExitWkHtml();

            return FncRetCodeClass.Success;
        }

        /// <summary>
        /// Builds MainForm from the data module's configuration, the data module itself, the menu
        /// id and the parent handle. It then shows the form non-modally, so the method returns as
        /// soon as the form is displayed.
        /// </summary>
        public static int ShowMainForm(uint parentHandle = 0, int menuid = -1)
        {
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] " + "ShowMainForm - " + "Start" +  ", parentHandle: " + parentHandle.ToString() + ", menuid: " + menuid.ToString());
            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Start" + ", parentHandle: " + parentHandle.ToString() + ", menuid: " + menuid.ToString());

            // Reading mf.Handle in the next steps forces the window to be created, so the handle
            // passed to SetParent and stored in the list is valid before Show.
            MainForm mf = new MainForm(MainDllUtl.dataModule.ConfigData, MainDllUtl.dataModule, menuid, parentHandle);
            // With parentHandle 0 the form stays a top-level window.
            if (parentHandle > 0)
            {
                SetParent(mf.Handle, (IntPtr)parentHandle);
            }

            // The handle is recorded whether or not the form was re-parented.
            openForm.Add(mf.Handle);
            mf.Show();

            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] " + "ShowMainForm - " + "End" +  ", parentHandle: " + parentHandle.ToString() + ", menuid: " + menuid.ToString());
            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "End" + ", parentHandle: " + parentHandle.ToString() + ", menuid: " + menuid.ToString());

            return FncRetCodeClass.Success;
        }

        /// <summary>
        /// Same pattern as ShowMainForm, but for the configuration form, which receives only the
        /// data module.
        /// </summary>
        public static int ShowCfg(uint parentHandle = 0)
        {
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] " + "ShowCfg - " + "Start" + ", parentHandle: " + parentHandle.ToString());
            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Start" + ", parentHandle: " + parentHandle.ToString());

            ConfigForm cf = new ConfigForm(MainDllUtl.dataModule);
            if (parentHandle > 0)
            {
                SetParent(cf.Handle, (IntPtr)parentHandle);
            }

            openForm.Add(cf.Handle);
            cf.Show();

            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] " + "ShowCfg - " + "End" + ", parentHandle: " + parentHandle.ToString());
            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "End" + ", parentHandle: " + parentHandle.ToString());

            return FncRetCodeClass.Success;
        }

        /// <summary>
        /// Same pattern for the NSO configuration form, but it logs only through DPSLogger and
        /// writes no Trace lines.
        /// </summary>
        public static int ShowCfgNSO(uint parentHandle = 0)
        {
            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Start" + ", parentHandle: " + parentHandle.ToString());

            ConfigNSO cf = new ConfigNSO(MainDllUtl.dataModule);
            if (parentHandle > 0)
            {
                SetParent(cf.Handle, (IntPtr)parentHandle);
            }

            openForm.Add(cf.Handle);
            cf.Show();

            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "End" + ", parentHandle: " + parentHandle.ToString());

            return FncRetCodeClass.Success;
        }

        /// <summary>
        /// The manual import form is built from the tax id, skin name and UI language in the
        /// current configuration, not from the data module itself.
        /// </summary>
        public static int ShowXMLImport(uint parentHandle = 0)
        {
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] " + "ShowXMLImport - " + "Start" + ", parentHandle: " + parentHandle.ToString());
            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Start" + ", parentHandle: " + parentHandle.ToString());

            ManualImportXmlForm cf = new ManualImportXmlForm(MainDllUtl.dataModule.ConfigData.IdFisc, MainDllUtl.dataModule.ConfigData.SkinName, MainDllUtl.dataModule.ConfigData.UiLanguage);
            if (parentHandle > 0)
            {
                SetParent(cf.Handle, (IntPtr)parentHandle);
            }

            //Visualizza finestra di caricamento della fattura XML
            openForm.Add(cf.Handle);
            cf.Show();

            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] " + "ShowXMLImport - " + "End" + ", parentHandle: " + parentHandle.ToString());
            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "End" + ", parentHandle: " + parentHandle.ToString());

            return FncRetCodeClass.Success;
        }

        /// <summary>
        /// Thin pass-through. By default removeFile is true, and the call and its return code go
        /// straight to MainDllUtl.
        /// </summary>
        public static int SetInvoiceToDB(string parameter, bool removeFile = true)
        {
            return MainDllUtl.iSetInvoiceToDB(parameter, removeFile);
        }

        /// <summary>
        /// Thin pass-through for NSO orders, with the same removeFile default as invoices.
        /// </summary>
        public static int SetNSOorderToDB(string parameter, bool removeFile = true)
        {
            return MainDllUtl.iSetNSOorderToDB(parameter, removeFile);
        }

        /// <summary>
        /// Expects a parameter like
        /// &lt;PARAM&gt;&lt;FILE&gt;path&lt;/FILE&gt;&lt;ESITO&gt;C&lt;/ESITO&gt;&lt;WARN&gt;S&lt;/WARN&gt;&lt;/PARAM&gt;.
        /// Checks run in order: empty parameter, unparsable XML, empty FILE, missing file, read
        /// failure, empty content, schema path failure. Each returns its own code before any
        /// validation is done.
        /// </summary>
        public static int ValidateXML(string parameter, uint parentHandle = 0)
        {
            string vFile = "", vTipo = "", vWarn = "", path, path1;

            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Inizio esecuzione");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] " + MethodBase.GetCurrentMethod().Name + " - Inizio esecuzione");

            if (string.IsNullOrEmpty(parameter))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.Error, string.Format("Stringa xml dei parametri nulla (RetVal = {0})", FncRetCodeClass.EmptyParameterString));
                Trace.WriteLine(string.Format(MethodBase.GetCurrentMethod().Name + " - Stringa xml dei parametri nulla (RetVal = {0}).", FncRetCodeClass.EmptyParameterString));

                return FncRetCodeClass.EmptyParameterString;
            }

            //Lettura parametri di input
            XmlDocument docParam = new XmlDocument();
            // With no resolver, LoadXml does not fetch external DTDs or entities referenced in the
            // parameter string.
            docParam.XmlResolver = null;

            try
            {
                docParam.LoadXml(parameter);

                XmlNode nodeFileName = docParam.SelectSingleNode("/PARAM/FILE");
                // A missing node yields an empty string instead of null, so the later Length and
                // ToUpper calls cannot fail.
                vFile = nodeFileName != null ? nodeFileName.InnerText.Trim() : "";

                nodeFileName = docParam.SelectSingleNode("/PARAM/ESITO");
                vTipo = nodeFileName != null ? nodeFileName.InnerText.Trim() : "";

                nodeFileName = docParam.SelectSingleNode("/PARAM/WARN");
                vWarn = nodeFileName != null ? nodeFileName.InnerText.Trim() : "";
            }
            catch (Exception e)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Eccezione in lettura dei parametri: " + e.Message);
                DPSLogger.WriteLog(DPSLogger.LogLevel.Error, string.Format("Param: {0} (RetVal = {1})", parameter, FncRetCodeClass.ErrorReadingParameterString));

                Trace.WriteLine(MethodBase.GetCurrentMethod().Name + " - Eccezione in lettura dei parametri: " + e.Message);
                Trace.WriteLine(string.Format(MethodBase.GetCurrentMethod().Name + " - Param: {0} (RetVal = {1}).", parameter, FncRetCodeClass.ErrorReadingParameterString));

                return FncRetCodeClass.ErrorReadingParameterString;
            }

            // FILE is the only required node. ESITO and WARN can be absent, and they then turn off
            // the report and the warning output.
            if (vFile.Length == 0)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.Error, string.Format("Nome file xml nullo (RetVal = {0})", FncRetCodeClass.FileNameEmpty));
                Trace.WriteLine(string.Format(MethodBase.GetCurrentMethod().Name + " - Nome file xml nullo (RetVal = {0}).", FncRetCodeClass.FileNameEmpty));

                return FncRetCodeClass.FileNameEmpty;
            }
            if (!File.Exists(vFile))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.Error, string.Format("Il file xml da validare non esiste (RetVal = {0})", FncRetCodeClass.XmlFileNotExist));
                Trace.WriteLine(string.Format(MethodBase.GetCurrentMethod().Name + " - Il file xml da validare non esiste (RetVal = {0}).", FncRetCodeClass.XmlFileNotExist));

                return FncRetCodeClass.XmlFileNotExist;
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Validazione file: " + vFile + " tipo: " + vTipo + " warn: " + vWarn);
            Trace.WriteLine(MethodBase.GetCurrentMethod().Name + " - Validazione file: " + vFile + " tipo: " + vTipo + " warn: " + vWarn);

            //Lettura del file da validare
            string xmlDoc;
            try
            {
                // The whole file is read into one string and handed to the validator as text, not
                // as a path.
                xmlDoc = File.ReadAllText(vFile);
            }
            catch (Exception e)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.Error, string.Format("Eccezione in lettura del file xml: {0} (RetVal = {1})", e.Message, FncRetCodeClass.FileReadException));
                Trace.WriteLine(string.Format(MethodBase.GetCurrentMethod().Name + " - Eccezione in lettura del file xml: {0} (RetVal = {1}).", e.Message, FncRetCodeClass.FileReadException));

                return FncRetCodeClass.FileReadException;
            }
            // A file that exists but has zero characters is rejected before validation.
            if (xmlDoc.Length == 0)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.Error, string.Format("File xml vuoto (RetVal = {0})", FncRetCodeClass.ZeroByteFileLength));
                Trace.WriteLine(string.Format(MethodBase.GetCurrentMethod().Name + " - File xml vuoto (RetVal = {0}).", FncRetCodeClass.ZeroByteFileLength));

                return FncRetCodeClass.ZeroByteFileLength;
            }

            //Validazione
            try
            {
                // Both schemas are expected in the same folder under common application data,
                // named by DataModule constants.
                path = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + DataModule.SubDataFolder + "\\" + DataModule.XSDAdE;
                path1 = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + DataModule.SubDataFolder + "\\" + DataModule.XSDSIGCORE;
            }
            catch (Exception e)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.Error, string.Format("Eccezione in preparazione percorso schemi xsd: {0} (retval={1}", e.Message, FncRetCodeClass.ExceptionCreatingXsdPaths));
                Trace.WriteLine(string.Format(MethodBase.GetCurrentMethod().Name + " - Eccezione in preparazione percorso schemi xsd: {0} (retval={1}", e.Message, FncRetCodeClass.ExceptionCreatingXsdPaths));

                return FncRetCodeClass.ExceptionCreatingXsdPaths;
            }

            XmlValidator validator = new XmlValidator();
            // The validator receives the document text and both schema paths. Its codes 1 and 2
            // are mapped below; any other value is returned unchanged.
            int retVal = validator.Validate(xmlDoc, path, path1);

            string errorMsg = "", warnMsg = "";
            switch (retVal)
            {
                // Code 1 means valid but with warnings. With WARN "S" (any case) the result is
                // XmlValidatedWithWarning, otherwise plain Success. The warning text is fetched
                // either way.
                case 1:
                    retVal = vWarn.ToUpper().Equals("S") ? FncRetCodeClass.XmlValidatedWithWarning : FncRetCodeClass.Success;
                    warnMsg = validator.GetWarningMsg();
                    break;
                // Code 2 means invalid. The error text is always collected, but warning text only
                // when WARN is "S".
                case 2:
                    errorMsg = validator.GetErrorMsg();
                    warnMsg = vWarn.ToUpper().Equals("S") ? validator.GetWarningMsg() : "";
                    retVal = FncRetCodeClass.XmlNotValidatedError;
                    break;
                case FncRetCodeClass.Success:
                    break;
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Validazione completata esito: " + retVal.ToString());
            Trace.WriteLine(MethodBase.GetCurrentMethod().Name + " - Validazione completata esito: " + retVal.ToString());


            //Visualizzazione messaggio
            if (vTipo.ToUpper().Equals("C"))
            {
                string msg = "";

                XmlReaderClass vXmlReaderClass = new XmlReaderClass();
                // If the invoice can be opened, the report header adds its number, date and
                // document type. Otherwise it shows only the file name.
                if (vXmlReaderClass.OpenFile(vFile) == FncRetCodeClass.Success)
                {
                    string nFattura = vXmlReaderClass.GetNodeValue("FatturaElettronicaBody/DatiGenerali/DatiGeneraliDocumento/Numero", "", "").ToString().Trim();
                    string dFattura = vXmlReaderClass.GetNodeValue("FatturaElettronicaBody/DatiGenerali/DatiGeneraliDocumento/Data", "", "").ToString().Trim().Replace("-", "");
                    // The date has its dashes removed and is reordered from YYYYMMDD to
                    // DD/MM/YYYY. Values shorter than 8 characters are shown as they are.
                    if (dFattura.Length >= 8)
                    {
                        dFattura = dFattura.Substring(6, 2) + "/" + dFattura.Substring(4, 2) + "/" + dFattura.Substring(0, 4);
                    }
                    string fatTipo = vXmlReaderClass.GetNodeValue("FatturaElettronicaBody/DatiGenerali/DatiGeneraliDocumento/TipoDocumento", "", "").ToString().Trim();

                    msg = "<p style = \"text-align: center;\"><strong>Validazione file " + vFile + "</strong></p>" + "<p style = \"text-align: center;\">&nbsp;</p>";
                    // The number-and-date sentence appears only when both values are present. The
                    // type, if present, follows and closes the paragraph.
                    if ((!string.IsNullOrEmpty(nFattura)) && (!string.IsNullOrEmpty(dFattura)))
                    {
                        msg += "<p style = \"text-align: left;\">Fattura numero <strong>" + nFattura + "</strong> del <strong> " + dFattura + " </strong>.";
                    }
                    if (!string.IsNullOrEmpty(fatTipo))
                    {
                        msg += "" +
                               " Tipo fattura<strong>" + fatTipo + " </strong >.</p>";
                    }
                    else
                    {
                        msg += "</p>";
                    }
                }
                else
                {
                    msg = "<p style = \"text-align: center;\"><strong>" +
                          "Validazione file " + vFile + "</strong></p>" +
                          "<p style = \"text-align: center;\">&nbsp;</p>";
                }

                // One result paragraph is added for each recognized code. Any other return code
                // leaves only the header in the report.
                if (retVal == FncRetCodeClass.Success)
                {
                    msg += "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Fattura xml validata con successo.</span></p>";
                }
                else if (retVal == FncRetCodeClass.XmlValidatedWithWarning)
                {
                    if (!vWarn.ToUpper().Equals("S"))
                    {
                        msg += "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Fattura xml validata con successo. Sono presenti degli avvertimenti.<br/>Fattura xml validata con avvertimenti.</span></p>";
                    }
                    else
                    {
                        msg += "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Fattura xml validata con avvertimenti.</span></p>" +
                               "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Avvertimenti :</span></p>" +
                               "<p>" + warnMsg + "</p>";
                    }
                }
                else if (retVal == FncRetCodeClass.XmlNotValidatedError)
                {
                    // Errors are always listed. Warnings follow only when WARN is "S" and the
                    // validator actually returned some warning text.
                    msg += "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Fattura xml non validata.<br/>" +
                           "</span></p>" +
                           "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Errori :</span></p>" +
                           "<p>" + errorMsg + "</p>";

                    if ((vWarn.ToUpper().Equals("S")) && (!string.IsNullOrEmpty(warnMsg)))
                    {
                        msg += "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Avvertimenti :</span></p>" +
                               "<p>" + warnMsg + "</p>";
                    }
                }

                DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Visualizzazione form del risultato");
                Trace.WriteLine(MethodBase.GetCurrentMethod().Name + " - Visualizzazione form del risultato");

                // The report form shows the assembled HTML. It can be re-parented like the other
                // forms, but here it is shown modally.
                ViewValidateResultForm vrf = new ViewValidateResultForm(msg, MainDllUtl.dataModule, null);
                if (parentHandle > 0)
                {
                    SetParent(vrf.Handle, (IntPtr)parentHandle);
                }

                vrf.Text = "Fattura Elettronica Pro - Report validazione";
                // ShowDialog blocks until the user closes the report, so the method returns only
                // afterwards.
                vrf.ShowDialog();
                if (parentHandle > 0)
                {
                    // Focus goes back to the host window. Convert.ToInt32 throws OverflowException
                    // if parentHandle is above int.MaxValue.
                    MainDll.SetForegroundWindow(Convert.ToInt32(parentHandle));
                }

                // A form shown with ShowDialog is not disposed when it closes, so it is disposed
                // explicitly here.
                vrf.Dispose();
                vrf = null;
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Validazione completata (RetVal = " + retVal.ToString() + ")");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] " + MethodBase.GetCurrentMethod().Name + " - Validazione completata (RetVal = " + retVal.ToString() + ").");

            // The returned code is the mapped validation result, whether or not the report was
            // displayed.
            return retVal;
        }
    }
}
