/*
 * Holds the data types for the dashboard's data module: a per-user local configuration saved and
 * loaded as XML, an enum of FEP feature flags, invoice status counters, filter value holders, and
 * a table of error return codes. The configuration class writes itself with Serializza, which Save
 * calls with a fixed file path. Deserializza reads back a separate instance, and both methods
 * record any exception message for GetErrorMsg. Each error code property asks the FEP library for
 * its version on every read and returns either a newer or an older numbering.
 */
using System;
using System.IO;
using System.Xml;
using System.Windows.Forms;
using System.Data.SQLite;

using System.Xml.Serialization;

using DPFEP = AlmeDex.OBVARIX.FEP.DPFEPlibrary;

namespace AlmeDex.OBVARIX.DashBoard.Common {
    public partial class DataModule : System.Windows.Forms.UserControl {
        #region CONFIG FILE !!!NON LOCALIZZATE!!!

        public partial class CConfigData {
            /// <summary>
            /// Per-user local settings that XmlSerializer writes and reads; only the public fields
            /// go to the XML, so exceptMsg is never persisted and only holds the message from the
            /// last failed Serializza or Deserializza on this instance.
            /// </summary>
            public class CLocalConfigData {
                public int UserXls;
                public bool UseWindowsPDFViewer;
                public CLocalFilter LocalFilter;
                public bool NoSaveLastFilter;
                protected string exceptMsg;

                /// <summary>
                /// Resets the settings to their defaults and clears the nested filter in place;
                /// LocalFilter must already be non-null, or the last line throws.
                /// </summary>
                public void Clear() {
                    UserXls = 0;
                    UseWindowsPDFViewer = false;
                    NoSaveLastFilter = false;
                    LocalFilter.Clear();
                }

                /// <summary>
                /// LocalFilter is created before Clear runs because Clear calls LocalFilter.Clear()
                /// and would otherwise dereference null; XmlSerializer also needs this public
                /// parameterless constructor to build instances.
                /// </summary>
                public CLocalConfigData() {
                    LocalFilter = new CLocalFilter();
                    LocalFilter.Clear();
                    Clear();
                }

                /// <summary>
                /// Writes this instance as XML to datafile and returns true, or returns false with
                /// the exception message kept for GetErrorMsg; exceptMsg is emptied first so a
                /// success leaves no earlier message behind.
                /// </summary>
                public bool Serializza(string datafile) {
                    exceptMsg = "";
                    try {
                        string path = Path.GetDirectoryName(datafile);
                        // The parent directory is created when missing, so the first save on a
                        // machine does not fail just because the folder is absent.
                        if (!Directory.Exists(path)) {
                            Directory.CreateDirectory(path);
                        }
                        TextWriter wrt = new StreamWriter(datafile);
                        XmlSerializer xmls = new XmlSerializer(typeof(CLocalConfigData));
                        xmls.Serialize(wrt, this);
                        wrt.Close();
                        return true;
                    }
                    catch (Exception ex) {
                        exceptMsg = ex.Message;
                        return false;
                    }
                }

                /// <summary>
                /// Reads datafile and returns a new instance built from the XML, leaving this
                /// instance untouched, so callers must use the returned object rather than expect
                /// this one to change. On any failure (missing file, malformed XML, a DTD) it
                /// clears this instance to defaults, stores the message and returns this, so the
                /// caller always gets a non-null result.
                /// </summary>
                public CLocalConfigData Deserializza(string datafile) {
                    try {
                        using (FileStream fs = new FileStream(datafile, FileMode.Open))
                        using (XmlReader xtr = new XmlTextReader(fs) { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null }) {
                            XmlSerializer xmls = new XmlSerializer(typeof(CLocalConfigData));
                            // The cast follows from the serializer being built for
                            // CLocalConfigData; a root element of another type throws and is
                            // handled by the catch below.
                            CLocalConfigData retData = (CLocalConfigData)xmls.Deserialize(xtr);
                            xtr.Close();
                            fs.Close();
                            return retData;
                        }
                    }
                    catch (Exception ex) {
                        // Clear runs before exceptMsg is set, so the caller receives a defaulted
                        // object that still carries the error text.
                        Clear();
                        exceptMsg = ex.Message;
                        return this;
                    }
                }

                /// <summary>
                /// Saves to a fixed file inside a subfolder of the current user's roaming
                /// application data folder; the path is joined with a backslash, so it assumes
                /// Windows separators. The result and error handling are those of Serializza.
                /// </summary>
                public bool Save() {
                    string cfgFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + @"\siglapp\DPSDashBoard.cfg";
                    return Serializza(cfgFile);
                }

