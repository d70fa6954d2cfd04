/*
 * Exposes static entry points that a host calls with a `<PARAM>` XML string, getting back an
 * integer result code. iLibraryInit reads that string into a configuration object, opens the
 * database through a new DataModule and checks the CFG release row. The import methods then read
 * FatturaElettronica invoice files or UBL Order files, plain or in `.p7m` envelopes, and store
 * them. Each writes a header row and a first history row in one transaction, and an invoice may go
 * on to a hub folder. Other entry points log import-service results, mark accounting movements and
 * maintain users. All of them share the per-thread dataModule, so iLibraryInit must have run on
 * the calling thread first.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Text;
using System.Xml;
using System.Diagnostics;

using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.FEP;
using AlmeDex.OBVARIX.DashBoard.Common;
using JCS;

namespace AlmeDex.OBVARIX.Invoice.DashBoard.Utilities
{
    /// <summary>
    /// Every member is static. The methods reach the database only through the dataModule field.
    /// None of them opens a connection of its own, so each depends on the state that iLibraryInit
    /// left behind on the same thread.
    /// </summary>
    public class MainDllUtl
    {
        /// <summary>
        /// Marked ThreadStatic, so each thread holds its own reference. On a thread where
        /// iLibraryInit never ran, it stays null. Every method other than iLibraryInit dereferences
        /// it without a check. Calling iLibraryInit again on the same thread replaces the instance.
        /// </summary>
        [ThreadStatic]
        public static DataModule dataModule;
        /// <summary>
        /// Per-thread like dataModule. iLibraryInit assigns a new instance on every call.
        /// </summary>
        [ThreadStatic]
        public static ParamXmlString iparamXml;
        /// <summary>
        /// Per-thread message slot. iLibraryInit clears it to empty and fills it with the exception
        /// message when creating the DataModule or opening the connection throws.
        /// </summary>
        [ThreadStatic]
        public static string iLastError;

        /// <summary>
        /// Inizializzazione della libreria
        /// </summary>
        /// <param name="parameter">string con i parametri di configurazione: NB
        /// <PARAM><SER></SER><CODDIT></CODDIT><ESER></ESER><USER></USER>
        /// <CONTYPE>SQLITE</CONTYPE><STRCOM>DATA SOURCE=...;</STRCOM><STRDIT>DATA SOURCE=...;</STRDIT>
        /// <IDFIS></IDFIS><CODFIS></CODFIS>
        /// <FLAGS></FLAGS><RSOC></RSOC><KEY2></KEY2><ISUSER></ISUSER><VERSION></VERSION>
        /// </PARAM>
        /// CONTYPE = SQLITE / ODBC
        /// </param>
        /// <param name="createtables"></param>
        /// <param name="isConfig"></param>
        /// <param name="isService"></param>
        /// <param name="isStandAlone"></param>
        /// <param name="isMigrateDB">se true non connette il database prima, per applicare come prima cosa l'aggiornamento del db</param>
        /// <returns>
        /// 0 = success
        /// -3 = versione tabella CFG non aggiornata - tabelle da ricreare
        /// -4 = tabella CFG non presente
        /// altri valori = codice restituito dall'apertura della connessione
        /// </returns>
        public static int iLibraryInit(string parameter, bool createtables = false, bool isConfig = false, bool isService = false, bool isStandAlone = false, bool isMigrateDB = false)
        {
            // Picks the application tag passed to the logger; the four literals stand as written.
            // A service always gets the first literal, and the empty check below only runs for
            // non-service calls. Stand-alone with isConfig gives "CFG32" and stand-alone alone
            // gives "FEP32". isConfig alone gives "CONFIG32", and no flags give "OBVARIX32".
            string lApp = isService ? "LORBELOR" : "";
            if (string.IsNullOrEmpty(lApp))
            {
                if (isStandAlone)
                    lApp = isConfig ? "CFG32" : "FEP32";
                else
                    lApp = isConfig ? "CONFIG32" : "OBVARIX32"; 
            }

            // The parameter string is parsed here only to feed the logger, and parsed again later
            // to fill the configuration. Malformed XML throws XmlException out of iLibraryInit
            // before the logger exists, so nothing is logged and no result code is returned.
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(parameter);

            /// Leggiamo azienda/esercizio/utente dai parametri
            XmlNode inode = xmlDoc.SelectSingleNode("/PARAM/SER");
            // SER and CODDIT are trimmed and default to empty when the tag is missing. Here they
            // only identify the log session. The same tags are read again into cfg further down.
            string lSERIAL = inode != null ? inode.InnerText.Trim() : "";
            inode = xmlDoc.SelectSingleNode("/PARAM/CODDIT");
            string lCODDIT = inode != null ? inode.InnerText.Trim() : "";
            inode = xmlDoc.SelectSingleNode("/PARAM/USER");
            // USER falls back to "OBVARIX" when the tag is absent. An empty tag still gives an
            // empty user.
            string lUSER = inode != null ? inode.InnerText.Trim() : "OBVARIX";

            /// Inizializziamo il logger qui, in modo tale da poterne utilizzare le funzionalità sino dall'inizio
            if (DPSLogger.AttachToLogger() != 0)
                DPSLogger.LoggerInit(DPSLogger.LoggerType.MANAGED, lApp, lSERIAL, lCODDIT, lUSER);

            // The previous instance on this thread, if any, is dropped.
            iparamXml = new ParamXmlString();

            // fileVer first holds the version of the executing assembly. It is then reassigned for
            // each file found in the install directory, so after the listing it holds the last one
            // read.
            FileVersionInfo fileVer = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location);
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "LibraryInit - Start ");
            // Each milestone goes both to DPSLogger at DEBUG level and to
            // System.Diagnostics.Trace. The trace copy carries its own timestamp in dd-MM-yyyy
            // HH:mm:ss.fff format.
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] LibraryInit - Start ");
            // *** Write version logging versions ***
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Versione FEP " + DPFEPlibrary.GetVersion());
            Trace.WriteLine("Versione FEP " + DPFEPlibrary.GetVersion());

            // An empty ServicePack string is replaced with a " non presente" text, so the log line
            // never shows an empty pair of parentheses.
            string spack = OSVersionInfo.ServicePack != string.Empty ? OSVersionInfo.ServicePack : " non presente";
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Esecuzione su computer " + OSVersionInfo.Name + " " + OSVersionInfo.Edition + " " + OSVersionInfo.OSBits + " (Service Pack " + spack + ") - " + OSVersionInfo.VersionString);

            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "LibraryInit - Versione librerie ");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] LibraryInit - Versione librerie ");
            // Indents the trace output for the version list. The matching Trace.Unindent after the
            // DPSDataBase.dll check must stay paired with it, or every later trace line keeps the
            // extra indent.
            Trace.Indent();
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, string.Format("{0,-30} \t versione {1,-20}", fileVer.InternalName, fileVer.FileVersion));
            Trace.WriteLine(fileVer.InternalName + "\t versione " + fileVer.FileVersion);
            // The DLL and EXE names below are joined to this directory with a literal backslash,
            // so the version lookup only looks next to the executing assembly.
            string lFilePath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            // Services skip the whole component list. DPSDataBase.dll is still checked after this
            // block for every caller.
            if (!isService)
            {
                // Stand-alone installs check the fep32/cfg32 executables instead of
                // obvarix32/start32/config32. The shared DLLs are the same in both lists.
                string[] lFiles = !isStandAlone ? new string[] { "DotNetBridge4.dll", "DPDashBoardWinCtl.dll", "DPInvoiceDashBoard.dll", "SolraLix.dll", "DPStndAlnCfg.dll", "DPDashBoardCommon.dll", "DPSLogger.dll", "DPSUtlClass.dll", "siglarptlnk.dll", "obvarix32.exe", "start32.exe", "config32.exe" } : new string[] { "DotNetBridge4.dll", "DPDashBoardWinCtl.dll", "DPInvoiceDashBoard.dll", "SolraLix.dll", "DPStndAlnCfg.dll", "DPDashBoardCommon.dll", "DPSLogger.dll", "DPSUtlClass.dll", "siglarptlnk.dll", "fep32.exe", "cfg32.exe" };
                // A missing file only produces a "non trovata" line in both logs and never stops
                // initialization. A present file has its InternalName and FileVersion logged in
                // fixed-width columns.
                for (int i = 0; i < lFiles.Length; i++)
                {
                    string lFile = lFiles[i];
                    if (File.Exists(lFilePath + "\\" + lFile))
                    {
                        fileVer = FileVersionInfo.GetVersionInfo(lFilePath + "\\" + lFile);
                        DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, string.Format("{0,-30} \t versione {1,-20}", fileVer.InternalName, fileVer.FileVersion));
                        Trace.WriteLine(fileVer.InternalName + "\t\t versione " + fileVer.FileVersion);
                    }
                    else
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "-- " + lFile + " non trovata --");
                        Trace.WriteLine("-- " + lFile + " non trovata --");
                    }
                }
            }
            // Checked for every caller, services included, with the same found and missing logging
            // as the list above.
            if (File.Exists(lFilePath + "\\DPSDataBase.dll"))
            {
                fileVer = FileVersionInfo.GetVersionInfo(lFilePath + "\\DPSDataBase.dll");
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, string.Format("{0,-30} \t versione {1,-20}", fileVer.InternalName, fileVer.FileVersion));
                Trace.WriteLine(fileVer.InternalName + "\t\t versione " + fileVer.FileVersion);
            }
            else
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "-- DPSDataBase.dll non trovata --");
                Trace.WriteLine("-- DPSDataBase.dll non trovata --");
            }
            Trace.Unindent();

            // The flags are logged as S or N. For example, createtables=true and isConfig=false
            // give "Createtables: S isconfig: N".
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Createtables: " + (createtables ? "S" : "N") + " isconfig: " + (isConfig ? "S" : "N"));
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] LibraryInit - createtables: " + (createtables ? "S" : "N") + " isconfig: " + (isConfig ? "S" : "N"));

            // cfg collects every configuration value read below and is handed to the DataModule
            // constructor. All of its fields must be set before that constructor runs.
            DataModule.CConfigData cfg = new DataModule.CConfigData();
            // Cleared on each init, so an error message left by an earlier call on this thread
            // does not survive a later successful one.
            iLastError = "";

            // *** Read parameters ***
            XmlDocument xDocument = new XmlDocument();
            // Second parse of the same string, this time into the configuration fields.
            xDocument.LoadXml(parameter);

            inode = xDocument.SelectSingleNode("/PARAM/CONTYPE");
            if (inode != null)
            {
                // The comparison ignores case and surrounding spaces, so " sqlite " selects
                // SQLITE. A CONTYPE value that is neither ODBC nor SQLITE leaves ConnType at
                // whatever the CConfigData constructor set. Only a missing tag forces ODBC.
                if (inode.InnerText.Trim().ToUpper().Equals("ODBC"))
                    cfg.ConnType = DBConnType.ODBC;
                else if (inode.InnerText.Trim().ToUpper().Equals("SQLITE"))
                    cfg.ConnType = DBConnType.SQLITE;
            }
            else  // ODBC impostato di default se pezzo non presente nell'xml principale
                cfg.ConnType = DBConnType.ODBC;

            inode = xDocument.SelectSingleNode("/PARAM/STRCOM");
            // STRCOM and STRDIT carry the two connection strings, stored here as ODBCComuni and
            // ODBCDitta. A missing tag stores an empty string.
            cfg.ODBCComuni = inode != null ? inode.InnerText.Trim() : "";
            inode = xDocument.SelectSingleNode("/PARAM/STRDIT");
            cfg.ODBCDitta = inode != null ? inode.InnerText.Trim() : "";
            inode = xDocument.SelectSingleNode("/PARAM/USER");
            // Same default user literal as the logger used above, so the log session and the
            // configuration agree on the user when USER is absent.
            cfg.User = inode != null ? inode.InnerText.Trim() : "OBVARIX";
            inode = xDocument.SelectSingleNode("/PARAM/SER");
            cfg.Serial = inode != null ? inode.InnerText.Trim() : "";
            inode = xDocument.SelectSingleNode("/PARAM/CODDIT");
            cfg.CodDitta = inode != null ? inode.InnerText.Trim() : "";
            inode = xDocument.SelectSingleNode("/PARAM/ESER");
            cfg.CodEsc = inode != null ? inode.InnerText.Trim() : "";
            inode = xDocument.SelectSingleNode("/PARAM/IDFIS");
            cfg.IdFisc = inode != null ? inode.InnerText.Trim() : "";
            inode = xDocument.SelectSingleNode("/PARAM/CODFIS");
            cfg.CodFisc = inode != null ? inode.InnerText.Trim() : "";
            inode = xDocument.SelectSingleNode("/PARAM/FLAGS");
            // With no FLAGS tag, Diritti gets a fixed run of 'S' characters. A FLAGS tag that is
            // present but empty stores an empty string instead.
            cfg.Diritti = inode != null ? inode.InnerText.Trim() : "SSSSSSSSSSSSSS";
            inode = xDocument.SelectSingleNode("/PARAM/RSOC");
            cfg.RagSociale = inode != null ? inode.InnerText.Trim() : "";
            inode = xDocument.SelectSingleNode("/PARAM/KEY2");
            cfg.Key = inode != null ? inode.InnerText.Trim() : "<DEFAULT_KEY_PLACEHOLDER>";
            inode = xDocument.SelectSingleNode("/PARAM/ISUSER");
            // Only the exact text "1", after trimming, makes IsUserActive true. "S", "true" or an
            // empty tag all give false.
            cfg.IsUserActive = inode != null ? inode.InnerText.Trim().Equals("1") : false;
            cfg.IsStandAlone = isStandAlone;
            inode = xDocument.SelectSingleNode("/PARAM/VERSION");
            // VERSION must hold an integer: "12" gives 12. An empty VERSION tag makes
            // Convert.ToInt32 throw FormatException. That exception is outside any try here, so it
            // leaves iLibraryInit to the caller.
            cfg.InternalOBVARIXVer = inode != null ? Convert.ToInt32(inode.InnerText.Trim()) : 0;

            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Parameters parsed OK!");
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Utente : " + cfg.User + " - diritti : " + cfg.Diritti);
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] LibraryInit - parameters parsed OK!");

            // The HTML wrapper is only prepared for non-service callers. Any exception from it is
            // logged at ERROR level and initialization carries on to the database step.
            if (!isService)
            {
                try
                {
                    WkHtmlWrapper.InitWkHtml();
                }
                catch (Exception exc)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Error initialing WkHtmlWrapper: " + exc.Message);
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] LibraryInit - Error initialing WkHtmlWrapper: " + exc.Message);
                }
                finally
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "WkHtmlWrapper initialized!");
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] LibraryInit - WkHtmlWrapper initialized!");
                }
            }

            // retval stays -1 until OpenConnection returns. Any non-zero OpenConnection code is
            // returned unchanged. Only a zero code goes on to the CFG table checks, which may
            // replace it with -3 or -4.
            int retval = -1;
            try
            {
                // The DataModule takes the filled cfg. OpenConnection also receives createtables,
                // isStandAlone, isMigrateDB and isService, so table creation and migration are
                // decided inside DataModule.
                dataModule = new DataModule(cfg);
                if ((retval = dataModule.OpenConnection(createtables, isStandAlone, isMigrateDB, isService)) == 0)
                {
                    // A TableExists result of 0 is taken as "CFG table present". Any other value
                    // returns -4 at once.
                    if (dataModule.dbTableCfg.TableExists() == 0)
                    {
                        // With createtables the configuration is loaded straight from the
                        // database, without the release check below.
                        if (createtables)
                            dataModule.ConfigData.GetCfgFromDB(dataModule, isStandAlone);
                        else
                        {
                            bool goProssegui = false;
                            // Reads the CFG row whose CODICE equals DataModule.DBRELEASE and
                            // compares its NDATA, as an integer, with DataModule.ExpectedDBRel.
                            // For example, NDATA 5 against an expected 6 leaves goProssegui false.
                            // When the row is missing, goProssegui also stays false.
                            CDataCursor cursor = dataModule.dbTableCfg.Select2("CODICE = " + DataModule.DBRELEASE, null, true);
                            if (!cursor.Eof)
                                goProssegui = Convert.ToInt32(cursor.GetCurrentItem().GetFieldValue("NDATA", false).ToString()) >= DataModule.ExpectedDBRel;
                            // isConfig loads the configuration even when the stored release is
                            // lower or the row is missing. Without isConfig those cases return -3,
                            // and the end-of-init log lines are not written.
                            if (goProssegui || isConfig)
                                dataModule.ConfigData.GetCfgFromDB(dataModule, isStandAlone);
                            else
                                return -3;
                        }
                    }
                    else
                        return -4;
                }
            }
            catch (Exception exc)
            {
                // An exception keeps retval at its last value: -1 if it was thrown before
                // OpenConnection returned, or 0 if it was thrown after a successful open. In the
                // second case the method returns 0 and the message is found only in iLastError and
                // the logs.
                iLastError = exc.Message;
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore datamodule / connect: " + iLastError + "(Ret = " + retval.ToString() + ")");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] LibraryInit - errore datamodule/connect: " + iLastError + " (Ret=" + retval.ToString() + ")");
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "LibraryInit end (Ret=" + retval.ToString() + ")");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] LibraryInit - End (Ret=" + retval.ToString() + ")");

            // Reached after a successful init or after a caught exception. The -3 and -4 exits
            // return earlier and skip these closing log lines.
            return retval;
        }

        /// <summary>
        /// Inserisce nel database la fattura contenuta nel file xml/p7m indicato
        /// </summary>
        /// <param name="parameter">string con i parametri di configurazione: sono elementi XML
        /// <PARAM>
        /// <FILE></FILE>
        /// <FNAME></FNAME>
        /// <TNUM></TNUM>
        /// <NUM></NUM>
        /// <REG></REG>
        /// <TIPO></TIPO>
        /// <STATUS></STATUS>
        /// <EXTKEY></EXTKEY>
        /// <DTRIC></DTRIC>
        /// <INUM></INUM>
        /// <IDATE></IDATE>
        /// <ITYPE></ITYPE>
        /// <IDHUB></IDHUB>
        /// <POSXML></POSXML>
        /// <LOTFILE></LOTFILE>
        /// <CFGSET></CFGSET>
        /// <EXT></EXT>
        /// </PARAM>
        /// </param>
        /// <param name="removeFile">se true il file viene cancellato dopo l'inserimento</param>
        /// <returns>
        /// 0 se tutto OK, altrimenti uno dei codici di errore di FncRetCodeClass
        /// </returns>
        public static int iSetInvoiceToDB(string parameter, bool removeFile = true)
        {
            // Imports one invoice file in stages: read the parameters, load the XML, find the
            // counterparty and the accounting status, reject duplicates, allocate IDs, insert the
            // header and its first history row in one transaction, optionally copy the file to a
            // hub folder, then delete the source. These locals hold the parameter values, and the
            // defaults apply to any tag that is absent.
            string lFile = "";
            string lTNUM = "";
            string lNUM = "";
            string lREG = "";
            // "V" means sales. Any other TIPO value takes the purchase path in the counterparty
            // and duplicate logic, whose queries use TIPOREG = 'A'. TIPOREG itself stores the
            // value exactly as passed.
            string lTIPO = "V";
            // Starts at eight '0' characters. The status helpers read and write single positions
            // of this string by index.
            string lStatus = "00000000";
            string lExtKey = "";
            string lDTRIC = "";
            string lINUM = "";
            string lIDATE = "";
            string lITYPE = "";
            string lIdHub = "";
            string lLotFileName = "";
            string lFileName = "";
            string lFirma = "";
            // POSXML is 1-based: value 1 selects the first FatturaElettronicaBody of the file, and
            // 2 selects the second.
            int lPosXml = 1;
            bool lSemplif = false;
            bool cfgImport = false;
            // Filled only for `.p7m` files, with the XML extracted from the envelope. It later
            // becomes the header's FILEXML blob.
            byte[] binxml = new byte[] { };

            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SetInvoiceToDB - Inizio esecuzione");

            // A null or empty parameter string returns EmptyParameterString before anything else
            // runs.
            if (string.IsNullOrEmpty(parameter))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("SetInvoiceToDB - Stringa xml dei parametri nulla (RetVal = {0})", FncRetCodeClass.EmptyParameterString));
                return FncRetCodeClass.EmptyParameterString;
            }

            #region leggiamo i parametri
            XmlDocument xmlDoc = new XmlDocument();
            try
            {
                // Any failure while parsing returns ErrorReadingParameterString, including
                // malformed XML and a POSXML value that is not an integer. The whole parameter
                // string is written to the log in that case.
                xmlDoc.LoadXml(parameter);

                XmlNode inode = xmlDoc.SelectSingleNode("/PARAM/FILE");
                lFile = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/FNAME");
                lFileName = inode != null ? inode.InnerText.Trim() : "";
                // Strips a signed-file name down to its base name. "inv001.xml.p7m" loses ".p7m"
                // and then ".xml" and becomes "inv001". "inv001.xml" is handled by the check below
                // and also becomes "inv001". Both checks ignore case.
                if (lFileName.ToLower().EndsWith(".p7m"))
                    lFileName = Path.GetFileNameWithoutExtension(Path.GetFileNameWithoutExtension(lFileName));
                if (lFileName.ToLower().EndsWith(".xml"))
                    lFileName = Path.GetFileNameWithoutExtension(lFileName);
                inode = xmlDoc.SelectSingleNode("/PARAM/TNUM");
                lTNUM = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/NUM");
                lNUM = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/REG");
                lREG = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/TIPO");
                lTIPO = inode != null ? inode.InnerText.Trim() : "V";
                inode = xmlDoc.SelectSingleNode("/PARAM/STATUS");
                // Left-pads to eight characters with '0', so "12" becomes "00000012" and a missing
                // tag becomes "00000000". PadLeft never truncates, so a 9-character status stays 9
                // characters long.
                lStatus = (inode != null ? inode.InnerText.Trim() : "").PadLeft(8, '0');
                inode = xmlDoc.SelectSingleNode("/PARAM/EXTKEY");
                lExtKey = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/DTRIC");
                lDTRIC = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/INUM");
                lINUM = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/IDATE");
                lIDATE = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/ITYPE");
                lITYPE = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/IDHUB");
                lIdHub = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/POSXML");
                lPosXml = inode != null ? Convert.ToInt32(inode.InnerText.Trim()) : 1;
                inode = xmlDoc.SelectSingleNode("/PARAM/LOTFILE");
                lLotFileName = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/CFGSET");
                // Only an exact "S" marks a configuration-driven import. That flag changes the
                // history row's OPERAZIONE code and its note text.
                cfgImport = inode != null ? inode.InnerText.Trim().Equals("S") : false;
                inode = xmlDoc.SelectSingleNode("/PARAM/EXT");
                // EXT is stored in FIRMA. When it is present, it also suppresses the default "xml"
                // or "p7m" FIRMA values set later.
                lFirma = inode != null ? inode.InnerText.Trim() : "";
            }
            catch (Exception exc)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "SetInvoiceToDB - Eccezione in lettura dei parametri: " + exc.Message);
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("SetInvoiceToDB - Param: {0} (RetVal = {1}).", parameter, FncRetCodeClass.ErrorReadingParameterString));
                return FncRetCodeClass.ErrorReadingParameterString;
            }

            // An empty FILE returns FileNameEmpty. This check runs after parameter parsing, so a
            // bad XML string is reported first.
            if (lFile.Length == 0)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("SetInvoiceToDB - Nome file xml nullo (RetVal = {0}).", FncRetCodeClass.FileNameEmpty));
                return FncRetCodeClass.FileNameEmpty;
            }

            try
            {
                // This only logs the size. A missing file makes FileInfo.Length throw, and the
                // catch logs "N/D", so the failure surfaces later when the file is read.
                FileInfo fi = new FileInfo(lFile);
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SetInvoiceToDB - Nome file xml: " + lFile + " size: " + fi.Length.ToString());
            }
            catch (Exception)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SetInvoiceToDB - Nome file xml: " + lFile + " size: N/D");
            }

            // Logging only. No later step depends on these branches.
            if (lTIPO.Equals("V"))
            {
                DPSLogger.WriteLogIf((lExtKey.Length > 0), DPSLogger.LogLevel.DEBUG, "SetInvoiceToDB - Documento di vendita, chiave esterna: " + lExtKey);
                if (lTNUM.Length == 0)
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SetInvoiceToDB - Documento di vendita, numero di tesdocum non fornito.");
                else
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SetInvoiceToDB - Documento di vendita, numero di tesdocum: " + lTNUM);
            }
            #endregion

            #region Read XML file
            // The reader holds the whole document. Header values are read from it by path with
            // GetNodeValue, and the body list is read with GetNodesValue.
            XmlReaderClass xmlInvoiceRdr = new XmlReaderClass();
            string lEncoding = "";
            // The extension test ignores case, so ".P7M" also takes the signed-file path.
            if (Path.GetExtension(lFile).ToLower().Equals(".p7m"))
            {
                try
                {
                    string outXml = "";
                    // GetXmlContent returns 0 on success, giving the XML text and its declared
                    // encoding. Any other result, a reader that fails to open, or an exception all
                    // return FileReadingError.
                    if (CSignTools.GetXmlContent(lFile, out outXml, out lEncoding) == 0)
                    {
                        // The text is turned back into bytes with the declared encoding so that
                        // the stored blob matches its own XML declaration. An empty encoding or
                        // exactly "UTF-8" uses UTF-8.
                        if (!string.IsNullOrEmpty(lEncoding) && !lEncoding.Equals("UTF-8"))
                            binxml = Encoding.GetEncoding(lEncoding).GetBytes(outXml);
                        else
                            binxml = Encoding.UTF8.GetBytes(outXml);
                        MemoryStream stream = new MemoryStream(binxml);
                        if (xmlInvoiceRdr.OpenFile(stream) != 0)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("SetInvoiceToDB - Lettura file {0} fallita. Impossibile procedere (RetVal = {1}).", lFile, FncRetCodeClass.FileReadingError));
                            return FncRetCodeClass.FileReadingError;
                        }
                        stream.Close();
                        stream.Dispose();
                    }
                    else
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("SetInvoiceToDB - Reperimento xml content fallito. (RetVal = {0}).", FncRetCodeClass.FileReadingError));
                        return FncRetCodeClass.FileReadingError;
                    }
                }
                catch (Exception exc)
                {
                    // A decoding exception is logged and the import stops with a file reading
                    // error.
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "SetInvoiceToDB - Errore decodifica p7m : " + exc.Message);
                    return FncRetCodeClass.FileReadingError;
                }
            }
            else
            {
                // Plain files are read as bytes with the detected encoding. The encoding is then
                // read again with GetXmlFileEncoding, and that second value is the one stored in
                // ENCODING.
                byte[] xmlBytes = CSignTools.GetXmlFileByteByEncoding(lFile, out lEncoding);
                if (xmlInvoiceRdr.OpenFile(new MemoryStream(xmlBytes)) != 0)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("SetInvoiceToDB - Lettura file {0} fallita. Impossibile procedere (RetVal = {1}).", lFile, FncRetCodeClass.FileReadingError));
                    return FncRetCodeClass.FileReadingError;
                }
                lEncoding = CSignTools.GetXmlFileEncoding(lFile);
            }

            string protocollo = "";
            try
            {
                // A failure reading FormatoTrasmissione leaves protocollo empty, which makes the
                // invoice count as not simplified.
                protocollo = ((string)xmlInvoiceRdr.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/FormatoTrasmissione", "", "")).Trim();
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SetInvoiceToDB - File " + lFile + " formato trasmissione: " + protocollo);
            }
            catch (Exception exc)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "SetInvoiceToDB - File " + lFile + " eccezione in lettura formato trasmissione: " + exc.Message);
                protocollo = "";
            }
            // A FormatoTrasmissione that starts with "FSM", in any case, marks a simplified
            // invoice. Every counterparty lookup below then switches path: the buyer's identifiers
            // sit under IdentificativiFiscali and its names under AltriDatiIdentificativi, while
            // the supplier's fields sit directly under CedentePrestatore.
            lSemplif = protocollo.ToUpper().StartsWith("FSM");
            DPSLogger.WriteLogIf(lSemplif, DPSLogger.LogLevel.DEBUG, "SetInvoiceToDB - File " + lFile + " fattura semplificata!");
            // One node per FatturaElettronicaBody. Every body value below is taken from
            // nodes[lPosXml - 1].
            XmlNodeList nodes = xmlInvoiceRdr.GetNodesValue("FatturaElettronicaBody");
            // INUM, IDATE and ITYPE from the parameters override the XML values. Each is read from
            // the selected body only when its parameter is empty.
            if (string.IsNullOrEmpty(lINUM))
                lINUM = nodes[lPosXml - 1].SelectSingleNode("DatiGenerali/DatiGeneraliDocumento/Numero").InnerText.Trim();
            if (string.IsNullOrEmpty(lIDATE))
                lIDATE = nodes[lPosXml - 1].SelectSingleNode("DatiGenerali/DatiGeneraliDocumento/Data").InnerText.Trim().Replace("-", "");
            // Dashes are removed first, so a date written YYYY-MM-DD becomes YYYYMMDD. Anything
            // past eight characters is then cut off.
            if (lIDATE.Length > 8)
                lIDATE = lIDATE.Substring(0, 8);
            if (string.IsNullOrEmpty(lITYPE))
                lITYPE = nodes[lPosXml - 1].SelectSingleNode("DatiGenerali/DatiGeneraliDocumento/TipoDocumento").InnerText.Trim();
            string lPIVA = "";
            string lCODFIS = "";
            string lIDPAESE = "";
            // Starts true. The sales branch clears it when the buyer has neither a full VAT
            // identifier nor a tax code. The purchase branch clears it only when reading throws,
            // not when values are merely empty.
            bool foundedCedPrestIdFiscale = true;

            /// Tipo documento [TD16 - integrazione fattura reverse charge interno, TD17 - acquisto servizi dall'estero, TD18 - acquisto intracomunitario di beni, TD19 - acquisto beni da San Marino/Vaticano]
            string lTipoDoc = nodes[lPosXml - 1].SelectSingleNode("DatiGenerali/DatiGeneraliDocumento/TipoDocumento").InnerText.Trim();

            if (lTIPO.Equals("V")) /// vendite
            {
                try
                {
                    /// Per le fatture semplificate i dati del cessionario sono in IdentificativiFiscali
                    lIDPAESE = ((string)xmlInvoiceRdr.GetNodeValue(lSemplif ? "FatturaElettronicaHeader/CessionarioCommittente/IdentificativiFiscali/IdFiscaleIVA/IdPaese" : "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/IdFiscaleIVA/IdPaese", "", "")).Trim();
                    lPIVA = ((string)xmlInvoiceRdr.GetNodeValue(lSemplif ? "FatturaElettronicaHeader/CessionarioCommittente/IdentificativiFiscali/IdFiscaleIVA/IdCodice" : "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/IdFiscaleIVA/IdCodice", "", "")).Trim();
                    // Both IdPaese and IdCodice are needed. If either is empty, the code falls
                    // back to the buyer's tax code below.
                    if (string.IsNullOrEmpty(lIDPAESE) || string.IsNullOrEmpty(lPIVA))
                        foundedCedPrestIdFiscale = false;

                }
                catch (Exception)
                {
                    lPIVA = "";
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "SetInvoiceToDB - Impossibile reperire dal file xml la partita iva del cessionario/committente.");
                    foundedCedPrestIdFiscale = false;
                }

                // On success lCODFIS holds the tax code, and lIDPAESE and lPIVA keep whatever was
                // read above, possibly empty. If no tax code is found either, the method returns
                // FileNotScannedNoPIVA after the branch.
                if (!foundedCedPrestIdFiscale) /// Se la partita iva non è presente cerchiamo il codice fiscale del cessionario/committente
                {
                    try
                    {
                        lCODFIS = ((string)xmlInvoiceRdr.GetNodeValue(lSemplif ? "FatturaElettronicaHeader/CessionarioCommittente/IdentificativiFiscali/CodiceFiscale" : "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/CodiceFiscale", "", "")).Trim();
                        if (!string.IsNullOrEmpty(lCODFIS))
                            foundedCedPrestIdFiscale = true;
                    }
                    catch (Exception)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "SetInvoiceToDB - Impossibile reperire dal file xml il codice fiscale del cessionario/committente.");
                        foundedCedPrestIdFiscale = false;
                    }
                }
            }
            else /// Archivio ricevute
            {
                #region Aggiustamenti per l'importazione di fatture semplificate dove il tag Cessionario non c'è
                // For purchases the supplier's IdPaese and IdCodice fill lIDPAESE and lPIVA. These
                // values feed the duplicate query and the header's IDPAESE and PIVA columns.
                try
                {
                    lIDPAESE = ((string)xmlInvoiceRdr.GetNodeValue(lSemplif ? "FatturaElettronicaHeader/CedentePrestatore/IdFiscaleIVA/IdPaese" : "FatturaElettronicaHeader/CedentePrestatore/DatiAnagrafici/IdFiscaleIVA/IdPaese", "", "")).Trim();
                    lPIVA = ((string)xmlInvoiceRdr.GetNodeValue(lSemplif ? "FatturaElettronicaHeader/CedentePrestatore/IdFiscaleIVA/IdCodice" : "FatturaElettronicaHeader/CedentePrestatore/DatiAnagrafici/IdFiscaleIVA/IdCodice", "", "")).Trim();
                }
                catch (Exception)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "SetInvoiceToDB - Impossibile reperire dal file xml la partita iva del cedente/prestatore.");
                    foundedCedPrestIdFiscale = false;
                }

                // Skipped only when reading the supplier threw. In that case the status is left as
                // the caller passed it and the method returns FileNotScannedNoPIVA.
                if (foundedCedPrestIdFiscale)
                {
                    // Holds the buyer's VAT code, or its tax code when the VAT code is empty or
                    // reading it throws. It is used only to decide the accounting status and is
                    // never stored.
                    string plPIVA = null;
                    try
                    {
                        /// Partita IVA del cessionario/committente
                        plPIVA = ((string)xmlInvoiceRdr.GetNodeValue(lSemplif ? "FatturaElettronicaHeader/CessionarioCommittente/IdentificativiFiscali/IdFiscaleIVA/IdCodice" : "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/IdFiscaleIVA/IdCodice", "", "")).Trim();

                        /// Se nello XML la PIVA della ditta non è presente, cerchiamo il Cod Fiscale
                        if (string.IsNullOrEmpty(plPIVA))
                            plPIVA = ((string)xmlInvoiceRdr.GetNodeValue(lSemplif ? "FatturaElettronicaHeader/CessionarioCommittente/IdentificativiFiscali/CodiceFiscale" : "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/CodiceFiscale", "", "")).Trim();
                    }
                    catch (Exception)
                    {
                        /// Se ci sono eccezioni: riproviamo con il codice fiscale
                        try
                        {
                            plPIVA = ((string)xmlInvoiceRdr.GetNodeValue(lSemplif ? "FatturaElettronicaHeader/CessionarioCommittente/IdentificativiFiscali/CodiceFiscale" : "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/CodiceFiscale", "", "")).Trim();
                        }
                        catch (Exception)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "SetInvoiceToDB - Impossibile reperire dal file xml la partita iva del cessionario/committente.");
                            foundedCedPrestIdFiscale = false;
                        }
                    }

                    if (!string.IsNullOrEmpty(plPIVA))
                    {
                        //PIVA ditta
                        DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SetInvoiceToDB - Cessionario/Committente (da xml) = '" + plPIVA + "' - PIva da conf. = '" + dataModule.ConfigData.IdFisc + "'.");

                        // The buyer must match either the configured IdFisc or the configured
                        // CodFisc. Otherwise the status is rebuilt from an all-'0' base with
                        // StatoContabilizzazione at Contabilizzazione_Val, which discards any
                        // STATUS the caller passed.
                        if (!dataModule.ConfigData.IdFisc.Equals(plPIVA) && !dataModule.ConfigData.CodFisc.Equals(plPIVA))
                        {
                            lStatus = InvoiceStatus.SetStatus("00000000", InvoiceStatus.ValoreStato.StatoContabilizzazione, InvoiceStatus.StatoFatturaIndex.Contabilizzazione_Val);
                            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SetInvoiceToDB - Fattura da non contabilizzare, partita IVA del cedente/prestatore: " + lPIVA + ".");
                        }
                        else if (InvoiceStatus.GetStatus(lStatus, InvoiceStatus.StatoFatturaIndex.Contabilizzazione_Val) == '2')
                        {
                            lStatus = InvoiceStatus.SetStatus("00000000", InvoiceStatus.ValoreStato.StatoContabilizzazione, InvoiceStatus.StatoFatturaIndex.Contabilizzazione_Val);
                            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SetInvoiceToDB - Fattura da non contabilizzare, per indicazione utente da programma di Configurazione.");
                        }
                        else if (lTipoDoc.ToUpper().Equals("TD17") || lTipoDoc.ToUpper().Equals("TD18") || lTipoDoc.ToUpper().Equals("TD19") || lTipoDoc.ToUpper().Equals("TD16"))
                        {
                            /// Autofattura: da contabilizzare e già contabilizzata
                            lStatus = InvoiceStatus.SetStatus("00000000", InvoiceStatus.ValoreStato.TrattatoDalSistema, InvoiceStatus.StatoFatturaIndex.Contabilizzazione_Val);
                            // The second call starts from the result of the first, so both
                            // Contabilizzazione_Val and InAttesaContabilizzazione end up set to
                            // TrattatoDalSistema.
                            lStatus = InvoiceStatus.SetStatus(lStatus, InvoiceStatus.ValoreStato.TrattatoDalSistema, InvoiceStatus.StatoFatturaIndex.InAttesaContabilizzazione);
                            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Fattura da contabilizzare e contabilizzata in quanto autofattura.");
                            // Looks for an active sales header with the same number and date. Only
                            // when one exists and no NUM was passed does its NUMMOVCO become lNUM,
                            // which is then stored in the new header's NUMMOVCO. Quotes are
                            // doubled so they stay inside the SQL literal.
                            string queryFattAutoProdTa = "NUMFAT = '" + lINUM.Replace("'", "''") + "' AND DATAFAT = '" + lIDATE.Replace("'", "''") + "' AND TIPOREG = 'V' AND STATO = 'S'";
                            CDataCursor cursorRig = dataModule.dbTableTestaXml.Select2(queryFattAutoProdTa);
                            object lNUMMOVCO = null;
                            if (!cursorRig.Eof && string.IsNullOrEmpty(lNUM))
                            {
                                lNUMMOVCO = cursorRig.GetCurrentItem().GetFieldValue("NUMMOVCO", false);
                                lNUM = lNUMMOVCO != null ? Convert.ToString(lNUMMOVCO) : "";
                            }
                        }
                        else
                        {
                            // When the ConfermaDaContabilizzare option is set, the invoice waits
                            // for the user to confirm posting (DaContabilizzare). When it is not
                            // set, the invoice is marked TrattatoDalSistema.
                            if (dataModule.ConfigData.ConfermaDaContabilizzare)
                            {
                                lStatus = InvoiceStatus.SetStatus("00000000", InvoiceStatus.ValoreStato.DaContabilizzare, InvoiceStatus.StatoFatturaIndex.Contabilizzazione_Val);
                                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SetInvoiceToDB - Fattura da confermare contabilizzazione per opzione di configurazione.");
                            }
                            else
                            {
                                lStatus = InvoiceStatus.SetStatus("00000000", InvoiceStatus.ValoreStato.TrattatoDalSistema, InvoiceStatus.StatoFatturaIndex.Contabilizzazione_Val);
                                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SetInvoiceToDB - Fattura da contabilizzare.");
                            }
                        }
                    }
                    else
                    {
                        // An empty buyer identifier only logs an error. The caller's STATUS stays
                        // as passed, and the import continues.
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Partita IVA/Codice fiscale cessionario/committente non valido o nullo.");
                    }
                }
                #endregion Aggiustamenti per l'importazione di fatture semplificate dove il tag Cessionario non c'è

            }
            // Both branches end here. A cleared flag stops the import before any duplicate check
            // or database write.
            if (!foundedCedPrestIdFiscale)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("SetInvoiceToDB - Errore in lettura dati da file xml (RetVal = {0}).", FncRetCodeClass.FileNotScannedNoPIVA));
                return FncRetCodeClass.FileNotScannedNoPIVA;
            }

            #endregion

            #region check if file already exist
            // Sales invoices are matched among active rows (STATO = 'S') by the first key
            // available: TNUM, then EXTKEY, then the file's base name. Purchases are matched by
            // number, date, type, country code, VAT number and TIPOREG = 'A'.
            List<DBTableObj> invoice = null;
            double totFattura = 0;
            if (lTIPO.Equals("V")) /// vendite
            {
                // This if has no braces. The else further down, which queries NUMTEDOC, belongs to
                // it and runs when a TNUM was given.
                if (lTNUM.Length == 0)
                    if (lExtKey.Length > 0)
                    {
                        invoice = dataModule.dbTableTestaXml.Select("EXTKEY = '" + lExtKey.Replace("'", "''") + "'  AND STATO = 'S'");
                    }
                    else
                    {
                        /// Senza TNUM e EXTKEY la ricerca avviene per nome del file principale
                        if (Path.GetExtension(lFile).ToLower().Equals(".p7m"))
                            invoice = dataModule.dbTableTestaXml.Select("NOMEXML = '" + Path.GetFileNameWithoutExtension(Path.GetFileNameWithoutExtension(lFile)).Replace("'", "''") + "'  AND STATO = 'S'");
                        else
                            invoice = dataModule.dbTableTestaXml.Select("NOMEXML = '" + Path.GetFileNameWithoutExtension(lFile).Replace("'", "''") + "'  AND STATO = 'S'");
                    }
                else
                    invoice = dataModule.dbTableTestaXml.Select("NUMTEDOC = '" + lTNUM.Replace("'", "''") + "'  AND STATO = 'S'");
            }
            else
            {
                // The two branches build the same filter. UseHUB only decides which code is
                // returned when a match is found.
                if (dataModule.ConfigData.UseHUB())
                {
                    invoice = dataModule.dbTableTestaXml.Select("NUMFAT = '" + lINUM.Replace("'", "''") +
                                                                "' AND DATAFAT = '" + lIDATE.Replace("'", "''") + "' AND TIPO = '" + lITYPE.Replace("'", "''") +
                                                                "' AND IDPAESE = '" + lIDPAESE.Replace("'", "''") + "' AND PIVA = '" + lPIVA.Replace("'", "''") + "' " +
                                                                "AND TIPOREG = 'A'");
                }
                else
                {
                    invoice = dataModule.dbTableTestaXml.Select("NUMFAT = '" + lINUM.Replace("'", "''") +
                                                                "' AND DATAFAT = '" + lIDATE.Replace("'", "''") + "' AND TIPO = '" + lITYPE.Replace("'", "''") +
                                                                "' AND IDPAESE = '" + lIDPAESE.Replace("'", "''") + "' AND PIVA = '" + lPIVA.Replace("'", "''") + "' " +
                                                                "AND TIPOREG = 'A'");
                }
            }

            bool alreadyPresent = false;
            if (invoice != null)
                alreadyPresent = invoice.Count > 0;

            if (alreadyPresent)
            {
                // A match returns DuplicateFileName, except purchases with UseHUB set, which
                // return ReceivedInvoiceAlreadyPresent. Either way the method stops before writing
                // anything.
                int retVal = FncRetCodeClass.DuplicateFileName;
                if (lTIPO.Equals("V"))
                {
                    if (lTNUM.Length > 0)
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "SetInvoiceToDB - La fattura tesdocum.numero " + lTNUM + " (file " + Path.GetFileNameWithoutExtension(lFile) + ") è già presente nella lista delle fatture (RetVal = -4).");
                    else if (lExtKey.Length > 0)
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "SetInvoiceToDB - La fattura extkey " + lExtKey + " (file " + Path.GetFileNameWithoutExtension(lFile) + ") è già presente nella lista delle fatture (RetVal = -4).");
                    else
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "SetInvoiceToDB - Il file " + Path.GetFileNameWithoutExtension(lFile) + " è già presente nella lista delle fatture (RetVal = -4).");
                }
                else
                {
                    if (dataModule.ConfigData.UseHUB())
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "SetInvoiceToDB - Il documento " + lITYPE + " n. " + lINUM + " del " + lIDATE + " (file " + Path.GetFileNameWithoutExtension(lFile) + ") è già presente nella lista delle fatture (RetVal = " + FncRetCodeClass.ReceivedInvoiceAlreadyPresent.ToString() + ").");
                        retVal = FncRetCodeClass.ReceivedInvoiceAlreadyPresent;
                    }
                    else
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "SetInvoiceToDB - Il file " + Path.GetFileNameWithoutExtension(lFile) + " è già presente nella lista delle fatture (RetVal = " + retVal.ToString() + ").");
                    }
                }
                return retVal;
            }
            #endregion

            #region Calcoliamo IDTESTATA / IDRIGA
            // Clears the values left in every table object by earlier calls on this thread.
            // Without this, stale fields would go into the header insert.
            dataModule.ClearAllTableData();
            dataModule.dbTableTestaXml.ClearAllFieldsValue();
            double idTestata = -1;
            double idRiga = -1;
            int ntent = 0;
            // GetNumber(0) gives the header ID and returns -1 on failure. Up to three attempts are
            // made, with a 200 ms pause after each one, including a successful first attempt. If
            // all three fail, -1 is used as the ID.
            while ((idTestata == -1) && (ntent < 3))
            {
                idTestata = dataModule.GetNumber(0);  //idtestata
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Tentativo " + (ntent + 1).ToString() + " - idtestata = " + idTestata.ToString());
                ntent++;
                System.Threading.Thread.Sleep(200);
            }
            ntent = 0;
            // Same retry loop for the history-row ID, using GetNumber(1).
            while ((idRiga == -1) && (ntent < 3))
            {
                idRiga = dataModule.GetNumber(1);  //idriga
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Tentativo " + (ntent + 1).ToString() + " - idriga = " + idRiga.ToString());
                ntent++;
                System.Threading.Thread.Sleep(200);
            }
            #endregion

            #region savemaster
            #region Write XML Info To Db - FATWEB
            dataModule.dbTableTestaXml.SetFieldValue("IDTESTATA", idTestata);
            dataModule.dbTableTestaXml.SetFieldValue("STATOFAT", lStatus);
            dataModule.dbTableTestaXml.SetFieldValue("NUMFAT", lINUM);
            dataModule.dbTableTestaXml.SetFieldValue("DATAFAT", lIDATE);
            dataModule.dbTableTestaXml.SetFieldValue("DTRICFAT", lDTRIC);
            // TIPO stores the document type read from the XML, not the ITYPE parameter.
            dataModule.dbTableTestaXml.SetFieldValue("TIPO", lTipoDoc);
            dataModule.dbTableTestaXml.SetFieldValue("REGIVA", lREG);
            dataModule.dbTableTestaXml.SetFieldValue("TIPOREG", lTIPO);

            // Filled from the buyer for ordinary sales. Purchases and self-invoice types take them
            // from the supplier instead.
            string nomeCli = "";
            string cognomeCli = "";
            string companyCli = "";
            object tmpval = null;
            /*
            Differenza tra Azienda -- Persona Fisica/Libero professionista e Committente - Cessionario -- 
             
            CessionarioCommittente
            Cedente/prestatore
    <DenominazioneAzienda></DenominazioneAzienda>
    <Cognome></Cognome>
    <Nome></Nome>
      * 
      * */
            if (lTIPO.Equals("V") && !lTipoDoc.ToUpper().Equals("TD17") && !lTipoDoc.ToUpper().Equals("TD18") && !lTipoDoc.ToUpper().Equals("TD19") && !lTipoDoc.ToUpper().Equals("TD16"))
            {
                #region CessionarioCommittente
                // A null result from the reader leaves the field empty. Apostrophes become
                // backticks, so "L'Arte" is stored as "L`Arte".
                if ((tmpval = xmlInvoiceRdr.GetNodeValue(lSemplif ? "FatturaElettronicaHeader/CessionarioCommittente/AltriDatiIdentificativi/Denominazione" : "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/Anagrafica/Denominazione", "", "")) != null)
                    companyCli = !string.IsNullOrEmpty(tmpval.ToString().Trim()) ? tmpval.ToString().Trim().Replace("'", "`") : "";
                if ((tmpval = xmlInvoiceRdr.GetNodeValue(lSemplif ? "FatturaElettronicaHeader/CessionarioCommittente/AltriDatiIdentificativi/Cognome" : "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/Anagrafica/Cognome", "", "")) != null)
                    cognomeCli = !string.IsNullOrEmpty(tmpval.ToString().Trim()) ? tmpval.ToString().Trim().Replace("'", "`") : "";
                if ((tmpval = xmlInvoiceRdr.GetNodeValue(lSemplif ? "FatturaElettronicaHeader/CessionarioCommittente/AltriDatiIdentificativi/Nome" : "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/Anagrafica/Nome", "", "")) != null)
                    nomeCli = !string.IsNullOrEmpty(tmpval.ToString().Trim()) ? tmpval.ToString().Trim().Replace("'", "`") : "";
                dataModule.dbTableTestaXml.SetFieldValue("RAGIONESOC", companyCli);
                dataModule.dbTableTestaXml.SetFieldValue("COGNOME", cognomeCli);
                dataModule.dbTableTestaXml.SetFieldValue("NOME", nomeCli);
                #endregion
            }
            else if (lTIPO.Equals("A") || lTipoDoc.ToUpper().Equals("TD17") || lTipoDoc.ToUpper().Equals("TD18") || lTipoDoc.ToUpper().Equals("TD19") || lTipoDoc.ToUpper().Equals("TD16"))
            {
                #region Cedente/Prestatore
                // Reached for purchases and for TD16 to TD19 on either side. A self-invoice filed
                // as a sale therefore records the supplier's names.
                if ((tmpval = xmlInvoiceRdr.GetNodeValue(lSemplif ? "FatturaElettronicaHeader/CedentePrestatore/Denominazione" : "FatturaElettronicaHeader/CedentePrestatore/DatiAnagrafici/Anagrafica/Denominazione", "", "")) != null)
                    companyCli = !string.IsNullOrEmpty(tmpval.ToString().Trim()) ? tmpval.ToString().Trim().Replace("'", "`") : "";
                if ((tmpval = xmlInvoiceRdr.GetNodeValue(lSemplif ? "FatturaElettronicaHeader/CedentePrestatore/Cognome" : "FatturaElettronicaHeader/CedentePrestatore/DatiAnagrafici/Anagrafica/Cognome", "", "")) != null)
                    cognomeCli = !string.IsNullOrEmpty(tmpval.ToString().Trim()) ? tmpval.ToString().Trim().Replace("'", "`") : "";
                if ((tmpval = xmlInvoiceRdr.GetNodeValue(lSemplif ? "FatturaElettronicaHeader/CedentePrestatore/Nome" : "FatturaElettronicaHeader/CedentePrestatore/DatiAnagrafici/Anagrafica/Nome", "", "")) != null)
                    nomeCli = !string.IsNullOrEmpty(tmpval.ToString().Trim()) ? tmpval.ToString().Trim().Replace("'", "`") : "";
                dataModule.dbTableTestaXml.SetFieldValue("RAGIONESOC", companyCli);
                dataModule.dbTableTestaXml.SetFieldValue("COGNOME", cognomeCli);
                dataModule.dbTableTestaXml.SetFieldValue("NOME", nomeCli);
                #endregion
            }

            dataModule.dbTableTestaXml.SetFieldValue("IDPAESE", lIDPAESE);
            if (lTIPO.Equals("V") && !lTipoDoc.ToUpper().Equals("TD17") && !lTipoDoc.ToUpper().Equals("TD18") && !lTipoDoc.ToUpper().Equals("TD19") || !lTipoDoc.ToUpper().Equals("TD16"))
            {
                if (!string.IsNullOrEmpty(lPIVA))
                    dataModule.dbTableTestaXml.SetFieldValue("PIVA", lPIVA);
                else
                    dataModule.dbTableTestaXml.SetFieldValue("PIVA", lCODFIS);
            }
            else if (lTIPO.Equals("A") || lTipoDoc.ToUpper().Equals("TD17") && lTipoDoc.ToUpper().Equals("TD18") && lTipoDoc.ToUpper().Equals("TD19") || lTipoDoc.ToUpper().Equals("TD16"))
                    dataModule.dbTableTestaXml.SetFieldValue("PIVA", lPIVA);
            // The total is parsed with the invariant culture and rounded to two decimals, so
            // "1234.567" is stored as 1234.57. A missing node or text that cannot be parsed stores
            // 0.
            try
            {
                totFattura = double.Parse(nodes[lPosXml - 1].SelectSingleNode("DatiGenerali/DatiGeneraliDocumento/ImportoTotaleDocumento").InnerText.Trim(), CultureInfo.InvariantCulture);
                dataModule.dbTableTestaXml.SetFieldValue("TOTFATT", Math.Round(totFattura, 2));
            }
            catch (Exception)
            {
                dataModule.dbTableTestaXml.SetFieldValue("TOTFATT", 0);
            }
            // PEC receives CodiceDestinatario unless that code is absent or equals the seven-'0'
            // value. In those two cases it receives PECDestinatario.
            if (xmlInvoiceRdr.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/CodiceDestinatario", "", "") != null)
            {
                if (!((string)xmlInvoiceRdr.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/CodiceDestinatario", "", "")).Trim().Equals("0000000"))
                    dataModule.dbTableTestaXml.SetFieldValue("PEC", xmlInvoiceRdr.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/CodiceDestinatario", "", ""));
                else
                    dataModule.dbTableTestaXml.SetFieldValue("PEC", xmlInvoiceRdr.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/PECDestinatario", "", ""));
            }
            else
                dataModule.dbTableTestaXml.SetFieldValue("PEC", xmlInvoiceRdr.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/PECDestinatario", "", ""));

            // ProgressivoInvio is cut to its first ten characters, so "ABCDEFGHIJKL" is stored as
            // "ABCDEFGHIJ".
            string sproginv = ((string)xmlInvoiceRdr.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/ProgressivoInvio", "", "")).Trim();
            dataModule.dbTableTestaXml.SetFieldValue("PROGINV", sproginv.Length > 10 ? sproginv.Substring(0, 10) : sproginv);
            dataModule.dbTableTestaXml.SetFieldValue("NUMTEDOC", lTNUM);
            dataModule.dbTableTestaXml.SetFieldValue("NUMMOVCO", lNUM);

            // "S" when the selected body has an Allegati child; otherwise "N".
            dataModule.dbTableTestaXml.SetFieldValue("ALLEG_SN", nodes[lPosXml - 1].SelectSingleNode("Allegati") == null ? "N" : "S");

            // "S" when FormatoTrasmissione starts with "FPA", in any case. A missing node gives
            // "N".
            if (xmlInvoiceRdr.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/FormatoTrasmissione", "", "") != null)
                dataModule.dbTableTestaXml.SetFieldValue("FATPA_SN", ((string)xmlInvoiceRdr.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/FormatoTrasmissione", "", "")).Trim().ToUpper().StartsWith("FPA") ? "S" : "N");
            else
                dataModule.dbTableTestaXml.SetFieldValue("FATPA_SN", "N");

            // NOMEXML takes the normalized FNAME first. Without it, the name comes from the file
            // path with ".p7m" and the inner extension removed, or with just the extension removed
            // for other files.
            if (!string.IsNullOrEmpty(lFileName))
                dataModule.dbTableTestaXml.SetFieldValue("NOMEXML", lFileName);
            else if (Path.GetExtension(lFile).ToLower().Equals(".p7m"))
                dataModule.dbTableTestaXml.SetFieldValue("NOMEXML", Path.GetFileNameWithoutExtension(Path.GetFileNameWithoutExtension(lFile)));
            else
                dataModule.dbTableTestaXml.SetFieldValue("NOMEXML", Path.GetFileNameWithoutExtension(lFile));
            dataModule.dbTableTestaXml.SetFieldValue("POSIZXML", lPosXml);

            bool p7mFile = false;
            if (!string.IsNullOrEmpty(lFirma))
                dataModule.dbTableTestaXml.SetFieldValue("FIRMA", lFirma);
            // For `.xml` files the header blob is read from disk. "xml" is written to FIRMA only
            // when EXT was empty and the sign position of the status already reads
            // TrattatoDalSistema. A file with any other extension gets no FILEXML here.
            if (Path.GetExtension(lFile).ToLower().Equals(".xml"))// XML
            {
                dataModule.dbTableTestaXml.SetBlobFromFile("FILEXML", lFile);
                if (string.IsNullOrEmpty(lFirma) && InvoiceStatus.GetSignStatus(lStatus) == (int)InvoiceStatus.ValoreStato.TrattatoDalSistema)
                    dataModule.dbTableTestaXml.SetFieldValue("FIRMA", "xml");
            }
            else if (Path.GetExtension(lFile).ToLower().Equals(".p7m"))//P7M
            {
                // For `.p7m` files the header stores the extracted XML bytes, not the envelope.
                // The sign position is forced to TrattatoDalSistema. STATOFAT has to be set again
                // because it was already written above with the old status.
                dataModule.dbTableTestaXml.SetFieldValue("FILEXML", binxml);
                p7mFile = true;
                if (InvoiceStatus.GetSignStatus(lStatus) != (int)InvoiceStatus.ValoreStato.TrattatoDalSistema)
                {
                    lStatus = InvoiceStatus.SetStatus(lStatus, InvoiceStatus.ValoreStato.TrattatoDalSistema, InvoiceStatus.StatoFatturaIndex.Firma_Val);
                    dataModule.dbTableTestaXml.SetFieldValue("STATOFAT", lStatus);
                }
                if (string.IsNullOrEmpty(lFirma))
                    dataModule.dbTableTestaXml.SetFieldValue("FIRMA", "p7m");
            }
            // Holds the encoding taken from the envelope or from the plain file, whichever path
            // ran.
            dataModule.dbTableTestaXml.SetFieldValue("ENCODING", lEncoding);
            dataModule.dbTableTestaXml.SetFieldValue("SEMPLIF_SN", lSemplif ? "S" : "N");
            if (lExtKey.Length > 0)
                dataModule.dbTableTestaXml.SetFieldValue("EXTKEY", lExtKey);
            dataModule.dbTableTestaXml.SetFieldValue("XMLEXPYN", "N");
            dataModule.dbTableTestaXml.SetFieldValue("IDHUB", lIdHub);

            dataModule.dbTableTestaXml.SetFieldValue("LOTTO_SN", string.IsNullOrEmpty(lLotFileName) ? "N" : "S");
            dataModule.dbTableTestaXml.SetFieldValue("LOTTOFILE", lLotFileName);

            // STATO 'S' makes this row visible to the sales duplicate checks above, which filter
            // on STATO = 'S'.
            dataModule.dbTableTestaXml.SetFieldValue("STATO", "S");
            dataModule.dbTableTestaXml.SetFieldValue("UTENTE", dataModule.ConfigData.User);
            dataModule.dbTableTestaXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));

            // The header insert and the first history row share this transaction, so either both
            // rows are kept or neither is.
            IDbTransaction dbTransac = dataModule.dbTableTestaXml.dbConnection.StartTransaction();
            bool commitTransaction = false;

            // Cleared so that the error logged on failure belongs to these inserts only.
            dataModule.lastSqlError = "";
            try
            {
                if (dataModule.dbTableTestaXml.Insert(dbTransac) == 0)
                {
                    #region SavedRow
                    // First history row for the new header. STATOFAT is empty and STATOFAT2 holds
                    // the initial status.
                    dataModule.dbTableRigheXml.SetFieldValue("IDTESTATA", idTestata);
                    dataModule.dbTableRigheXml.SetFieldValue("IDRIGA", idRiga);
                    dataModule.dbTableRigheXml.SetFieldValue("STATOFAT", "");
                    dataModule.dbTableRigheXml.SetFieldValue("STATOFAT2", lStatus);
                    // OPERAZIONE is stored as two-digit hex. Sales give "00", or "02" for a config
                    // import. "A" gives "05", or "07" for a config import. Any other TIPO sets no
                    // OPERAZIONE.
                    if (lTIPO.Equals("V"))
                        dataModule.dbTableRigheXml.SetFieldValue("OPERAZIONE", !cfgImport ? 0.ToString("X2") : 2.ToString("X2"));
                    else if (lTIPO.Equals("A"))
                        dataModule.dbTableRigheXml.SetFieldValue("OPERAZIONE", !cfgImport ? 5.ToString("X2") : 7.ToString("X2"));

                    dataModule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                    dataModule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                    dataModule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                    // For `.p7m` the history row keeps the original signed file read from disk,
                    // while the header keeps the extracted XML. Stripping once turns
                    // "inv001.xml.p7m" into "inv001.xml".
                    if (p7mFile)
                    {
                        dataModule.dbTableRigheXml.SetFieldValue("NOMEXML", Path.GetFileNameWithoutExtension(lFile));
                        dataModule.dbTableRigheXml.SetBlobFromFile("FILEXML", lFile);
                    }
                    else
                    {
                        // The lot file is stored only with the first position of a lot, read from
                        // the same folder as FILE. Other rows get an empty name and a one-byte
                        // placeholder blob.
                        if (!string.IsNullOrEmpty(lLotFileName) && lPosXml == 1)
                        {
                            dataModule.dbTableRigheXml.SetFieldValue("NOMEXML", Path.GetFileNameWithoutExtension(lLotFileName));
                            dataModule.dbTableRigheXml.SetBlobFromFile("FILEXML", Path.GetDirectoryName(lFile) + "\\" + lLotFileName);
                        }
                        else
                        {
                            dataModule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                            dataModule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);
                        }
                    }
                    dataModule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                    dataModule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", !cfgImport ? "Fattura inserita correttamente" : "Fattura inserita correttamente (da config)");
                    dataModule.dbTableRigheXml.SetFieldValue("UTENTEOP", dataModule.ConfigData.User);
                    dataModule.dbTableRigheXml.SetFieldValue("UTENTE", dataModule.ConfigData.User);
                    dataModule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));

                    // Commits only when both inserts return 0. A failed second insert rolls back
                    // the header as well and returns RecordDBInsertError.
                    if (dataModule.dbTableRigheXml.Insert(dbTransac) == 0)
                    {
                        dataModule.dbTableTestaXml.dbConnection.DoCommit(ref dbTransac);
                        commitTransaction = true;
                    }
                    else
                    {
                        Trace.WriteLine(string.Format("[{0}] SetInvoiceToDB - Errore salvataggio dati di testata (riga): {1} (RetVal = {2}).", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), dataModule.lastSqlError, FncRetCodeClass.RecordDBInsertError));
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("SetInvoiceToDB - Errore salvataggio dati di testata (riga): {0} (RetVal = {1}).", dataModule.lastSqlError, FncRetCodeClass.RecordDBInsertError));
                        dataModule.dbTableTestaXml.dbConnection.DoRollBack(ref dbTransac);
                        return FncRetCodeClass.RecordDBInsertError;
                    }
                    #endregion SavedRow
                }
                else
                {
                    Trace.WriteLine(string.Format("[{0}] SetInvoiceToDB - Errore salvataggio dati di testata: {1} (RetVal = {2}).", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), dataModule.lastSqlError, FncRetCodeClass.RecordDBInsertError));
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("SetInvoiceToDB - Errore salvataggio dati di testata: {0} (RetVal = {1}).", dataModule.lastSqlError, FncRetCodeClass.RecordDBInsertError));
                    dataModule.dbTableTestaXml.dbConnection.DoRollBack(ref dbTransac);
                    return FncRetCodeClass.RecordDBInsertError;
                }
            }
            catch (Exception exc)
            {
                // Any exception during the inserts rolls back the shared transaction. The logged
                // SQL text is whatever the table objects put in lastSqlError.
                dataModule.dbTableTestaXml.dbConnection.DoRollBack(ref dbTransac);
                Trace.WriteLine(string.Format("[{0}] SetInvoiceToDB - Errore esecuzione sql: {1} (RetVal = {2}).", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), dataModule.lastSqlError, FncRetCodeClass.RecordDBInsertError));
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("SetInvoiceToDB - Errore esecuzione sql: {0} [{1}] (RetVal = {2}).", dataModule.lastSqlError, exc.Message, FncRetCodeClass.RecordDBInsertError));
                return FncRetCodeClass.RecordDBInsertError;
            }
            #endregion savemaster
            #endregion

            #region send file to HUB
            // Hub delivery runs only after a committed sales import, and only when both UseHUB and
            // SendImmediatelyToHUB are set.
            if (commitTransaction)
            {
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] SetInvoiceToDB - UseHUB = " + dataModule.ConfigData.UseHUB().ToString() + " - SendImmediatelyToHUB = " + dataModule.ConfigData.SendImmediatelyToHUB().ToString());
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SetInvoiceToDB - UseHUB = " + dataModule.ConfigData.UseHUB().ToString() + " - SendImmediatelyToHUB = " + dataModule.ConfigData.SendImmediatelyToHUB().ToString());

                if (dataModule.ConfigData.UseHUB() && dataModule.ConfigData.SendImmediatelyToHUB() && lTIPO.Trim().ToUpper().Equals("V"))
                {
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] SetInvoiceToDB - dataModule.ConfigData.UseVARHUB = " + dataModule.ConfigData.UseVARHUB.ToString() + ", dataModule.ConfigData.VARHUBSign = " + dataModule.ConfigData.VARHUBSign.ToString() + ", dataModule.ConfigData.UseGenericHUB = " + dataModule.ConfigData.UseGenericHUB.ToString() + ", dataModule.ConfigData.GenericHUBSign = " + dataModule.ConfigData.GenericHUBSign.ToString() + ", FPA = " + ((string)xmlInvoiceRdr.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/FormatoTrasmissione", "", "")).Trim().ToUpper().StartsWith("FPA").ToString() + ", dataModule.ConfigData.SendB2BnoSign = " + dataModule.ConfigData.SendB2BnoSign.ToString());
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SetInvoiceToDB - dataModule.ConfigData.UseVARHUB = " + dataModule.ConfigData.UseVARHUB.ToString() + ", dataModule.ConfigData.VARHUBSign = " + dataModule.ConfigData.VARHUBSign.ToString() + ", dataModule.ConfigData.UseGenericHUB = " + dataModule.ConfigData.UseGenericHUB.ToString() + ", dataModule.ConfigData.GenericHUBSign = " + dataModule.ConfigData.GenericHUBSign.ToString() + ", FPA = " + ((string)xmlInvoiceRdr.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/FormatoTrasmissione", "", "")).Trim().ToUpper().StartsWith("FPA").ToString() + ", dataModule.ConfigData.SendB2BnoSign = " + dataModule.ConfigData.SendB2BnoSign.ToString());

                    // Any one of three cases is enough: the VAR hub with signing enabled, the
                    // generic hub with signing enabled, or a non-FPA invoice with SendB2BnoSign
                    // set.
                    if ((dataModule.ConfigData.UseVARHUB && dataModule.ConfigData.VARHUBSign) ||
                        (dataModule.ConfigData.UseGenericHUB && dataModule.ConfigData.GenericHUBSign) ||
                        (!((string)xmlInvoiceRdr.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/FormatoTrasmissione", "", "")).Trim().ToUpper().StartsWith("FPA") && dataModule.ConfigData.SendB2BnoSign))
                    {
                        // UseVARHUB selects its folder. In every other case the generic hub folder
                        // is used, even when only the SendB2BnoSign case matched. The original
                        // file name is kept.
                        string lFileTo = dataModule.ConfigData.UseVARHUB ? (dataModule.ConfigData.VARHUBFePath + "\\" + Path.GetFileName(lFile)) : (dataModule.ConfigData.GenericHUBFePath + "\\" + Path.GetFileName(lFile));
                        try
                        {
                            // An existing file with the same name in the target folder is
                            // overwritten.
                            File.Copy(lFile, lFileTo, true);
                            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] SetInvoiceToDB - file xml copiato nella cartella di OUT");
                            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SetInvoiceToDB - file xml copiato nella cartella di OUT");

                            #region update status for HUB
                            // The status before delivery is kept for the history row's STATOFAT,
                            // next to the new value in STATOFAT2.
                            string InitialStatus = lStatus;
                            lStatus = InvoiceStatus.SetStatus(InitialStatus, InvoiceStatus.ValoreStato.ConsegnatoAAruba, InvoiceStatus.StatoFatturaIndex.Inviata_Val);
                            // Clearing first makes the update write only the status, user and date
                            // columns.
                            dataModule.dbTableTestaXml.ClearAllFieldsValue();
                            dataModule.dbTableTestaXml.SetFieldValue("STATOFAT", lStatus);
                            dataModule.dbTableTestaXml.SetFieldValue("UTENTE", dataModule.ConfigData.User);
                            dataModule.dbTableTestaXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));

                            dbTransac = dataModule.dbTableTestaXml.dbConnection.StartTransaction();
                            // The header is found by its numeric ID; for example, an ID of 1234
                            // becomes the filter "IDTESTATA = 1234".
                            if (dataModule.dbTableTestaXml.Update("IDTESTATA = " + idTestata.ToString(), dbTransac) == 0)
                            {
                                #region SavedRow
                                dataModule.dbTableRigheXml.ClearAllFieldsValue();
                                // The new row ID is taken inside the open transaction and has no
                                // retry loop, unlike the IDs taken before the first insert.
                                idRiga = dataModule.GetNumber(1, dbTransac); //idriga
                                dataModule.dbTableRigheXml.SetFieldValue("IDTESTATA", idTestata);
                                dataModule.dbTableRigheXml.SetFieldValue("IDRIGA", idRiga);
                                dataModule.dbTableRigheXml.SetFieldValue("STATOFAT", InitialStatus);
                                dataModule.dbTableRigheXml.SetFieldValue("STATOFAT2", lStatus);
                                // In hex these give "5A" for the VAR hub, "5B" for the generic hub
                                // and "28" otherwise. The note text below follows the same three
                                // cases.
                                if (dataModule.ConfigData.UseVARHUB)
                                    dataModule.dbTableRigheXml.SetFieldValue("OPERAZIONE", 90.ToString("X2"));
                                else if (dataModule.ConfigData.UseGenericHUB)
                                    dataModule.dbTableRigheXml.SetFieldValue("OPERAZIONE", 91.ToString("X2"));
                                else
                                    dataModule.dbTableRigheXml.SetFieldValue("OPERAZIONE", 40.ToString("X2"));

                                dataModule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                                dataModule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                                dataModule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                                dataModule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                                dataModule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                                dataModule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);
                                if (dataModule.ConfigData.UseVARHUB)
                                    dataModule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Consegnata a Var Hub, in attesa spedizione");
                                else if (dataModule.ConfigData.UseGenericHUB)
                                    dataModule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Consegnata a Hub correttamente");
                                else
                                    dataModule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Invio tramite email eseguito correttamente");

                                dataModule.dbTableRigheXml.SetFieldValue("UTENTEOP", dataModule.ConfigData.User);
                                dataModule.dbTableRigheXml.SetFieldValue("UTENTE", dataModule.ConfigData.User);
                                dataModule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                                if (dataModule.dbTableRigheXml.Insert(dbTransac) == 0)
                                {
                                    dataModule.dbTableTestaXml.dbConnection.DoCommit(ref dbTransac);
                                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] SetInvoiceToDB - modifica stato 'inviata' ad 'attesa notifica' eseguita");
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SetInvoiceToDB - modifica stato 'inviata' ad 'attesa notifica' eseguita");
                                }
                                else
                                {
                                    // A failed insert or update here only logs and rolls back the
                                    // second transaction. The file is already copied and the first
                                    // commit stands, so the method goes on to delete the source
                                    // and returns Success.
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore modifica stato fattura ad 'attesa notifica' : " + dataModule.dbTableTestaXml.GetLastSqlError());
                                    dataModule.dbTableTestaXml.dbConnection.DoRollBack(ref dbTransac);
                                }
                                #endregion SavedRow
                            }
                            else
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore modifica stato fattura ad 'attesa notifica' : " + dataModule.dbTableTestaXml.GetLastSqlError());
                                dataModule.dbTableTestaXml.dbConnection.DoRollBack(ref dbTransac);
                            }
                            #endregion

                        }
                        catch (Exception oEx)
                        {
                            // A copy failure, or any other exception in this block, returns
                            // FileCopyContextualSendingFailed. The imported invoice stays
                            // committed, and the source file is not deleted.
                            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] SetInvoiceToDB - Errore invio file (cartella OUT) a HUB " + oEx.Message);
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("SetInvoiceToDB - Errore invio file (cartella OUT) a HUB {0} (RetVal={1})", oEx.Message, FncRetCodeClass.FileCopyContextualSendingFailed));
                            return FncRetCodeClass.FileCopyContextualSendingFailed;
                        }
                    }
                }
            }
            #endregion send file to HUB

            string tmpName = "";
            // Both operands are bool, so the non-short-circuit & gives the same result as &&.
            // Nothing is deleted unless the first transaction committed.
            if (commitTransaction & removeFile)
            {
                try
                {
                    tmpName = lFile;
                    File.Delete(lFile);
                    // The lot file is removed only when the first position of a lot is imported.
                    // This matches the rule that stores the lot blob only with that position.
                    if (!string.IsNullOrEmpty(lLotFileName) && lPosXml == 1)
                    {
                        tmpName = lLotFileName;
                        File.Delete(Path.GetDirectoryName(lFile) + "\\" + lLotFileName);
                    }
                }
                catch (Exception exc)
                {
                    // The return code reports the failed delete even though the invoice rows are
                    // committed. tmpName names whichever file failed.
                    Trace.WriteLine(string.Format("[{0}] SetInvoiceToDB - Warning, cancellazione file {1} fallita: {2} (RetVal = {3}).", new object[] { DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), tmpName, exc.Message, FncRetCodeClass.FileDeleteFailedAfterInsertDB }));
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("SetInvoiceToDB - Warning, cancellazione file {0} fallita: {1} (RetVal = {2}).", tmpName, exc.Message, FncRetCodeClass.FileDeleteFailedAfterInsertDB));
                    return FncRetCodeClass.FileDeleteFailedAfterInsertDB;
                }
            }
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] SetInvoiceToDB - Esecuzione terminata con successo (RetVal = 0).");
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SetInvoiceToDB - Esecuzione terminata con successo (RetVal = 0).");
            return FncRetCodeClass.Success;
        }

        /// <summary>
        /// Inserisce nel database l'ordine NSO contenuto nel file xml/p7m indicato
        /// </summary>
        /// <param name="parameter"></param>
        /// <param name="removeFile"></param>
        /// <returns>
        /// 0 = success
        /// -1 = errore nome file nullo
        /// -2 = errore lettura file
        /// -3 = errore inserimento database
        /// -4 = ordine già presente
        /// -5 = errore lettura corpo ordine
        /// -6 = errore lettura dati ordine
        /// -1100 = errore lettura parametri
        /// -1101 = stringa dei parametri nulla
        /// 1 = errore cancellazione file
        /// 2 = errore aggiornamento ordine originale
        /// </returns>
        public static int iSetNSOorderToDB(string parameter, bool removeFile = true)
        {
            // Imports one order file in the same stages as the invoice import, but into the order
            // header table, and returns the literal codes listed in the doc comment.
            string lFile = "";
            string lNUM = "";
            string lIDATE = "";
            string lITYPE;
            string lStatus = "00000000";
            string lDTRIC = "";
            lITYPE = "";
            string lIdHub = "";
            string lProtHub = "";
            string lBuyerID = "";
            string lBuyerSchema = "";
            string lBuyerName = "";
            string lDelDateStart = "";
            string lDelDateEnd = "";
            string lBuyerContact = "";
            string lRifOrdine = "";
            string lBuyerTaxID = "";
            string lDoc2Number = "";
            string lDoc2Date = "";
            string lSellerPIVA = "";
            // Filled from the fourth '#' part of OrderDocumentReference/ID. Only "cancelled" and
            // "revised", compared case-insensitively, change the stored status.
            string lOrdTransType = "";    /// Originale-Modificato-Cancellato
            string lOrdTrans = "";
            // No POSXML tag is read, so the first Order node is always used.
            int lPosXml = 1;
            bool cfgImport = false;
            bool p7mFile;
            byte[] binxml = new byte[] { };

            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Inizio esecuzione");

            if (string.IsNullOrEmpty(parameter))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Stringa xml dei parametri nulla (RetVal = -1101)");
                return FncRetCodeClass.EmptyParameterString;
            }

            #region Lettura Parametri
            XmlDocument xmlDoc = new XmlDocument();
            try
            {
                // Only FILE, STATUS, INUM, IDATE, DTRIC, ITYPE, IDHUB, PROTHUB and CFGSET are
                // read. STATUS is padded to eight characters as in the invoice import.
                xmlDoc.LoadXml(parameter);

                XmlNode inode = xmlDoc.SelectSingleNode("/PARAM/FILE");
                lFile = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/STATUS");
                lStatus = (inode != null ? inode.InnerText.Trim() : "").PadLeft(8, '0');
                inode = xmlDoc.SelectSingleNode("/PARAM/INUM");
                lNUM = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/IDATE");
                lIDATE = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/DTRIC");
                lDTRIC = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/ITYPE");
                lITYPE = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/IDHUB");
                lIdHub = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/PROTHUB");
                lProtHub = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/CFGSET");
                cfgImport = inode != null ? inode.InnerText.Trim().Equals("S") : false;
            }
            catch (Exception exc)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in lettura dei parametri: " + exc.Message);
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Param: " + parameter + " (RetVal = -1100).");
                return FncRetCodeClass.ErrorReadingParameterString;
            }

            if (lFile.Length == 0)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Nome file xml nullo (RetVal = -1).");
                return -1;
            }

            try
            {
                FileInfo fi = new FileInfo(lFile);
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Nome file xml: " + lFile + " size: " + fi.Length.ToString());
            }
            catch (Exception)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Nome file xml: " + lFile + " size: N/D");
            }
            #endregion
            #region Read XML file
            XmlReaderClass xmlInvoiceRdr = new XmlReaderClass();
            string lEncoding = "";

            // Signed and plain files are loaded exactly as in the invoice import, with the literal
            // -2 in place of FileReadingError.
            if (Path.GetExtension(lFile).ToLower().Equals(".p7m"))
            {
                try
                {
                    string outXml = "";
                    if (CSignTools.GetXmlContent(lFile, out outXml, out lEncoding) == 0)
                    {
                        if (!string.IsNullOrEmpty(lEncoding) && !lEncoding.Equals("UTF-8"))
                            binxml = Encoding.GetEncoding(lEncoding).GetBytes(outXml);
                        else
                            binxml = Encoding.UTF8.GetBytes(outXml);
                        MemoryStream stream = new MemoryStream(binxml);
                        if (xmlInvoiceRdr.OpenFile(stream) != 0)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Lettura file " + lFile + " fallita. Impossibile procedere (RetVal = -2).");
                            return -2;
                        }
                        stream.Close();
                        stream.Dispose();
                    }
                    else
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Reperimento xml content fallito. (RetVal = -2).");
                        return -2;
                    }
                }
                catch (Exception exc)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore decodifica p7m : " + exc.Message);
                }
            }
            else
            {
                byte[] xmlBytes = CSignTools.GetXmlFileByteByEncoding(lFile, out lEncoding);
                if (xmlInvoiceRdr.OpenFile(new MemoryStream(xmlBytes)) != 0)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Lettura file " + lFile + " fallita. Impossibile procedere (RetVal = -2).");
                    return -2;
                }
                lEncoding = CSignTools.GetXmlFileEncoding(lFile);
            }

            XmlNodeList nodes = null;
            int retval = 0;
            try
            {
                // local-name() tests match elements whatever their namespace. The Order is looked
                // for first under a StandardBusinessDocument wrapper and then as the root element.
                // If neither has any nodes, the method returns -5.
                nodes = xmlInvoiceRdr.GetNodesValue("/*[local-name() = 'StandardBusinessDocument']/*[local-name() = 'Order']");
                if (nodes.Count == 0)
                    nodes = xmlInvoiceRdr.GetNodesValue("/*[local-name() = 'Order']");
                if (nodes.Count == 0)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore lettura corpo ordine");
                    return -5;
                }

                XmlNode xmlNode = null;

                // Number, date and type come from ID, IssueDate and OrderTypeCode only when not
                // passed as parameters. A missing element gives an empty value. The date loses its
                // dashes and is cut to eight characters.
                if (string.IsNullOrEmpty(lNUM))
                {
                    xmlNode = nodes[lPosXml - 1].SelectSingleNode("*[local-name() = 'ID']");
                    lNUM = xmlNode != null ? xmlNode.InnerText.Trim() : "";
                }
                if (string.IsNullOrEmpty(lIDATE))
                {
                    xmlNode = nodes[lPosXml - 1].SelectSingleNode("*[local-name() = 'IssueDate']");
                    lIDATE = xmlNode != null ? xmlNode.InnerText.Trim().Replace("-", "") : "";
                }
                if (lIDATE.Length > 8)
                    lIDATE = lIDATE.Substring(0, 8);

                if (string.IsNullOrEmpty(lITYPE))
                {
                    xmlNode = nodes[lPosXml - 1].SelectSingleNode("*[local-name() = 'OrderTypeCode']");
                    lITYPE = xmlNode != null ? xmlNode.InnerText.Trim() : "";
                }

                // The seller's EndpointID text is the identifier, and its first attribute,
                // whatever its name, is read as the scheme.
                XmlNode sellerID = nodes[lPosXml - 1].SelectSingleNode("*[local-name() = 'SellerSupplierParty']/*[local-name() = 'Party']/*[local-name() = 'EndpointID']");
                string sellerPIVA = (sellerID != null ? sellerID.InnerText.Trim() : "");
                string sellerSchema = "";
                if (sellerID != null)
                    sellerSchema = sellerID.Attributes.Count > 0 ? sellerID.Attributes[0].InnerText.Trim() : "";
                // Drops the first two characters: "XX123" becomes "123". An EndpointID that is
                // empty or one character long makes Substring throw, and the catch below then
                // returns -6.
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "P.IVA ditta : " + dataModule.ConfigData.IdFisc + " - P.IVA da file : " + sellerPIVA.Substring(2, sellerPIVA.Length - 2));

                // For these two schemes the identifier is compared with the configured IdFisc. A
                // mismatch gives "00000002". A match gives "00000000", or "00000003" when
                // NSOEnableToElaborate is off.
                if (sellerSchema.Equals("9906") || sellerSchema.Equals("0211"))
                {
                    if (!dataModule.ConfigData.IdFisc.Equals(sellerPIVA.Substring(2, sellerPIVA.Length - 2)))
                    {
                        lStatus = "00000002";
                    }
                    else
                    {
                        lStatus = "00000000";
                        if (!dataModule.ConfigData.NSOEnableToElaborate)
                            lStatus = "00000003";
                    }
                }
                else if (sellerSchema.Equals("9907") || sellerSchema.Equals("0210"))
                {
                    if (!dataModule.ConfigData.CodFisc.Equals(sellerPIVA.Substring(2, sellerPIVA.Length - 2)))
                    {
                        lStatus = "00000002";
                    }
                    else
                    {
                        lStatus = "00000000";
                        if (!dataModule.ConfigData.NSOEnableToElaborate)
                            lStatus = "00000003";
                    }
                }
                else if (sellerSchema.Equals("0201"))
                {
                    lStatus = "00000002";
                }

                XmlNode tmpNode = null;
                // The buyer's endpoint text and its first attribute become ENDPOINT and ENDPTYPE.
                // Together with the order number and date, they form the duplicate key.
                XmlNode buyerID = nodes[lPosXml - 1].SelectSingleNode("*[local-name() = 'BuyerCustomerParty']/*[local-name() = 'Party']/*[local-name() = 'EndpointID']");
                if (buyerID != null)
                {
                    lBuyerID = buyerID.InnerText.Trim();
                    lBuyerSchema = buyerID.Attributes.Count > 0 ? buyerID.Attributes[0].InnerText.Trim() : "";
                }
                tmpNode = nodes[lPosXml - 1].SelectSingleNode("*[local-name() = 'BuyerCustomerParty']/*[local-name() = 'Party']/*[local-name() = 'PartyName']/*[local-name() = 'Name']");
                lBuyerName = tmpNode != null ? tmpNode.InnerText.Trim() : "";
                tmpNode = nodes[lPosXml - 1].SelectSingleNode("*[local-name() = 'BuyerCustomerParty']/*[local-name() = 'Party']/*[local-name() = 'PartyTaxScheme']/*[local-name() = 'CompanyID']");
                lBuyerTaxID = tmpNode != null ? tmpNode.InnerText.Trim() : "";
                tmpNode = nodes[lPosXml - 1].SelectSingleNode("*[local-name() = 'BuyerCustomerParty']/*[local-name() = 'Party']/*[local-name() = 'Contact']/*[local-name() = 'Name']");
                lBuyerContact = tmpNode != null ? tmpNode.InnerText.Trim() : "";

                // Delivery dates are normalized like the issue date: dashes removed and cut to
                // eight characters.
                tmpNode = nodes[lPosXml - 1].SelectSingleNode("*[local-name() = 'Delivery']/*[local-name() = 'RequestedDeliveryPeriod']/*[local-name() = 'StartDate']");
                lDelDateStart = tmpNode != null ? tmpNode.InnerText.Trim().Replace("-", "") : "";
                if (lDelDateStart.Length > 8)
                    lDelDateStart = lDelDateStart.Substring(0, 8);
                tmpNode = nodes[lPosXml - 1].SelectSingleNode("*[local-name() = 'Delivery']/*[local-name() = 'RequestedDeliveryPeriod']/*[local-name() = 'EndDate']");
                lDelDateEnd = tmpNode != null ? tmpNode.InnerText.Trim().Replace("-", "") : "";
                if (lDelDateEnd.Length > 8)
                    lDelDateEnd = lDelDateEnd.Substring(0, 8);
                // Scans every Scope in the document header. The last one whose Type is
                // "PROCESSID", in any case, supplies ORDTRANS.
                XmlNodeList instanceNodes = xmlInvoiceRdr.GetNodesValue("/*[local-name() = 'StandardBusinessDocument']/*[local-name() = 'StandardBusinessDocumentHeader']/*[local-name() = 'BusinessScope']/*[local-name() = 'Scope']");
                lOrdTrans = "";
                if (instanceNodes != null)
                {
                    foreach (XmlNode instNode in instanceNodes)
                    {
                        tmpNode = instNode.SelectSingleNode("*[local-name() = 'Type']");
                        if ((tmpNode != null ? tmpNode.InnerText.Trim() : "").ToUpper().Equals("PROCESSID"))
                        {
                            tmpNode = instNode.SelectSingleNode("*[local-name() = 'InstanceIdentifier']");
                            lOrdTrans = tmpNode != null ? tmpNode.InnerText.Trim() : "";
                        }
                    }
                }

                lDoc2Number = "";
                lDoc2Date = "";
                lSellerPIVA = "";
                lOrdTransType = "";
                // The reference is split on '#', and only an exact four-part split fills the
                // fields: "ORD7#D#P#Cancelled" gives number ORD7, date D, endpoint P and type
                // Cancelled. RIFORDINEEX keeps the whole reference in every case.
                tmpNode = nodes[lPosXml - 1].SelectSingleNode("*[local-name() = 'OrderDocumentReference']/*[local-name() = 'ID']");
                if (tmpNode != null)
                {
                    lRifOrdine = tmpNode != null && !string.IsNullOrEmpty(tmpNode.InnerText) ? tmpNode.InnerText.Trim() : "";
                    string[] parts = tmpNode.InnerText.Trim().Split('#');
                    if (parts.Length == 4)
                    {
                        lDoc2Number = parts[0];
                        lDoc2Date = parts[1];
                        lSellerPIVA = parts[2];
                        lOrdTransType = parts[3];
                    }
                }
                // A cancellation overrides any status chosen above with "0000000A".
                if (lOrdTransType.Trim().ToLower().Equals("cancelled"))
                {
                    lStatus = "0000000A";
                }
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Identificarivo fornitore : " + sellerSchema + ":" + sellerPIVA + " - Stato ordine : " + lStatus);
            }
            catch (Exception)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore in lettura dati da file xml (RetVal = -5).");
                return -6;
            }
            #endregion

            #region check if file already exist
            // FILEXML is passed as excluded from the select. The check then looks for an existing
            // header with the same number, date, buyer endpoint and scheme, and returns -4 when
            // one exists.
            dataModule.dbTableTestaNso.ClearAllFieldsValue();
            dataModule.dbTableTestaNso.SetSelectExcludedFields("FILEXML", true);
            if (!dataModule.dbTableTestaNso.Select2("NUMORD = '" + lNUM.Replace("'", "''") + "' AND DATAORD = '" + lIDATE.Replace("'", "''") + "' AND ENDPOINT = '" + lBuyerID.Replace("'", "''") + "' AND ENDPTYPE = '" + lBuyerSchema.Replace("'", "''") + "'").Eof)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "L'ordine num. " + lNUM + " del " + lIDATE + " (file " + Path.GetFileNameWithoutExtension(lFile) + ") è già presente nella lista delle fatture (RetVal = -4).");
                return -4;
            }
            #endregion

            #region Calcoliamo IDTESTATA / IDRIGA
            // Clears the table objects and allocates the header and row IDs with the same
            // three-attempt loops as the invoice import.
            dataModule.ClearAllTableData();
            double idTestata = -1;
            double idRiga = -1;
            dataModule.dbTableTestaNso.ClearAllFieldsValue();
            int ntent = 0;
            while ((idTestata == -1) && (ntent < 3))
            {
                idTestata = dataModule.GetNumber(0);  //idtestata
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Tentativo " + (ntent + 1).ToString() + " - idtestata = " + idTestata.ToString());
                ntent++;
                System.Threading.Thread.Sleep(200);
            }
            ntent = 0;
            while ((idRiga == -1) && (ntent < 3))
            {
                idRiga = dataModule.GetNumber(1);  //idriga
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Tentativo " + (ntent + 1).ToString() + " - idriga = " + idRiga.ToString());
                ntent++;
                System.Threading.Thread.Sleep(200);
            }
            #endregion

            #region savemaster
            #region Write XML Info To Db - FATWEB
            dataModule.dbTableTestaNso.SetFieldValue("IDTESTATA", idTestata);
            dataModule.dbTableTestaNso.SetFieldValue("STATOORD", lStatus);
            dataModule.dbTableTestaNso.SetFieldValue("DATAORD", lIDATE);
            dataModule.dbTableTestaNso.SetFieldValue("NUMORD", lNUM);

            dataModule.dbTableTestaNso.SetFieldValue("ORDTRANS", lOrdTrans);
            dataModule.dbTableTestaNso.SetFieldValue("ORDTYPE", lITYPE);
            dataModule.dbTableTestaNso.SetFieldValue("DTDELIVERYSTART", lDelDateStart);
            dataModule.dbTableTestaNso.SetFieldValue("DTDELIVERYEND", lDelDateEnd);
            dataModule.dbTableTestaNso.SetFieldValue("DTRICORD", lDTRIC);

            dataModule.dbTableTestaNso.SetFieldValue("ENDPOINT", lBuyerID);
            dataModule.dbTableTestaNso.SetFieldValue("ENDPTYPE", lBuyerSchema);
            dataModule.dbTableTestaNso.SetFieldValue("ENDPPIVA", lBuyerTaxID);
            dataModule.dbTableTestaNso.SetFieldValue("ENDPDESCR", lBuyerName);
            dataModule.dbTableTestaNso.SetFieldValue("ENDPCONTACTEX", lBuyerContact);
            dataModule.dbTableTestaNso.SetFieldValue("RIFORDINEEX", lRifOrdine);
            if (Path.GetExtension(lFile).ToLower().Equals(".p7m"))
                dataModule.dbTableTestaNso.SetFieldValue("NOMEXML", Path.GetFileNameWithoutExtension(Path.GetFileNameWithoutExtension(lFile)));
            else
                dataModule.dbTableTestaNso.SetFieldValue("NOMEXML", Path.GetFileNameWithoutExtension(lFile));

            #region ALLEG_SN
            // "S" when the selected Order has an AdditionalDocumentReference/Attachment element;
            // otherwise "N".
            dataModule.dbTableTestaNso.SetFieldValue("ALLEG_SN", nodes[lPosXml - 1].SelectSingleNode("*[local-name() = 'AdditionalDocumentReference']/*[local-name() = 'Attachment']") == null ? "N" : "S");
            #endregion

            p7mFile = false;
            // Unlike invoices, FIRMA is always set from the extension here. An `.xml` file stores
            // its bytes from disk, and a `.p7m` stores the extracted XML.
            if (Path.GetExtension(lFile).ToLower().Equals(".xml"))// XML
            {
                dataModule.dbTableTestaNso.SetBlobFromFile("FILEXML", lFile);
                dataModule.dbTableTestaNso.SetFieldValue("FIRMA", "xml");
            }
            else if (Path.GetExtension(lFile).ToLower().Equals(".p7m"))//P7M
            {
                dataModule.dbTableTestaNso.SetFieldValue("FILEXML", binxml);
                p7mFile = true;
                dataModule.dbTableTestaNso.SetFieldValue("FIRMA", "p7m");
            }
            dataModule.dbTableTestaNso.SetFieldValue("ENCODING", lEncoding);
            dataModule.dbTableTestaNso.SetFieldValue("IDHUB", lIdHub);
            dataModule.dbTableTestaNso.SetFieldValue("PROTHUB", lProtHub);

            dataModule.dbTableTestaNso.SetFieldValue("STATO", "S");
            dataModule.dbTableTestaNso.SetFieldValue("UTENTE", dataModule.ConfigData.User);
            dataModule.dbTableTestaNso.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));

            // The header insert, the update of the original order and the history row all share
            // this transaction.
            IDbTransaction dbTransac = dataModule.dbTableTestaNso.dbConnection.StartTransaction();
            bool commitTransaction = false;

            dataModule.lastSqlError = "";
            try
            {
                if (dataModule.dbTableTestaNso.Insert(dbTransac) == 0)
                {

                    #region Aggiornamento stato dell'ordine originale (modificato/cancellato)
                    // When a reference exists, the earlier order it points to is updated. Its
                    // status becomes "00000001" for revised, "00000005" for cancelled and
                    // "00000003" otherwise.
                    if (!string.IsNullOrEmpty(lRifOrdine))
                    {
                        string lStatoAnnullamento = "00000003";
                        if (lOrdTransType.Trim().ToLower().Equals("revised"))
                            lStatoAnnullamento = "00000001";
                        else if (lOrdTransType.Trim().ToLower().Equals("cancelled"))
                            lStatoAnnullamento = "00000005";
                        dataModule.dbTableTestaNso.ClearAllFieldsValue();
                        dataModule.dbTableTestaNso.SetFieldValue("STATOORD", lStatoAnnullamento);
                        dataModule.dbTableTestaNso.SetFieldValue("UTENTE", dataModule.ConfigData.User);
                        dataModule.dbTableTestaNso.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                        // The earlier order is found by the reference's number, its date with
                        // dashes removed, and its third part as ENDPOINT. For example, a reference
                        // date written with dashes is compared as YYYYMMDD.
                        if (dataModule.dbTableTestaNso.Update("NUMORD = '" + lDoc2Number.Replace("'", "''") + "' AND DATAORD = '" + lDoc2Date.Replace("-", "").Replace("'", "''") + "' AND ENDPOINT = '" + lSellerPIVA.Replace("'", "''") + "'", dbTransac) == 0)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Stato ordine originale aggiornato con successo . Ord. " + lDoc2Number + " del " + lDoc2Date);
                        }
                        else
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore aggiornamento ordine originale : " + dataModule.lastSqlError + " (RetVal = -3).");
                            // A failed update does not stop the import. The history row is still
                            // written and committed, and the method ends by returning 2 instead of
                            // 0.
                            retval = 2;
                        }
                    }
                    #endregion

                    #region SavedRow
                    dataModule.dbTableRigheXml.ClearAllFieldsValue();
                    dataModule.dbTableRigheXml.SetFieldValue("IDTESTATA", idTestata);
                    dataModule.dbTableRigheXml.SetFieldValue("IDRIGA", idRiga);
                    dataModule.dbTableRigheXml.SetFieldValue("STATOFAT", "");
                    dataModule.dbTableRigheXml.SetFieldValue("STATOFAT2", lStatus);
                    // Written as hex: "82" for a normal import and "84" for a config import.
                    dataModule.dbTableRigheXml.SetFieldValue("OPERAZIONE", !cfgImport ? 130.ToString("X2") : 132.ToString("X2"));
                    dataModule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                    dataModule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                    dataModule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                    if (p7mFile)
                    {
                        dataModule.dbTableRigheXml.SetFieldValue("NOMEXML", Path.GetFileNameWithoutExtension(lFile));
                        dataModule.dbTableRigheXml.SetBlobFromFile("FILEXML", lFile);
                    }
                    else
                    {
                        dataModule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                        dataModule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);
                    }
                    dataModule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                    dataModule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", !cfgImport ? "Ordine NSO inserito correttamente" : "Ordine NSO inserito correttamente (da config)");
                    dataModule.dbTableRigheXml.SetFieldValue("UTENTEOP", dataModule.ConfigData.User);
                    dataModule.dbTableRigheXml.SetFieldValue("UTENTE", dataModule.ConfigData.User);
                    dataModule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));

                    // Commits only when the history insert succeeds. A failure rolls back the
                    // header and the original-order update together and returns -3.
                    if (dataModule.dbTableRigheXml.Insert(dbTransac) == 0)
                    {
                        dataModule.dbTableTestaNso.dbConnection.DoCommit(ref dbTransac);
                        commitTransaction = true;
                    }
                    else
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore salvataggio dati di testata (riga): " + dataModule.lastSqlError + " (RetVal = -3).");
                        dataModule.dbTableTestaNso.dbConnection.DoRollBack(ref dbTransac);
                        return -3;
                    }
                    #endregion SavedRow
                }
                else
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore salvataggio dati di testata: " + dataModule.lastSqlError + " (RetVal = -3).");
                    dataModule.dbTableTestaNso.dbConnection.DoRollBack(ref dbTransac);
                    return -3;
                }
            }
            catch (Exception)
            {
                dataModule.dbTableTestaNso.dbConnection.DoRollBack(ref dbTransac);
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore esecuzione sql: " + dataModule.lastSqlError + " (RetVal = -3).");
                return -3;
            }
            #endregion savemaster
            #endregion

            #region remove file if needed
            string tmpName = "";
            // Same delete rule as the invoice import, without a lot file. A failed delete returns
            // 1 after the commit.
            if (commitTransaction & removeFile)
            {
                try
                {
                    tmpName = lFile;
                    File.Delete(lFile);
                }
                catch (Exception exc)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Warning, cancellazione file " + tmpName + " fallita: " + exc.Message + " (RetVal = 1).");
                    return 1;
                }
            }
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, " Esecuzione terminata con successo (RetVal = 0).");
            // Returns 0, or 2 when the original order could not be updated.
            return retval;
            #endregion

        }

        /// <summary>
        /// Funzione iFEImportSvcLog
        /// </summary>
        /// <param name="param"></param>
        /// <returns>
        /// 0 = success
        /// -1101 = stringa dei parametri nulla
        /// -1100 = errore lettura parametri
        /// </returns>
        public static int iFEImportSvcLog(string param)
        {
            // Records one result reported by an import service as a row in the import-log table.
            // The values are taken from the IDCOMPANY, NOMEXML, RETCODE and EMSG tags.
            string lIdCompany = "";
            string lNomeXML = "";
            string lRetCode = "";
            string lErrorMsg = "";

            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] FEImportSvcLog - Inizio esecuzione");

            if (string.IsNullOrEmpty(param))
            {
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] FEImportSvcLog - Stringa xml dei parametri nulla (RetVal = -1101).");
                return FncRetCodeClass.EmptyParameterString;
            }

            XmlDocument xmlDoc = new XmlDocument();
            try
            {
                // Missing tags store empty strings. Only a null or empty string, or XML that fails
                // to parse, returns an error code.
                xmlDoc.LoadXml(param);
                XmlNode inode = xmlDoc.SelectSingleNode("/PARAM/IDCOMPANY");
                lIdCompany = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/NOMEXML");
                lNomeXML = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/RETCODE");
                lRetCode = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/EMSG");
                lErrorMsg = inode != null ? inode.InnerText.Trim() : "";
            }
            catch (Exception exc)
            {
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] FEImportSvcLog - Eccezione in lettura dei parametri: " + exc.Message);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] FEImportSvcLog - Param: " + param + " (RetVal = -1100).");
                return FncRetCodeClass.ErrorReadingParameterString;
            }

            // Clearing first keeps values from an earlier log row on this thread out of the new
            // one.
            dataModule.dbTableFEImpotLog.ClearAllFieldsValue();
            dataModule.dbTableFEImpotLog.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
            // The time has no separators, so a quarter past two in the afternoon, 45 seconds and
            // 120 ms, becomes "141545120". History rows use HH:mm:ss.fff instead.
            dataModule.dbTableFEImpotLog.SetFieldValue("ORA", DateTime.Now.ToString("HHmmssfff"));
            dataModule.dbTableFEImpotLog.SetFieldValue("IDCOMPANY", lIdCompany);
            dataModule.dbTableFEImpotLog.SetFieldValue("NOMEXML", lNomeXML);
            dataModule.dbTableFEImpotLog.SetFieldValue("RETCOD", lRetCode);
            dataModule.dbTableFEImpotLog.SetFieldValue("ERRORMSG", lErrorMsg);
            dataModule.dbTableFEImpotLog.SetFieldValue("MOSTRA_SN", "S");
            dataModule.dbTableFEImpotLog.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
            dataModule.dbTableFEImpotLog.SetFieldValue("UTENTE", dataModule.ConfigData.User);

            try
            {
                // Inserted without a transaction. A non-zero result or an exception is only
                // traced.
                if (dataModule.dbTableFEImpotLog.Insert(null) == 0)
                {
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] FEImportSvcLog - record salvato correttamente");
                }
                else
                {
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] FEImportSvcLog - errore scrittura record " + dataModule.lastSqlError);
                }
            }
            catch (Exception exc)
            {
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] FEImportSvcLog - errore scrittura record " + exc.Message);
            }
            // Once the parameters parse, the result is 0 whether or not the row was written.
            return 0;
        }

        /// <summary>
        /// Funzione LockSPPFE
        /// </summary>
        /// <param name="param">PARAMETRI<PARAM><NMOVCO></NMOVCO><NOMEXML></NOMEXML></PARAM></param>
        /// <returns>
        ///  0 = success
        /// -1 = numero movimento nullo
        /// -2 = errore aggiornamento database
        /// -1100 = errore lettura parametri
        /// -1101 = stringa dei parametri nulla
        /// </returns>
        public static int LockSPPFE(string param)
        {
            // Marks an accounting movement through two direct SQL updates, using the NMOVCO number
            // and the NOMEXML file name from the parameters.
            string lNMOVCO = "";
            string lFILEXML = "";

            if (string.IsNullOrEmpty(param))
            {
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] LockSPPFE - Stringa xml dei parametri nulla (RetVal = -1101).");
                return FncRetCodeClass.EmptyParameterString;
            }

            XmlDocument xmlDoc = new XmlDocument();
            try
            {
                xmlDoc.LoadXml(param);
                XmlNode inode = xmlDoc.SelectSingleNode("/PARAM/NMOVCO");
                lNMOVCO = inode != null ? inode.InnerText.Trim() : "";
                inode = xmlDoc.SelectSingleNode("/PARAM/NOMEXML");
                lFILEXML = inode != null ? inode.InnerText.Trim() : "";
            }
            catch (Exception exc)
            {
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] LockSPPFE - Eccezione in lettura dei parametri: " + exc.Message);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] LockSPPFE - Param: " + param + " (RetVal = -1100).");
                return FncRetCodeClass.ErrorReadingParameterString;
            }

            // An empty movement number returns -1 before any database access.
            if (string.IsNullOrEmpty(lNMOVCO)) // se il movimento è nullo non faccio nulla
                return -1;

            // The import-log table object is only used to run the raw statements below.
            dataModule.dbTableFEImpotLog.ClearAllFieldsValue();
            try
            {
                // Sets STATOXML to '1' on the MOVIVA row with this number. Quotes in the number
                // are doubled so they stay inside the SQL literal.
                dataModule.dbTableFEImpotLog.ExecuteNoQuery("UPDATE MOVIVA SET STATOXML = '1' WHERE MOVIVA.NUMERO = '" + lNMOVCO.Replace("'", "''") + "'");

                //Limitatore per lunghezza stringa del campo
                if (lFILEXML.Length >= 32)
                    lFILEXML = lFILEXML.Substring(0, 31);
                // Clears CODICEIVA and stores the file name on the MOVCO rows whose NUMERO or
                // RIFENUMERO equals the number. No transaction wraps the two updates, so an
                // exception here leaves the MOVIVA change in place. Names of 32 or more characters
                // are cut to 31: a 40-character name keeps its first 31.
                dataModule.dbTableFEImpotLog.ExecuteNoQuery("UPDATE MOVCO SET CODICEIVA = NULL, FILEXMLB2B = '" + lFILEXML.Replace("'", "''") + "' WHERE(MOVCO.NUMERO = '" + lNMOVCO.Replace("'", "''") + "' OR MOVCO.RIFENUMERO = '" + lNMOVCO.Replace("'", "''") + "')");

                // The results of ExecuteNoQuery are not checked. Only an exception changes the
                // outcome.
                return 0;
            }
            catch (Exception exc)
            {
                // Any exception from either update is traced and returns -2.
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] LockSPPFE - Errore aggiornamento DB : " + exc.Message);
                return -2;
            }
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="user"></param>
        /// <param name="passwd"></param>
        /// <returns></returns>
        public static bool CheckUser(string user, string passwd)
        {
            // Delegates to the thread's DataModule, so it needs a prior iLibraryInit on the same
            // thread.
            return dataModule.CheckUser(user, passwd);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public static CDataCursor GetAllUsers()
        {
            // Without a live connection it returns a new empty cursor rather than querying.
            if (!dataModule.dbTableUsers.dbConnection.IsConnected)
                return new CDataCursor();
            // Returns every user row, ordered by CODICE ascending.
            return dataModule.dbTableUsers.Select2(null, "CODICE ASC");
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="codice"></param>
        /// <param name="descriz"></param>
        /// <param name="pwd"></param>
        /// <param name="pwdnull"></param>
        /// <param name="attivo">string</param>
        /// <returns></returns>
        public static bool SetUser(string codice, string descriz, string pwd, string attivo, string pwdnull)
        {
            // Stays -1 unless Update or Insert runs. Only a result of 0 makes the method return
            // true.
            int ret = -1;
            // Returns false without touching the table when the connection is down.
            if (!dataModule.dbTableUsers.dbConnection.IsConnected)
                return false;
            
            // The user code is upper-cased and trimmed before the lookup, so " abc" and "ABC"
            // refer to the same user.
            bool hasRecords = !dataModule.dbTableUsers.Select2("CODICE = '" + codice.ToUpper().Trim().Replace("'", "''") + "'").Eof;
            
            // Clears values left from the existence select or earlier calls, so the save writes
            // only the fields set below.
            dataModule.dbTableUsers.ClearAllFieldsValue();

            // CODICE is set only for a new user. An existing user is found through the update
            // filter instead, and its code is not rewritten.
            if (!hasRecords)
                dataModule.dbTableUsers.SetFieldValue("CODICE", codice.ToUpper().Trim());
            
            dataModule.dbTableUsers.SetFieldValue("DESCRIZIONE", descriz);
            dataModule.dbTableUsers.SetFieldValue("SPPPWD", pwd);
            dataModule.dbTableUsers.SetFieldValue("PWDNULL", pwdnull);
            dataModule.dbTableUsers.SetFieldValue("STATO", attivo);
            // NUMMESI is reset to 0 on every save, whether inserting or updating.
            dataModule.dbTableUsers.SetFieldValue("NUMMESI", 0);
            dataModule.dbTableUsers.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
            dataModule.dbTableUsers.SetFieldValue("UTENTE", dataModule.ConfigData.User);

            try
            {
                // Updates the existing row matched by the normalized code, or inserts a new row
                // without a transaction.
                if (hasRecords)
                {
                    ret = dataModule.dbTableUsers.Update("CODICE = '" + codice.ToUpper().Trim().Replace("'", "''") + "'");
                }
                else
                { 
                    ret = dataModule.dbTableUsers.Insert(null);
                }

                if (ret == 0)
                    return true;
                else
                    return false;
            }
            catch (Exception)
            {
                // Any exception from the insert or update returns false.
                return false;
            }
        }

    }
}
