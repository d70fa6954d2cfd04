/*
 * Validates the XML of each invoice checked in the treeListFirmaFatt tree, records the outcome in
 * the database and shows an HTML summary. For each checked node, the key in the node's last column
 * selects TestataXml rows. Only a single matching row whose STATOFAT is "00000000" is processed:
 * if it carries XML, the XML goes to XmlValidator against the configured XSD files, and otherwise
 * it is marked as having no XML. The outcome is merged into the status through
 * InvoiceStatus.SetStatus, written back with an update keyed on IDN, and logged as a new RigheXml
 * row. Every checked node adds a CCheckXmlReport entry, and the entries are rendered as a table in
 * a modal ViewValidateResultForm before the checks are cleared.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Windows.Forms;
using System.Linq;

using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraSpreadsheet;
using DevExpress.XtraCharts;
using DevExpress.XtraPdfViewer;
using DevExpress.Spreadsheet;
using DevExpress.Utils;
using DevExpress.XtraPrintingLinks;

using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using AlmeDex.OBVARIX.Logger;
using DevExpress.XtraSpreadsheet.Commands;
using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Nodes;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : RibbonForm
    {
        /// <summary>
        /// Runs on the UI thread, so the form stays busy until every checked invoice is processed
        /// and the report dialog is closed.
        /// </summary>
        private void btCheckXML_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        { 

            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Start function");
            // Each milestone is logged twice, to DPSLogger and to System.Diagnostics.Trace, with a
            // millisecond timestamp prefix.
            System.Diagnostics.Trace.WriteLine("[" + System.DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btCheckXML_ItemClick - Start");

            // The processing order of this list is also the row order of the final report.
            List<TreeListNode> selectednodes = treeListFirmaFatt.GetAllCheckedNodes();

            // One validator serves all nodes; its warning and error texts are read right after
            // each Validate call.
            XmlValidator validate = new XmlValidator();
            int VerificationResult = 0;

            int idn = 0;
            string idtestata = "";
            
            string zipXml = "";
            string currentFat = "";
            string StatoFat = "";
            string StatoFat2_Lav = "";


            string RetMsg = "";
            string ErrMsg = "";
            string WarnMsg = "";



            // Receives one entry per checked node, whichever branch the node takes, and is turned
            // into the HTML table after the loop.
            List<CCheckXmlReport> CheckReport = new List<CCheckXmlReport>();



            if (selectednodes.Count>0)
            {
                foreach (TreeListNode node in selectednodes)
                {
                    // Only these two messages are reset per node; idn, idtestata, zipXml and
                    // StatoFat are reassigned from the row whenever a single row is found.
                    ErrMsg = "";
                    RetMsg = "";
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Select idtestata=" + node.GetValue(treeListFirmaFatt.Columns.Count-1).ToString().Trim());
                    System.Diagnostics.Trace.WriteLine("[" + System.DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btCheckXML_ItemClick - Select idtestata=" + node.GetValue(treeListFirmaFatt.Columns.Count-1).ToString().Trim());
                    // The key is taken from the tree's last column.
                    string idTestataKey = node.GetValue(treeListFirmaFatt.Columns.Count-1).ToString().Trim();
                    long idTestataValue;
                    // A key that parses as a long is embedded as a number, e.g. " 42 " trims to
                    // "42" and gives "IDTESTATA = 42". A non-numeric key gives "IDTESTATA = NULL".
                    List<DBTableObj> TestataXmlRows = dmodule.dbTableTestaXml.Select("IDTESTATA = " + (long.TryParse(idTestataKey, out idTestataValue) ? idTestataValue.ToString() : "NULL"), true);

                    

                    /*Recupero dati da db*/
                    if (TestataXmlRows!=null)
                    {
                        if (TestataXmlRows.Count == 1)
                        {
                            // FILEXML is decoded from UTF-8 bytes to text; this text is what the
                            // emptiness check tests and what Validate receives.
                            zipXml = Encoding.UTF8.GetString((byte[])TestataXmlRows[0].GetFieldValue("FILEXML"));
                            StatoFat = TestataXmlRows[0].GetFieldValue("STATOFAT").ToString();
                            
                            // IDN goes through its string form to an int and later keys the status
                            // update.
                            idn = Convert.ToInt32(TestataXmlRows[0].GetFieldValue("IDN").ToString());
                            idtestata = TestataXmlRows[0].GetFieldValue("IDTESTATA").ToString();
                            // currentFat is only used in the already-validated message. Replace
                            // turns literal backslash-r-backslash-n sequences in the resource text
                            // into real line breaks.
                            currentFat = node.GetValue(4).ToString().Trim() + " " + Properties.Resources.ResourceManager.GetString("InvoiceOfDate", cul).Replace(@"\r\n", "\r\n") + " " + node.GetValue(3).ToString();

                            // Only the exact eight-zero status is validated; any other status goes
                            // to the already-validated branch without touching the database.
                            if (StatoFat.Equals("00000000"))
                            {
                                /*fattura convalidabile*/
                                if (!String.IsNullOrEmpty(zipXml))
                                {
                                    // The integer result is matched against the
                                    // XmlValidator.ValidateResultType values cast to int.
                                    VerificationResult = validate.Validate(zipXml, dmodule.ConfigData.XsdAdE, dmodule.ConfigData.XsdSigCore);
                                    switch (VerificationResult)
                                    {
                                        case (int)XmlValidator.ValidateResultType.XmlValidatedSuccesfully:
                                            RetMsg = "Fattura validata correttamente";
                                            // SetStatus derives the new status from StatoFat with
                                            // the OK value at the Validazione_Val index; StatoFat
                                            // itself is kept and stored later as the old status.
                                            StatoFat2_Lav = InvoiceStatus.SetStatus(StatoFat, InvoiceStatus.ValoreStato.StatoOk, InvoiceStatus.StatoFatturaIndex.Validazione_Val);
                                            // Column 1 of the node shows the outcome at once: 3
                                            // for success, 2 for warnings, 1 for errors.
                                            node.SetValue(1, 3);
                                            break;
                                        case (int)XmlValidator.ValidateResultType.XmlValidatedWarning:
                                            RetMsg = "Fattura validata con avvertimenti : " + Environment.NewLine + validate.GetWarningMsg();
                                            StatoFat2_Lav = InvoiceStatus.SetStatus(StatoFat, InvoiceStatus.ValoreStato.StatoWarning, InvoiceStatus.StatoFatturaIndex.Validazione_Val);
                                            node.SetValue(1, 2);
                                            break;
                                        case (int)XmlValidator.ValidateResultType.XmlValidatedError:
                                            RetMsg = "Fattura validata con errori : " + Environment.NewLine + validate.GetErrorMsg();

                                            // Warnings are appended after the errors only when the
                                            // validator reports any.
                                            WarnMsg = validate.GetWarningMsg();
                                            if (!string.IsNullOrEmpty(WarnMsg))
                                            {
                                                RetMsg = RetMsg + Environment.NewLine + "Avvertimenti riscontrati : " + Environment.NewLine + WarnMsg;
                                            }

                                            StatoFat2_Lav = InvoiceStatus.SetStatus(StatoFat, InvoiceStatus.ValoreStato.StatoError, InvoiceStatus.StatoFatturaIndex.Validazione_Val);
                                            node.SetValue(1, 1);
                                            break;
                                    }
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "RetMsg : " + RetMsg);
                                    System.Diagnostics.Trace.WriteLine("[" + System.DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btCheckXML_ItemClick - " + RetMsg);

                                }
                                else
                                {
                                    // Missing XML still updates the status, using the no-XML value
                                    // at the same index.
                                    StatoFat2_Lav = InvoiceStatus.SetStatus(StatoFat, InvoiceStatus.ValoreStato.StatoNoXml, InvoiceStatus.StatoFatturaIndex.Validazione_Val);

                                    RetMsg = "Fattura non disponibile (XML non trovato)";
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "RetMsg : " + RetMsg);
                                    System.Diagnostics.Trace.WriteLine("[" + System.DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btCheckXML_ItemClick - " + RetMsg);

                                    // Both column 1 and column 2 of the node are set to 1 in this
                                    // case.
                                    node.SetValue(1, 1);
                                    node.SetValue(2, 1);
                                }
                                
                                /*aggiornamento stato fatturazione in TestataXml*/
                                TestataXmlRows[0].TableName       = dmodule.dbTableTestaXml.TableName;
                                TestataXmlRows[0].dbConnection    = dmodule.dbTableTestaXml.dbConnection;
                                // With the table name and connection of dbTableTestaXml copied
                                // onto the row just above, STATOFAT is the only field changed
                                // before the update.
                                TestataXmlRows[0].SetFieldValue("STATOFAT", StatoFat2_Lav);
                                var Cnt = 0;
                                try
                                {
                                    
                                    // The update is filtered by IDN and its return value is kept
                                    // in Cnt. An exception is caught and stored in ErrMsg, and the
                                    // history insert below still runs.
                                    Cnt = TestataXmlRows[0].Update("IDN = " + idn.ToString());
                                }
                                catch (Exception ex)
                                {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore aggiornamento dB: " + ex.Message);
                                    System.Diagnostics.Trace.WriteLine("[" + System.DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btCheckXML_ItemClick - Errore in aggiornamento dB: " +  ex.Message);
                                    ErrMsg = ex.Message;
                                }

                                /*Insert in RigheXml*/
                                
                                dmodule.dbTableRigheXml.ClearAllFieldsValue();
                                // The history row is built on the shared dbTableRigheXml after its
                                // fields are cleared. It holds the old status (StatoFat) and the
                                // new one (StatoFat2_Lav) side by side.
                                dmodule.dbTableRigheXml.SetFieldValue("IDTESTATA", idtestata);
                                // IDRIGA comes from dmodule.GetNumber(1).
                                dmodule.dbTableRigheXml.SetFieldValue("IDRIGA",    dmodule.GetNumber(1));
                                dmodule.dbTableRigheXml.SetFieldValue("STATOFAT",  StatoFat);
                                dmodule.dbTableRigheXml.SetFieldValue("STATOFAT2", StatoFat2_Lav);
                                // The operation code is the enum value as two uppercase hex
                                // digits, e.g. a value of 10 is stored as "0A".
                                dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.Validazione).ToString("X2"));
                                // DATA and ORA are written as separate strings: an eight-digit
                                // year-month-day and a time with milliseconds.
                                dmodule.dbTableRigheXml.SetFieldValue("DATA",      DateTime.Now.ToString("yyyyMMdd"));
                                dmodule.dbTableRigheXml.SetFieldValue("ORA",       DateTime.Now.ToString("HH:mm:ss.fff"));
                                dmodule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                                dmodule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                                dmodule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);
                                dmodule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                                // ANNOTAZIONI stores the same text that appears as the result in
                                // the report.
                                dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", RetMsg);

                                // A configured user fills both user fields; otherwise two fixed
                                // strings are used.
                                if (!string.IsNullOrEmpty(dmodule.ConfigData.User))
                                {
                                    dmodule.dbTableRigheXml.SetFieldValue("UTENTEOP",   dmodule.ConfigData.User);
                                    dmodule.dbTableRigheXml.SetFieldValue("UTENTE",     dmodule.ConfigData.User);
                                }
                                else
                                {
                                    dmodule.dbTableRigheXml.SetFieldValue("UTENTEOP",   "DPFEPDLL");
                                    dmodule.dbTableRigheXml.SetFieldValue("UTENTE",     "OBVARIX");
                                }
                                    // ULT_AGG is stored as a date only, in the same form as DATA.
                                    dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));

                                try
                                {
                                    // The insert count is added to the update count already in
                                    // Cnt.
                                    Cnt += dmodule.dbTableRigheXml.Insert();
                                }
                                catch (Exception ex)
                                {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore in inserimento dati nel DB: " + ex.Message);
                                    System.Diagnostics.Trace.WriteLine("[" + System.DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btCheckXML_ItemClick - Errore in inserimento dati nel DB: " + ex.Message);
                                    // A second failure is appended on a new line, e.g. update
                                    // failure "A" then insert failure "B" gives "A", newline, "B".
                                    ErrMsg += String.IsNullOrEmpty(ErrMsg) ? (ex.Message) : (Environment.NewLine + ex.Message);
                                    
                                }

                                if (Cnt==0)
                                {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG,TableInsertOK);
                                    System.Diagnostics.Trace.WriteLine("[" + System.DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btCheckXML_ItemClick - " + TableInsertOK);
                                }
                                else
                                {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, TableInsertError + ErrMsg);
                                }

                            }
                            else
                            {
                                // In this branch RetMsg stays empty, so the report shows a blank
                                // result with the "already validated" text on the extra row.
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format(Properties.Resources.ResourceManager.GetString("InvoiceAlreadyValidated", cul).Replace(@"\r\n", "\r\n"), currentFat));
                                System.Diagnostics.Trace.WriteLine("[" + System.DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btCheckXML_ItemClick - " + string.Format(Properties.Resources.ResourceManager.GetString("InvoiceAlreadyValidated", cul).Replace(@"\r\n", "\r\n"), currentFat));
                                ErrMsg = "Fattura già validata";
                            }

                            
                        }
                        else
                        {
                            // Reached when Select returns a list whose count is not one; nothing
                            // is written.
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, MultipleInvoiceFound);
                            System.Diagnostics.Trace.WriteLine("[" + System.DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btCheckXML_ItemClick - " + MultipleInvoiceFound);
                            ErrMsg = "Trovata più di una fattura per i dati selezionati. Verificare la basedati."; 
                        }
                    }
                    else
                    {
                        // Reached when Select returns null; the node still gets a report entry.
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, InvoiceNotFound);
                        System.Diagnostics.Trace.WriteLine("[" + System.DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btCheckXML_ItemClick - " + InvoiceNotFound);
                        ErrMsg = "La fattura selezionata non ha corrispondenza nella base dati.";
                    }
                    // Invoice number and date come from node columns 4 and 3, the same columns
                    // used for currentFat.
                    CCheckXmlReport Rpt = new CCheckXmlReport();
                    Rpt.Numfat = node.GetValue(4).ToString().Trim();
                    Rpt.DataFat = node.GetValue(3).ToString().Trim();
                    Rpt.Result = RetMsg;
                    Rpt.ChechMsg = ErrMsg;


                    CheckReport.Add(Rpt);
                }

                // The header takes two rows: the column titles, then a row whose third cell labels
                // the additional-information line.
                var TableMsg = "<table style=\"height: 49px;\" border=\"0\" width=\"100%\" cellspacing=\"3\" cellpadding=\"3\"><tr><td style=\"text-align: left;\"><strong>Numero fattura</strong></td><td style=\"text-align: left;\"><strong>Data</strong></td><td style=\"text-align: left;\"><strong>Esito verifica</strong></td></tr><tr><td></td><td></td><td style=\"text-align: left;\"><strong>Inf. Aggiuntive</strong></td></tr>";
                foreach (CCheckXmlReport el in CheckReport)
                {
                    TableMsg += "<tr><td>" + el.Numfat + "</td><td>" + el.DataFat + "</td><td>" + el.Result + "</td>";
                    // A second row carrying ChechMsg is added only when that message is not empty,
                    // so successful invoices take one row.
                    TableMsg +=  string.IsNullOrEmpty(el.ChechMsg) ? "</tr>" : "</tr><tr><td></td><td></td><td>" + el.ChechMsg + "</td></tr>";
                }
                TableMsg += "</table>";

                // The dialog gets a centered title paragraph followed by the table, plus dmodule
                // and this form.
                ViewValidateResultForm frmReportCheck = new ViewValidateResultForm("<p style = \"text-align: center;\"><strong>Report verifica fatture</strong></p>" + TableMsg, dmodule, this);
                frmReportCheck.Text = "Fattura Elettronica Pro - Report verifica fatture";
                // Modal: execution resumes here only after the user closes the report.
                frmReportCheck.ShowDialog(this);
                // When ParentHandle is positive, it is passed to SetForegroundWindow after the
                // dialog closes.
                if (ParentHandle > 0)
                {
                    SetForegroundWindow(Convert.ToInt32(ParentHandle));
                }
                // ShowDialog does not dispose the form when it closes, so it is disposed here
                // explicitly.
                frmReportCheck.Dispose();
                CheckReport.Clear();

                // Unchecking every node means the next click starts from an empty selection.
                treeListFirmaFatt.UncheckAll();

            }
            else
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR,NoNodeSelected);
                System.Diagnostics.Trace.WriteLine("[" + System.DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btCheckXML_ItemClick - " + NoNodeSelected);
                // With no checked nodes, the user gets an error dialog and no database access
                // happens.
                WinControl.DPErrorMessage(NoNodeSelected, WinCaption);
            }

            // The end marker is logged on both branches.
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "End function");
            System.Diagnostics.Trace.WriteLine("[" + System.DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btCheckXML_ItemClick - End ");

        }
    }
}