                /// <summary>
                /// Returns the message from the last failed call on this instance; after a
                /// successful Serializza it is empty.
                /// </summary>
                public string GetErrorMsg() {
                    return exceptMsg;
                }
            }

        }
        #endregion .Config File

        #region FEP ENUM Flags
        /// <summary>
        /// Members take implicit values 0 to 14 in declaration order, so inserting or reordering a
        /// member changes the number of every member after it.
        /// </summary>
        public enum FEPFlags { 
            VALFIR,         // Validazione FIR
            INVIO,          // Invio FE
            INVIOPA,        // Automazione Invio a PA
            NOTIF,          // Semaforo NOTIFICA
            RICFAT,         // Ricezione fattura Passiva e Notifica Fattura Passiva AGGING
            RIEPFT,         // Directory esportazioni Fatture Elettroniche
            BTCHANGESTATUSFR, // Cambio stato FR
            ORDNSO,         // Ordina righe NSO
            BTCHANGESTATUSNSO, // Cambio stato NSO
            REVDOC,         // Revisione docuuenti FE
            REVPNI,         // Revisione formati PIVA NIN CF
            ACQXML,         // Automazione Import fatture xml, notifiche xml
            RIPXML,         // Ripulisce direcoty IMPORT fattura PA
            ACXMLCP,        // Automazione esportazione fatture PA
            NSOTOSIGLA,     // importazioni documenti NSO
        }
    }
    #endregion .FEP ENUM Flags

    #region CLASSES

    /// <summary>
    /// Holds counts of electronic invoices (FE), public administration invoices among them (FE_PA),
    /// received invoices (FR) and NSO documents; the fields are public and set directly by other
    /// code.
    /// </summary>
    public class CInvoiceCounter {
        public int TotFE;
        public int FEdaInviare;
        public int FEricevutaConsegna;
        public int FEnotificaScarto;
        public int FEmancataConsegna;
        public int FEattesaNotifica;
        public int FE_PAaccettata;
        public int FE_PArifiutata;
        public int FE_PAdecorrenzaTermini;
        public int FE_PAmancataConsegna;
        public int TotFR;
        public int FRdaGestire;
        public int FRdaContab;
        public int FRdaNonContab;
        public int FRcontabilizzate;
        public int TotNSO;
        public int NSOinEssere;
        /// <summary>
        /// Sets every counter to zero, leaving the new object in the same state that Clear
        /// produces.
        /// </summary>
        public CInvoiceCounter() {
            TotFE = 0;
            FEdaInviare = 0;
            FEricevutaConsegna =0;
            FEnotificaScarto = 0;
            FEmancataConsegna = 0;
            FEattesaNotifica = 0;
            FE_PAaccettata =0;
            FE_PArifiutata = 0;
            FE_PAdecorrenzaTermini = 0;
            FE_PAmancataConsegna = 0;
            TotFR = 0;
            FRdaGestire = 0;
            FRdaContab = 0;
            FRdaNonContab = 0;
            FRcontabilizzate = 0;
            TotNSO = 0;
            NSOinEssere = 0;
        }
        /// <summary>
        /// Resets all seventeen counters, including the two NSO fields, so the object can be reused
        /// for a fresh count.
        /// </summary>
        public void Clear() {
            TotFE = 0;
            FEdaInviare = 0;
            FEricevutaConsegna = 0;
            FEnotificaScarto = 0;
            FEmancataConsegna = 0;
            FEattesaNotifica = 0;
            FE_PAaccettata = 0;
            FE_PArifiutata = 0;
            FE_PAdecorrenzaTermini = 0;
            FE_PAmancataConsegna = 0;
            TotFR = 0;
            FRdaGestire = 0;
            FRdaContab = 0;
            FRdaNonContab = 0;
            FRcontabilizzate = 0;
            TotNSO = 0;
            NSOinEssere = 0;
        }
        /// <summary>
        /// True only when every FE, FE_PA and FR counter is zero; TotNSO and NSOinEssere are not
        /// tested, so an object with NSOinEssere = 3 and all other fields zero still returns true.
        /// </summary>
        public bool CheckIsAllZero() {
            return ((TotFE == 0) && (FEdaInviare == 0) && 
                    (FEricevutaConsegna == 0) &&
                    (FEnotificaScarto == 0) &&
                    (FEmancataConsegna == 0) && 
                    (FEattesaNotifica == 0) && 
                    (FE_PAaccettata == 0) && 
                    (FE_PArifiutata == 0) && 
                    (FE_PAdecorrenzaTermini == 0) && 
                    (FE_PAmancataConsegna == 0) && 
                    (TotFR == 0) && 
                    (FRdaGestire == 0) && 
                    (FRdaContab == 0) && 
                    (FRdaNonContab == 0) && 
                    (FRcontabilizzate == 0));
        }
        /// <summary>
        /// Covers the general FE counters and the four FE_PA counters, so when this returns true
        /// CheckIsAllPAFEZero is also true.
        /// </summary>
        public bool CheckIsAllFEZero() {
            return ((TotFE == 0) && (FEdaInviare == 0) && 
                    (FEricevutaConsegna == 0) &&
                    (FEnotificaScarto == 0) &&
                    (FEmancataConsegna == 0) && 
                    (FEattesaNotifica == 0) && 
                    (FE_PAaccettata == 0) && 
                    (FE_PArifiutata == 0) && 
                    (FE_PAdecorrenzaTermini == 0) && 
                    (FE_PAmancataConsegna == 0));
        }
        /// <summary>
        /// Tests only the five FR counters; FE and NSO values do not affect the result.
        /// </summary>
        public bool CheckIsAllFRZero() {
            return ((TotFR == 0) && 
                    (FRdaGestire == 0) && 
                    (FRdaContab == 0) && 
                    (FRdaNonContab == 0) && 
                    (FRcontabilizzate == 0));
        }
        /// <summary>
        /// Tests only the four public administration counters, a subset of those checked by
        /// CheckIsAllFEZero.
        /// </summary>
        public bool CheckIsAllPAFEZero() {
            return ((FE_PAaccettata == 0) && 
                    (FE_PArifiutata == 0) && 
                    (FE_PAdecorrenzaTermini == 0) && 
                    (FE_PAmancataConsegna == 0));
        }
    }

