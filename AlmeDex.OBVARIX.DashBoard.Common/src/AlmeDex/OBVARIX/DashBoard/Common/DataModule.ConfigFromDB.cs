/*
 * Loads the dashboard configuration from the database into the fields of the nested CConfigData
 * class, and defines CLocalFilter, a holder for saved grid filters. GetCfgFromDB first resets a
 * fixed group of flags and NSO hub settings to defaults. If the module's connection is open, it
 * reads one row of the PEC table into mail server settings, giving each null column a fallback. It
 * then walks every row of the CFGFATEL table and matches each row's numeric CODICE against named
 * constants to decide which property receives NDATA or SDATA. CLocalFilter only resets its filter
 * strings or replaces nulls with empty strings.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Forms;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Logger;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    public partial class DataModule : UserControl
    {
        public partial class CConfigData
        {
            /// <summary>
            /// Needs dmodule to expose dbConnection1, dbTablePECCfg and dbTableCfg. The resets
            /// below run before the connection check, so a disconnected module still ends with
            /// those defaults, while every other property keeps whatever it held before.
            /// isStandAlone decides whether the company identity rows (code, business name, fiscal
            /// id) are applied at all.
            /// </summary>
            public void GetCfgFromDB(DataModule dmodule, bool isStandAlone = false) 
            {
                // Scratch holder reused for each PEC column read, so every assignment depends only
                // on the GetFieldValue call just before it.
                object oVal = null; 
                // Reused for three different values (company code, business name and fiscal id),
                // not only the company code.
                String sTmpCodDitta = "";
                // These defaults survive whenever the matching CFGFATEL row is missing. For
                // example, with no CFGNSOVARHUBSRVPORT row, NSOVARHUBSrvPort stays 9229 after the
                // load.
                NotUseFlyOutPopUp = false; 
                SummarySplitFE1Chart = false; 
                EnableProcessesNotif = false;
                ConfermaDaContabilizzare = false;
                AbilitaGestioneDirittoCambiaStatoFR = false;
                AbilitaContabilizPerUtente = false;
                DocumentExportType = 0;
                NSOVARHUBuseFRcfg = true;
                NSOVARHUBdownlPath = "";
                NSOVARHUBSrvDedicato = "";
                NSOVARHUBSrvPort = 9229;
                NSOGenericHUBuseFRcfg = true;
                NSOGenericHUBdownlPath = "";
                // Kept unless a CFGNSOSENDERDOMAIN row with a non-null SDATA is found in the loop
                // below.
                NSOSenderDomain = "pec.sogei.it";
                UseVARHUB = false;
                UseGenericHUB = false;
                ForcedCSinSelect = false;

                // When the connection is closed, nothing past the resets runs and nothing is
                // logged.
                if (dmodule.dbConnection1.IsConnected)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "GetCfgFromDB Start");
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] " + "DataModule - GetCfgFromDB Start ");

                    //config data for certified email transactions
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Lettura dati configurazione PEC");
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SELECT * FORM PECCFG");
                    oVal = null;
                    // Only the cursor's current item is read, which is a single PEC row. On an
                    // empty table Eof is true, the block is skipped and every PEC property keeps
                    // its earlier value.
                    var dcursor = dmodule.dbTablePECCfg.Select2(null, null, true);
                    if (!dcursor.Eof)
                    {
                        // Each PEC column follows the same pattern: a null field value takes the
                        // fallback, and anything else is converted and trimmed.
                        oVal = dcursor.GetCurrentItem().GetFieldValue("IMAPSRV1", false);
                        this.ImapSrv1 = oVal != null ? Convert.ToString(oVal).Trim() : "";
                        oVal = dcursor.GetCurrentItem().GetFieldValue("IMAPPORT1", false);
                        // A null port falls back to 143. A value that Convert.ToInt32 cannot parse
                        // throws, and nothing here catches it, so the rest of the load is skipped.
                        this.ImapPort1 = oVal != null ? Convert.ToInt32(oVal) : 143;
                        oVal = dcursor.GetCurrentItem().GetFieldValue("SMTPSRV1", false);
                        this.SmtpSrv1 = oVal != null ? Convert.ToString(oVal).Trim() : "";
                        oVal = dcursor.GetCurrentItem().GetFieldValue("SMTPPORT1", false);
                        // The SMTP port falls back to 465 when the column is null.
                        this.SmtpPort1 = oVal != null ? Convert.ToInt32(oVal) : 465;
                        oVal = dcursor.GetCurrentItem().GetFieldValue("SRVUSER1", false);
                        this.SrvUser1 = oVal != null ? Convert.ToString(oVal).Trim() : "";
                        // Unlike the other fields, a null password does not reset SrvPwd1, so the
                        // value from a previous load remains.
                        oVal = dcursor.GetCurrentItem().GetFieldValue("SRVPWD1", false);
                        if (oVal != null)
                        {
                            this.SrvPwd1 = Convert.ToString(oVal).Trim() != "" ? Convert.ToString(oVal).Trim() : "";
                        }
                        oVal = dcursor.GetCurrentItem().GetFieldValue("DELMSG1", false);
                        // Upper-cased, so a stored "s" becomes "S". A null column gives "N".
                        this.DelMsg1 = (oVal != null ? Convert.ToString(oVal).Trim().ToUpper() : "N");
                        oVal = dcursor.GetCurrentItem().GetFieldValue("EMAILUSR1", false);
                        this.MailFrom1 = (oVal != null ? Convert.ToString(oVal).Trim() : "");
                        oVal = dcursor.GetCurrentItem().GetFieldValue("MAILFOLDER1", false);
                        // A null folder name falls back to "INBOX".
                        this.Imap1FolderName = (oVal != null ? Convert.ToString(oVal).Trim() : "INBOX");
                        // Two cases fall back to "SSL2": a null value, and a value whose untrimmed
                        // text is empty. A value made only of blanks is not empty before the trim,
                        // so it ends up as "".
                        if (dcursor.GetCurrentItem().GetFieldValue("PROTOCOLSRV1", false) == null)
                        {
                            this.ProtocolSrv1 = "SSL2";
                        }
                        else
                        {
                            this.ProtocolSrv1 = !String.IsNullOrEmpty(dcursor.GetCurrentItem().GetFieldValue("PROTOCOLSRV1", false).ToString()) ? Convert.ToString(dcursor.GetCurrentItem().GetFieldValue("PROTOCOLSRV1", false)).Trim() : "SSL2";
                        }
                        // The second server set repeats the first for server, ports, user,
                        // password, delete flag and sender, but has no folder or protocol column.
                        oVal = dcursor.GetCurrentItem().GetFieldValue("IMAPSRV2", false);
                        this.ImapSrv2 = oVal != null ? Convert.ToString(oVal).Trim() : "";
                        oVal = dcursor.GetCurrentItem().GetFieldValue("IMAPPORT2", false);
                        this.ImapPort2 = oVal != null ? Convert.ToInt32(oVal) : 143;
                        oVal = dcursor.GetCurrentItem().GetFieldValue("SMTPSRV2", false);
                        this.SmtpSrv2 = oVal != null ? Convert.ToString(oVal).Trim() : "";
                        oVal = dcursor.GetCurrentItem().GetFieldValue("SMTPPORT2", false);
                        this.SmtpPort2 = oVal != null ? Convert.ToInt32(oVal) : 465;
                        oVal = dcursor.GetCurrentItem().GetFieldValue("SRVUSER2", false);
                        this.SrvUser2 = oVal != null ? Convert.ToString(oVal).Trim() : "";
                        // As with the first password, a null SRVPWD2 leaves SrvPwd2 unchanged.
                        oVal = dcursor.GetCurrentItem().GetFieldValue("SRVPWD2", false);
                        if (oVal != null)
                        {
                            this.SrvPwd2 = Convert.ToString(oVal).Trim() != "" ? Convert.ToString(oVal).Trim() : "";
                        }
                        oVal = dcursor.GetCurrentItem().GetFieldValue("DELMSG2", false);
                        this.DelMsg2 = (oVal != null ? Convert.ToString(oVal).Trim().ToUpper() : "N");
                        oVal = dcursor.GetCurrentItem().GetFieldValue("EMAILUSR2", false);
                        this.MailFrom2 = (oVal != null ? Convert.ToString(oVal).Trim() : "");
                        // The two SDI strings have no fallback other than "".
                        oVal = dcursor.GetCurrentItem().GetFieldValue("SDI1SEND", false);
                        this.Sdi1Send = (oVal != null ? Convert.ToString(oVal).Trim() : "");
                        oVal = dcursor.GetCurrentItem().GetFieldValue("SDISTDN", false);
                        this.SdiStdn = (oVal != null ? Convert.ToString(oVal).Trim() : "");

                        //new settings for NSO
                        if (dcursor.GetCurrentItem().GetFieldValue("NSOUSEFRSRV", false) != null)
                        {
                            this.NSOuseImapFRCfg = !String.IsNullOrEmpty(Convert.ToString(dcursor.GetCurrentItem().GetFieldValue("NSOUSEFRSRV", false)).Trim()) ? Convert.ToString(dcursor.GetCurrentItem().GetFieldValue("NSOUSEFRSRV", false)).Trim().Equals("S") : true;
                        }
                        else
                        {
                            this.NSOuseImapFRCfg = true;
                        }
                        // The NSO IMAP server and port follow the same null fallbacks as the first
                        // server set ("" and 143).
                        oVal = dcursor.GetCurrentItem().GetFieldValue("NSOIMAPSRV", false);
                        this.NSOImapSrv = oVal != null ? Convert.ToString(oVal).Trim() : "";
                        oVal = dcursor.GetCurrentItem().GetFieldValue("NSOIMAPPORT", false);
                        this.NSOImapPort = oVal != null ? Convert.ToInt32(oVal) : 143;
                        // Same three-way rule as NSOUSEFRSRV: null or blank gives true, otherwise
                        // only "S" gives true.
                        if (dcursor.GetCurrentItem().GetFieldValue("NSOUSEFRACCOUNT", false) != null)
                        {
                            this.NSOuseFRaccountData = !String.IsNullOrEmpty(Convert.ToString(dcursor.GetCurrentItem().GetFieldValue("NSOUSEFRACCOUNT", false)).Trim()) ? Convert.ToString(dcursor.GetCurrentItem().GetFieldValue("NSOUSEFRACCOUNT", false)).Trim().Equals("S") : true;
                        }
                        else
                        {
                            this.NSOuseFRaccountData = true;
                        }
                        oVal = dcursor.GetCurrentItem().GetFieldValue("NSOSRVUSER", false);
                        this.NSOSrvUser = oVal != null ? Convert.ToString(oVal).Trim() : "";
                        // A null NSO password keeps the previous NSOSrvPwd, matching the other
                        // password columns.
                        oVal = dcursor.GetCurrentItem().GetFieldValue("NSOPWDUSER", false);
                        if (oVal != null)
                        {
                            this.NSOSrvPwd = Convert.ToString(oVal).Trim() != "" ? Convert.ToString(oVal).Trim() : "";
                        }
                        oVal = dcursor.GetCurrentItem().GetFieldValue("NSOEMAILUSR", false);
                        this.NSOMailFrom = (oVal != null ? Convert.ToString(oVal).Trim() : "");
                        oVal = dcursor.GetCurrentItem().GetFieldValue("NSODELMSG", false);
                        // A null column gives "N". The value is trimmed but not upper-cased.
                        this.NSODelMsg = oVal != null ? Convert.ToString(oVal).Trim() : "N";
                        // Same "SSL2" fallback rule as PROTOCOLSRV1, applied to the NSO protocol
                        // column.
                        if (dcursor.GetCurrentItem().GetFieldValue("NSOPROTOCOL", false) == null)
                        {
                            this.NSOProtocolSrv = "SSL2";
                        }
                        else
                        {
                            this.NSOProtocolSrv = !String.IsNullOrEmpty(dcursor.GetCurrentItem().GetFieldValue("NSOPROTOCOL", false).ToString()) ? Convert.ToString(dcursor.GetCurrentItem().GetFieldValue("NSOPROTOCOL", false)).Trim() : "SSL2";
                        }
                        oVal = dcursor.GetCurrentItem().GetFieldValue("NSOMAILFOLDER", false);
                        // The NSO folder falls back to "INBOX" like Imap1FolderName.
                        this.NSOImapFolderName = (oVal != null ? Convert.ToString(oVal).Trim() : "INBOX");
                    }

                    //config data for invoice jurnaling and automatic processes
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Lettura dati configurazione CFGFATEL");
                    // Paired with the Trace.Unindent after the row loop, so the per-row trace
                    // lines appear nested under this section.
                    Trace.Indent();
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SELECT * FORM CFGFATEL");  
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] " + "DataModule - GetCfgFromDB SELECT * FORM CFGFATEL");

                    // Rows arrive sorted by CODICE ascending. If a code occurs in several rows,
                    // the last one processed decides the value, because every branch overwrites
                    // its property.
                    List<DBTableObj> dtList = dmodule.dbTableCfg.Select2(null, "CODICE ASC", false).retList;

                    // These four defaults are set only on a connected load, before the null check,
                    // so they stay in effect even when the row list is null.
                    SkinName = "Office 2013 Dark Gray";
                    UiLanguage = "Italiano";
                    NumMaxRecordShow = 100;
                    MaxPrintingDPI = 0;

                    // With no list, an error is logged and the method returns before the "End" log
                    // lines.
                    if (dtList == null)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Select return is null");
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] " + "DataModule - GetCfgFromDB : select return is null");                        
                        return;
                    }
                    else
                    {
                        // For each row, the values are logged first; then CODICE is compared
                        // against each constant to pick a single target property.
                        foreach (var dtRow in dtList)
                        {
                            Trace.Indent();
                            // The try covers only the logging. A null NDATA logs as 0 and a null
                            // SDATA logs as "", because Convert maps null to 0 and "". Other
                            // conversion exceptions are logged together with the code, and the row
                            // is still dispatched below.
                            try
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, 
                                    "Record: " + Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)).ToString() +
                                    " ndata: " + Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)).ToString() +
                                    " sdata: " + Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim());
                                Trace.WriteLine("record: " + Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)).ToString() +
                                    " ndata: " + Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)).ToString() +
                                    " sdata: " + Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim());
                            }
                            catch (Exception e)
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, 
                                    "Record: " + Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)).ToString() +
                                    " eccezione in conversione ndata/sdata: " + e.Message);
                                Trace.WriteLine("record: " + Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)).ToString() +
                                    " eccezione in conversione ndata/sdata: " + e.Message);
                            }
                            Trace.Unindent();

                            //skin name
                            if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGSKINNAME)
                            {
                                // Replaces the default skin name set before the loop.
                                SkinName = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim();
                            }
                            //language
                            if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGLANGUAGE)
                            {
                                // Replaces the "Italiano" default set before the loop.
                                UiLanguage = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim();
                            }
                            //folder where xslt file(s) for invoice view are present/saved
                            if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGXSL1)
                            {
                                XslAssoSoftware = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim(); //stylesheet folder with few changes
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGXSL2)
                            {
                                XslAdE = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim(); //stylesheet for AdE standard 
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGXSL3)
                            {
                                XslVarHub = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim(); //stylesheet for AdE Varhub
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGXSL4)
                            {
                                XslCustom = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim(); //custom stylesheet 
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGXSLDEFAULT)
                            {
                                //stylesheet selected by default in view invoice form
                                if (LocalConfigData.UserXls > 1)
                                {
                                    DefaultXsl = LocalConfigData.UserXls - 2;
                                    AskTypeXsl = 1;
                                }
                                else
                                {
                                    DefaultXsl = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false));
                                }
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGXSLREQTYPE)
                            {
                                //flag to enable type of xsl to show (standard/ass. software/revenue agency/custom/all 5)
                                if (LocalConfigData.UserXls >= 1)
                                {
                                    if (LocalConfigData.UserXls == 1)
                                    {
                                        AskTypeXsl = 0;
                                    }
                                    if (LocalConfigData.UserXls >= 2)
                                    {
                                        DefaultXsl = LocalConfigData.UserXls - 2;
                                    }
                                }
                                else
                                {
                                    AskTypeXsl = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false));
                                }
                            }
                            //other automatic process setting (download certified email to file system)
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGSAVEMAILCOPY)
                            {
                                // Only NDATA 1 enables saving. Any other number, including 2,
                                // disables it.
                                SaveMailCopy = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)) == 1;
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGSAVEMAILAS)
                            {
                                // Stored as a raw number with no range check.
                                SaveMailAs = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false));
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGSAVEMAILPATH)
                            {
                                // Paths read from SDATA are trimmed here and in the VARHUB and
                                // generic hub branches that read through Convert.ToString.
                                SaveMailPath = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim();
                            }
                            // other automatic process settings (if send B2B)
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGSENDB2BNOSIGN)
                            {
                                // As with the other NDATA flags, only the value 1 counts as
                                // enabled.
                                SendB2BnoSign = (Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)) == 1);
                            }
                            // other automatic process settings (ZIP multiple invoices)
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGZIPMULTIPLEINVOCES)
                            {
                                ZipMultipleInvoice = (Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)) == 1);
                            }
                            //Varhub settings
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGENABLEVARHUB)
                            {
                                // UseVARHUB was reset to false at the start, so a missing row
                                // leaves the hub disabled.
                                UseVARHUB = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)) == 1;
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGVARHUBSIGN)
                            {
                                VARHUBSign = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)) == 1;
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGVARHUBDOWNLPATH)
                            {
                                VARHUBDowlnPath = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim();
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGVARHUBFEFOLDER)
                            {
                                VARHUBFePath = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim();
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGVARHUBFRFOLDER)
                            {
                                VARHUBFrNotifSdiPath = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim();
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGVARHUBNOTIFFOLDER)
                            {
                                VARHUBSelfNotifPath = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim();
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGVARHUBSRVIP)
                            {
                                VARHUBSrvDedicato = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim();
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGVARHUBSRVPORT)
                            {
                                // Raw number with no default here, since VARHUBSrvPort is not
                                // among the initial resets.
                                VARHUBSrvPort = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false));
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGVARHUBSENDIMMEDIATELY)
                            {
                                // Kept as an integer rather than a flag, so values other than 0
                                // and 1 pass through unchanged.
                                VARHUBSendImmediately = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false));
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGVARHUBCONSESOSTBACKUP)
                            {
                                VARHUBConseSostBackUp = (Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)) == 1);
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGVARHUBCONSESOSTOUTPATH)
                            {
                                // These three paths call ToString() directly on the field value,
                                // so the row needs a non-null SDATA. Convert.ToString would give
                                // "" for null instead.
                                VARHUBConseSostOUTPath = dtRow.GetFieldValue("SDATA", false).ToString().Trim();
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGVARHUBCONSESOSTVDIRPATH)
                            {
                                VARHUBConseSostVDIRPath = dtRow.GetFieldValue("SDATA", false).ToString().Trim();
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGVARHUBCONSESOSTHDIRPATH)
                            {
                                VARHUBConseSostHDIRPath = dtRow.GetFieldValue("SDATA", false).ToString().Trim();
                            }
                            // Generic Hub settings (for all Client)
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGUSEGENERICHUB)
                            {
                                // UseGenericHUB was reset to false at the start, so it is enabled
                                // only by a row with NDATA 1.
                                UseGenericHUB = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)) == 1;
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGGENERICHUBSIGN)
                            {
                                GenericHUBSign = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)) == 1;
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGPATHFEGENERICHUB)
                            {
                                GenericHUBFePath = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim();
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGPATHFRGENERICHUB)
                            {
                                GenericHUBFrNotifPath = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim();
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGGENHUBMAXSIZEXML)
                            {
                                // Maximum XML size, taken as a raw number with no bounds check.
                                GenericHUBMaxXMLSize = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false));
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGGENERICHUBSENDIMMEDIATELY)
                            {
                                // Integer mode, handled like VARHUBSendImmediately.
                                GenericHUBSendImmediately = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false));
                            }
                            //setting for reverse invoice
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGREPORTALREADYEXPORTED)
                            {
                                // This flag comes from SDATA rather than NDATA. Upper-casing makes
                                // "s" and "S" both true, and anything else, including blank,
                                // false.
                                ReportAlreadyExported = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim().ToUpper().Equals("S");
                            }
                            //settings for flyoutpopup
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGNOTUSEFLYOUTWIN)
                            {
                                // Same SDATA "S" rule as ReportAlreadyExported. The
                                // start-of-method reset makes the flyout popup active when no row
                                // exists.
                                NotUseFlyOutPopUp = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim().ToUpper().Equals("S");
                            }
                            //max record to show in invoice view form for DB grid
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGMAXRECORDSHOW)
                            {
                                // Replaces the default of 100 with no bounds check, so a stored 0
                                // or negative number is kept as is.
                                NumMaxRecordShow = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false));
                            }
                            //max resolution DPI settings for printing invoice
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGMAXPRINTINGDPI)
                            {
                                // Replaces the default of 0 set before the loop.
                                MaxPrintingDPI = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false));
                            }
                            //other customer data
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == STNDALNCODDITTA && isStandAlone)
                            {
                                sTmpCodDitta = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim();
                                // The assignment happens only when the trimmed values differ, so
                                // an equal value that has extra blanks keeps its current form.
                                if (!sTmpCodDitta.Trim().Equals(CodDitta.Trim()))
                                {
                                    CodDitta = sTmpCodDitta;
                                }
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == STNDALNRAGSOC && isStandAlone)
                            {
                                // Business name, handled with the same compare-then-assign rule as
                                // CodDitta. RagSociale must be non-null.
                                sTmpCodDitta = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim();
                                if (!sTmpCodDitta.Trim().Equals(RagSociale.Trim()))
                                {
                                    RagSociale = sTmpCodDitta;
                                }
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == STNDALNIDFISC && isStandAlone)
                            {
                                // Fiscal id, handled with the same compare-then-assign rule.
                                // IdFisc must be non-null.
                                sTmpCodDitta = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim();
                                if (!sTmpCodDitta.Trim().Equals(IdFisc.Trim()))
                                {
                                    IdFisc = sTmpCodDitta;
                                }
                            }
                            //notification on split dashboard processes
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGENABLEPROCESSESNOTIF)
                            {
                                // The following five flags were all reset to false or 0 at the
                                // start, so each becomes true only with NDATA 1.
                                EnableProcessesNotif = (Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)) == 1);
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGENABLECONFIRMCONTAB)
                            {
                                ConfermaDaContabilizzare = (Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)) == 1);
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGENABLECHANGESTATUSINVOICE)
                            {
                                AbilitaGestioneDirittoCambiaStatoFR = (Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)) == 1);
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGENABLEFILTERINVOICEFORUSER)
                            {
                                AbilitaContabilizPerUtente = (Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)) == 1);
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGSPLITSUMMARYFE)
                            {
                                SummarySplitFE1Chart = (Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)) == 1);
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGEXPORTDOCTYPE)
                            {
                                // Values outside 0 to 2 fall back to 0. For example, a stored 5
                                // becomes 0 and a stored 2 stays 2.
                                DocumentExportType = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false));
                                if (DocumentExportType < 0 || DocumentExportType > 2)
                                {
                                    DocumentExportType = 0;
                                }
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGNSOENABLECHECKSTATUS)
                            {
                                // NSOEnableToElaborate and NSOUseVarHub are not among the initial
                                // resets, so without their rows they keep their earlier values.
                                NSOEnableToElaborate = (Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)) == 1);
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGNSOENABLEVARHUB)
                            {
                                NSOUseVarHub = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)) == 1;
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGNSOENABLEUSEVARHUBFRDATA)
                            {
                                // Overrides the start default of true, so a row with NDATA 0
                                // switches it off.
                                NSOVARHUBuseFRcfg = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)) == 1;
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGNSOVARHUBDWNLFOLDER)
                            {
                                // Taken as stored without Trim, unlike most paths. A null SDATA
                                // becomes "".
                                NSOVARHUBdownlPath = Convert.ToString(dtRow.GetFieldValue("SDATA", false));
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGNSOVARHUBSRVIP)
                            {
                                // Trimmed, so surrounding blanks are removed.
                                NSOVARHUBSrvDedicato = Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim();
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGNSOVARHUBSRVPORT)
                            {
                                // Replaces the initial default of 9229.
                                NSOVARHUBSrvPort = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false));
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGNSOENABLEGENERICHUB)
                            {
                                // NSOUseGenericHUB is set to true only when NDATA is 1.
                                NSOUseGenericHUB = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)) == 1;
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGNSOENABLEUSEHUBFRDATA)
                            {
                                // Overrides the start default of true in the same way as
                                // NSOVARHUBuseFRcfg.
                                NSOGenericHUBuseFRcfg = Convert.ToInt32(dtRow.GetFieldValue("NDATA", false)) == 1;
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGNSOPATHGENERICHUB)
                            {
                                // Also kept untrimmed, like NSOVARHUBdownlPath.
                                NSOGenericHUBdownlPath = Convert.ToString(dtRow.GetFieldValue("SDATA", false));
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGNSOSENDERDOMAIN)
                            {
                                // A null SDATA restores the initial default domain. An empty SDATA
                                // stays empty, because only null is tested.
                                NSOSenderDomain = (dtRow.GetFieldValue("SDATA", false) != null ? 
                                    Convert.ToString(dtRow.GetFieldValue("SDATA", false)).Trim() : "pec.sogei.it");
                            }
                            else if (Convert.ToInt32(dtRow.GetFieldValue("CODICE", false)) == CFGFORCESELECTCS)
                            {
                                // Null or blank NDATA gives false, and only text equal to "1"
                                // gives true. For example, NDATA 2 gives false.
                                ForcedCSinSelect = (dtRow.GetFieldValue("NDATA", false) != null ? 
                                    (Convert.ToString(dtRow.GetFieldValue("NDATA", false)).Trim() != "" ? 
                                        Convert.ToString(dtRow.GetFieldValue("NDATA", false)).Trim() == "1" : false) : false);
                                // The connection's collation sequence overrides the row. With
                                // NDATA 1 but an empty CollateSeq, ForcedCSinSelect ends up false.
                                if(String.IsNullOrEmpty(dmodule.dbConnection1.DBInfo.CollateSeq))
                                {
                                    ForcedCSinSelect = false;
                                }
                            }
                        }

                        // Logged once, after all rows, so it shows the final SendB2BnoSign value
                        // rather than a per-row one.
                        DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Button SendB2BnoSign: " + (SendB2BnoSign ? "S" : "N"));
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] " + "DataModule - ** bSendB2BnoSign: " + (SendB2BnoSign ? "S" : "N") + " **" );
                        
                        // Closes the indent opened before the select.
                        Trace.Unindent();
                    }
                    // Reached only when the row list was not null.
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "GetCfgFromDB End");
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] " + "DataModule - GetCfgFromDB End ");
                }
            }//end function GetCfgFromDB
            
            //filtri salvati per le griglie
            public class CLocalFilter
            {
                /// <summary>
                /// Saved filter strings for each dashboard grid. They may be null until Clear or
                /// CheckNullLocalFilter runs.
                /// </summary>
                public string Signdashboard;
                public string FEB2Bdashboard;
                public string FEB2Gdashboard;
                public string FRdashboard;
                public string Notedashboard;
                public string NSOorder;
                /// <summary>
                /// The only numeric member: an order setting rather than a filter string.
                /// </summary>
                public int NSOorderby;
                public string FEAutoInvoice;

                /// <summary>
                /// Sets every string to "" and NSOorderby to 0, discarding all saved filters.
                /// </summary>
                public void Clear()
                {
                    Signdashboard = "";
                    FEB2Bdashboard = "";
                    FEB2Gdashboard = "";
                    FRdashboard = "";
                    Notedashboard = "";
                    NSOorder = "";
                    NSOorderby = 0;
                    FEAutoInvoice = "";
                }

                /// <summary>
                /// Keeps any non-null filter string and replaces each null with "", so callers can
                /// use the strings without null checks. NSOorderby is always set to 0, whatever it
                /// held.
                /// </summary>
                public void CheckNullLocalFilter()
                {
                    if (Signdashboard == null)
                    {
                        Signdashboard = "";
                    }
                    if (FEB2Bdashboard == null)
                    {
                        FEB2Bdashboard = "";
                    }
                    if (FEB2Gdashboard == null)
                    {
                        FEB2Gdashboard = "";
                    }
                    if (FRdashboard == null)
                    {
                        FRdashboard = "";
                    }
                    if (Notedashboard == null)
                    {
                        Notedashboard = "";
                    }
                    if (NSOorder == null)
                    {
                        NSOorder = "";
                    }
                    NSOorderby = 0; //this order filter is a column integer type :)
                    if (FEAutoInvoice == null)
                    {
                        FEAutoInvoice = "";
                    }
                }
            }
        }
    }
}