    /// <summary>
    /// Date range for a chart filter; Clear restores both fields to the empty strings they start
    /// with.
    /// </summary>
    public class CFilterValueChart {
        public string fromDate = "";
        public string toDate = "";
        public void Clear() {
            fromDate = "";
            toDate = "";
        }
    }

    /// <summary>
    /// Filter criteria for a document list. A new instance starts with statusIndex -1, numtoshow
    /// 100, empty strings, zero ints and false flags.
    /// </summary>
    public class CFilterValue {
        public string fromDate = "";
        public string toDate = "";
        public string fromNumber = "";
        public string toNumber = "";
        public int statusIndex = -1;
        public string ragSoc = "";
        public string PIVA = "";
        public int numtoshow = 100;
        public string regiva_cod = "";
        public int selDocRicezType;
        public int tabselected;
        public bool onlyFattPA;
        public string SPPuser = "";
        public bool onlyAutoInvoiceFR;
        /// <summary>
        /// Restores exactly the state of a freshly built instance, including statusIndex -1 and
        /// numtoshow 100, so clearing and constructing are interchangeable.
        /// </summary>
        public void Clear() {
            fromDate = "";
            toDate = "";
            fromNumber = "";
            toNumber = "";
            statusIndex = -1;
            ragSoc = "";
            PIVA = "";
            numtoshow = 100;
            regiva_cod = "";
            tabselected = 0;
            onlyFattPA = false;
            selDocRicezType = 0;
            SPPuser = "";
            onlyAutoInvoiceFR = false;
        }
    }
    #endregion

    #region RET VAL
    #region RET VAL StdAlone
    /// <summary>
    /// Error return codes that follow the FEP library version. When DPFEP.GetVersionNumber() is at
    /// least DPFEP.MinVerNewCreateTablesRetVal, the table creation errors run from -50001 to -50010
    /// and the update and check errors from -66000 to -66023; below it, each property returns a
    /// small negative code instead. Because these are properties and not constants, they cannot be
    /// used as switch case labels.
    /// </summary>
    public class FncRetValDataModule {
        #region Singleton Ret Vals

        /// <summary>
        /// The version is read again on every access, so the result follows the library at call
        /// time; for example, a version at or above the threshold gives -50001, and a lower one
        /// gives -26.
        /// </summary>
        public static int CreatePecCfgError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -50001;
                else
                    return -26;
            }
        }

        public static int CreateTestaXmlError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -50002;
                else
                    return -27;
            }
        }
        public static int CreateRigheXmlError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -50003;
                else
                    return -28;
            }
        }
        public static int CreateFepEmailError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -50004;
                else
                    return -29;
            }
        }
        public static int CreateNoteXmlError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -50005;
                else
                    return -30;
            }
        }
        /// <summary>
        /// Below the threshold this returns -31, the same value that CreateCfgFatElError returns,
        /// so in that case the two codes cannot be told apart by value.
        /// </summary>
        public static int CreateFepImpFeError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -50006;
                else
                    return -31;
            }
        }

        public static int CreateFepConserVhError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -50007;
                else
                    return -38;
            }
        }
        public static int CreateFepTestaNsoError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -50008;
                else
                    return -40;
            }
        }
        /// <summary>
        /// Below the threshold this gives -31, equal to CreateFepImpFeError's older code; at or
        /// above it, -50009 keeps the two distinct.
        /// </summary>
        public static int CreateCfgFatElError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -50009;
                else
                    return -31;
            }
        }
        public static int CreateFepUsersError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -50010;
                else
                    return -24;
            }
        }

        /// <summary>
        /// Update and check errors use the -66000 range; at or above the threshold this one gives
        /// -66000, and below it the older code is -1.
        /// </summary>
        public static int UpdateCfgFatElReleaseDBError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66000;
                else
                    return -1;
            }
        }
        public static int CheckCfgFatElError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66001;
                else
                    return -32;
            }
        }
        /// <summary>
        /// Below the threshold this returns -25, the same value as UpdateLottoSNvalueError's older
        /// code.
        /// </summary>
        public static int CreateFepAdminUserError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66002;
                else
                    return -25;
            }
        }
        public static int InsertUpdateCodDittaStdAloneError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66003;
                else
                    return -33;
            }
        }
        public static int InsertUpdateRagSocStdAloneError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66004;
                else
                    return -34;
            }
        }
        public static int InsertUpdateIdFiscStdAloneError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66005;
                else
                    return -35;
            }
        }
        public static int UpdateFRStatusError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66006;
                else
                    return -36;
            }
        }
        public static int UpdateDtRicFatApexDefaultError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66007;
                else
                    return -37;
            }
        }
        public static int UpdateRegIvaApexDefaultError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66008;
                else
                    return -10;
            }
        }
        public static int UpdateRagSocApexDefaultError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66009;
                else
                    return -11;
            }
        }
        public static int UpdateCognomeNomeApexDefaultError { 
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66010;
                else
                    return -12;
            }
        }
        public static int UpdatePecApexDefaultError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66011;
                else
                    return -13;
            }
        }
        public static int UpdateProgInvApexDefaultError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66012;
                else
                    return -14;
            }
        }
        public static int UpdateNumTeDocApexDefaultError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66013;
                else
                    return -15;
            }
        }
        public static int UpdateNumMovCoApexDefaultError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66014;
                else
                    return -16;
            }
        }
        public static int UpdateNumProtDataProtApexDefaultError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66015;
                else
                    return -17;
            }
        }
        public static int UpdateFirmaApexDefaultError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66016;
                else
                    return -18;
            }
        }
        public static int UpdateExtKeyApexDefaultError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66017;
                else
                    return -19;
            }
        }
        public static int UpdateIdHubApexDefaultError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66018;
                else
                    return -20;
            }
        }
        public static int UpdateAlignFtXmlNameDefaultError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66019;
                else
                    return -22;
            }
        }
        public static int UpdatePecNullValDefaultError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66020;
                else
                    return -23;
            }
        }
        /// <summary>
        /// Below the threshold this gives -25, matching CreateFepAdminUserError; at or above it,
        /// -66021 is unique.
        /// </summary>
        public static int UpdateLottoSNvalueError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66021;
                else
                    return -25;
            }
        }
        /// <summary>
        /// Below the threshold this returns -26, matching CreatePecCfgError's older code.
        /// </summary>
        public static int UpdatePIvaVoidError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66022;
                else
                    return -26;
            }
        }
        /// <summary>
        /// The last code in the -66000 range; at or above the threshold this gives -66023, and
        /// below it -45.
        /// </summary>
        public static int UpdateRifOrdNsoExError {
            get {
                if (DPFEP.GetVersionNumber() >= DPFEP.MinVerNewCreateTablesRetVal)
                    return -66023;
                else
                    return -45;
            }
        }
        /// <summary>
        /// Unlike the properties above, this value does not depend on the library version; -65000
        /// lies between the -50000 and -66000 ranges, so it matches none of the newer codes.
        /// </summary>
        public static int StepExecuteError = -65000;
        #endregion
    }
    #endregion
    #endregion

}
