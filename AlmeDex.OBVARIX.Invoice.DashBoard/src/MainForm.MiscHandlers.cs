/*
 * Event handlers for the main form, most of them on received invoices, NSO orders and their
 * attachments. A user is assigned to the checked received invoices inside one transaction, and
 * each change adds a history row to RIGHEXML. The NSO mailbox handler passes matching mail parts
 * to ImapGestioneEmailNSO and flags the message on the server. At the end of either mailbox's
 * download, StoreMailDownload imports the files left in the temporary work folders and builds an
 * HTML report. A stored invoice or order XML is opened to list its attachments in a flyout. The
 * temporary files this creates are tracked in tmpFileName and deleted when the form closes.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.Invoice;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using AlmeDex.OBVARIX.DashBoard.Common;

using System.Xml;


using SolraLix;
using MailKit;



using DevExpress.Utils;
using DevExpress.Spreadsheet;
using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraTreeList.Nodes;
using DevExpress.XtraEditors;
using DevExpress.XtraBars;
using DevExpress.XtraCharts;
using DevExpress.XtraPrinting;
using DevExpress.Pdf;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
	public partial class MainForm : DevExpress.XtraBars.Ribbon.RibbonForm
	{

		/// <summary>
		/// Runs only while AbilitaContabilizPerUtente is on. It asks for a user once, then goes
		/// through the checked received invoices. Each eligible one gets that user in UTENTEFR on
		/// TESTAXML, plus a history row, and both are written inside a single shared transaction.
		/// </summary>
		private void btAssignFRUser_ItemClick(object sender, ItemClickEventArgs e) {
			string tmpStatoFat = "";
			CDataCursor cdataFatPassive = null;
            bool errorInSave = false;
            // Each checked node raises exactly one of the three counters: countInvoice for
            // accounting digit '0', countInvoiceStatus for '2', and countInvoiceAssign for any
            // other value. Their sum is the total shown in the final report.
            int countInvoice = 0, countInvoiceStatus = 0, countInvoiceAssign = 0;

            if (dmodule.ConfigData.AbilitaContabilizPerUtente) {

                List<TreeListNode> checkedNodes;

                checkedNodes = treeListFattRicevute.GetAllCheckedNodes();
                if (checkedNodes.Count > 0) {
                    // SPPUserForFR is cleared before the dialog. A cancelled dialog therefore
                    // leaves it empty, and the empty code stops the assignment at the check below.
                    this.SPPUserForFR = "";

                    SelectSPPUserForm fmSelectSPPUser = new SelectSPPUserForm(dmodule, defaultLookAndFeel1.LookAndFeel.SkinName, false, "0");
                    if (fmSelectSPPUser.ShowDialog() == DialogResult.OK) {
                        this.SPPUserForFR = fmSelectSPPUser.TheUserCode;
                    } else {
                        this.SPPUserForFR = "";
                    }
                    fmSelectSPPUser.Dispose();
                    fmSelectSPPUser = null;

                    // With an empty user code no transaction is started and no message is shown;
                    // the method simply ends.
                    if (!string.IsNullOrEmpty(this.SPPUserForFR)) {
                        // The transaction covers every checked node. If any update or insert
                        // fails, errorInSave is set and the whole batch is rolled back after the
                        // loop, including the nodes that were saved before the failure.
                        IDbTransaction idbTrans = dmodule.dbTableTestaXml.dbConnection.StartTransaction();
                        foreach (TreeListNode fattValidaNode in checkedNodes) {

                            // The invoice id is taken from the last column of the tree list, and
                            // the same value keys the update and the history row below. The read
                            // runs inside the open transaction.
                            cdataFatPassive = dmodule.dbTableTestaXml.Select2("IDTESTATA = " + fattValidaNode.GetValue(treeListFattRicevute.Columns.Count - 1).ToString(), null, true, idbTrans);
                            // When TESTAXML has no row, the state falls back to the string
                            // "00000000".
                            tmpStatoFat = cdataFatPassive.Eof ? "00000000" : cdataFatPassive.GetCurrentItem().GetFieldValue("STATOFAT", false).ToString();

                            // Two digit values at INT_IS_ACCOUNTED stop the assignment: '0' is
                            // reported as still to be handled, and '2' as not to be accounted.
                            // Either way the invoice is counted and left unchanged.
                            if (InvoiceStatus.GetStatus(tmpStatoFat, InvoiceStatus.StatoFatturaIndex.INT_IS_ACCOUNTED) == '0') {
                                    countInvoice++;
                                    continue;
                            }

                            if (InvoiceStatus.GetStatus(tmpStatoFat, InvoiceStatus.StatoFatturaIndex.INT_IS_ACCOUNTED) == '2') {
                                countInvoiceStatus++;
                                continue;
                            }

                            countInvoiceAssign++;

                            // Fields are cleared first, so values set on this table for an earlier
                            // node do not go into this update.
                            dmodule.dbTableTestaXml.ClearAllFieldsValue();
                            dmodule.dbTableTestaXml.SetFieldValue("UTENTEFR", this.SPPUserForFR);

                            dmodule.dbTableTestaXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                            dmodule.dbTableTestaXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                            // A return of 0 means the update succeeded, and only then is a history
                            // row added. Any other return marks the batch as failed.
                            if (dmodule.dbTableTestaXml.Update("IDTESTATA = " + fattValidaNode.GetValue(treeListFattRicevute.Columns.Count - 1).ToString(), idbTrans) == 0) {

                                //Aggiornamento header Xml
                                dmodule.dbTableRigheXml.SetFieldValue("IDTESTATA", fattValidaNode.GetValue(treeListFattRicevute.Columns.Count - 1).ToString());
                                dmodule.dbTableRigheXml.SetFieldValue("IDRIGA", dmodule.GetNumber(1, idbTrans));
                                // STATOFAT and STATOFAT2 both receive the unchanged state because
                                // assigning a user does not move the invoice state. The row
                                // records the assignment through OPERAZIONE alone.
                                dmodule.dbTableRigheXml.SetFieldValue("STATOFAT", tmpStatoFat);
                                dmodule.dbTableRigheXml.SetFieldValue("STATOFAT2", tmpStatoFat);
                                // The operation code is stored as two uppercase hex digits of the
                                // enum value; for example, 10 would be written as "0A".
                                dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.AssegnazioneUtente).ToString("X2"));
                                dmodule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                                dmodule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                                dmodule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                                dmodule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                                dmodule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);
                                dmodule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                                dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Assegnazione doc. passivo ad utente");
                                dmodule.dbTableRigheXml.SetFieldValue("UTENTEOP", dmodule.ConfigData.User);

                                dmodule.dbTableRigheXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                                dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                                if (dmodule.dbTableRigheXml.Insert(idbTrans) != 0) {
                                    errorInSave = true;
                                }

                            } else {
                                errorInSave = true;
                            }

                        }
                        if (errorInSave) {
                            dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref idbTrans);
                            WinControl.DPErrorMessage("Si sono verificati errori durante il salvataggio dei dati. Operazione fallita.", "Fattura Elettronica Pro");
                        } else {
                            // The counters are reported and the grid refreshed only after a
                            // commit. After a rollback the user sees just the failure message.
                            dmodule.dbTableTestaXml.dbConnection.DoCommit(ref idbTrans);
                            //Report finale
                            WinControl.DPMessage("Totale documenti elaborati                           : " + Convert.ToString(countInvoiceAssign + countInvoice + countInvoiceStatus) + Environment.NewLine +
                                                 "Documenti assegnati correttamente                    : " + Convert.ToString(countInvoiceAssign) + Environment.NewLine +
                                                 "Documenti non elaborate perché da gestire            : " + Convert.ToString(countInvoice) + Environment.NewLine +
                                                 "Documenti non elaborate perché da non contabilizzare : " + Convert.ToString(countInvoiceStatus), "Fattura Elettronica Pro");
                            // The filter button's handler is rerun with this click's event args,
                            // so the grid reloads and shows the new UTENTEFR values.
                            btApplyFilter_ItemClick(btApplyFilter, e);

                        }
                    }
                } else {
                    // Reached when no node is checked; no user dialog is opened in that case.
                    WinControl.DPErrorMessage(NoNodeSelected, WinCaption);
                }

            }
            else {
                WinControl.DPMessage("Funzione non abilitata per l'utente connesso.", "Fattura Elettronica Pro");
            }


        }

        /// <summary>
        /// Each time the flyout opens, its controls are reloaded from the local configuration. They
        /// therefore show the stored values, not edits that were never saved.
        /// </summary>
        private void flyoutSettings_Showing(object sender, FlyoutPanelEventArgs e) {
            cbUseWinPdfReader.Checked = dmodule.ConfigData.LocalConfigData.UseWindowsPDFViewer;
            cbStyleSheetKind.SelectedIndex = dmodule.ConfigData.LocalConfigData.UserXls;
            cbNoSaveLastFilter.Checked = dmodule.ConfigData.LocalConfigData.NoSaveLastFilter;
        }

        /// <summary>
        /// The spreadsheet kind selector is read-only and disabled while the NSO orders tab is
        /// selected, and it is enabled on every other tab.
        /// </summary>
        private void flyoutPanelControl2_Layout(object sender, LayoutEventArgs e) {
            cbStyleSheetKind.ReadOnly = (tabControlMain.SelectedTabPage == xtraTabOrdNSO);
            cbStyleSheetKind.Enabled = !cbStyleSheetKind.ReadOnly;
        }

        /// <summary>
        /// Handles one message from the NSO mailbox. Parts whose names match an NSO order or
        /// notification pattern go to ImapGestioneEmailNSO. For a postacert.eml part, the
        /// attachments of the message it carries are passed on instead.
        /// </summary>
        private void imapServerNSO_OnDownloadMessage(object sender, SolraLix.IMAPServer.OnDownlMessageEventArgs e) {
            bool writeMsgReadFlag = true;
            // The counter goes up before any part is read, so it also counts messages whose parts
            // later fail.
            imapServerNSO.ImapDownlResults.MailDownlOk++;
            String attachName;

            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Download msg : " + e.mailMessage.eMailMsg.Subject + " del " + e.mailMessage.eMailMsg.Date.ToString("dd-MM-yyyy HH:mm"));

            foreach (var attachment in e.mailMessage.eMailMsg.BodyParts) {

                // Each body part starts with its own flag set to true. Once any part leaves it
                // false, writeMsgReadFlag stays false for the rest of the message.
                bool attachReadFlag = true;

                attachName = "";
                // The name comes from the content type, with the MimePart file name as a fallback.
                // A part with neither keeps an empty name and is skipped by the check that
                // follows.
                if (!string.IsNullOrEmpty(attachment.ContentType.Name)) {
                    attachName = attachment.ContentType.Name;
                } else if (attachment is MimeKit.MimePart && !string.IsNullOrEmpty(((MimeKit.MimePart)attachment).FileName)) {
                    attachName = ((MimeKit.MimePart)attachment).FileName;
                }

                if (!string.IsNullOrEmpty(attachName)) {
                    // The pattern list includes regex_notif_cf2, which the invoice mailbox handler
                    // also uses.
                    if (Utility.regex_NSO_piva.Match(attachName).Success || 
                        Utility.regex_NSO_piva_P7M.Match(attachName).Success || 
                        Utility.regex_NSO_cf.Match(attachName).Success || 
                        Utility.regex_notif_cf2.Match(attachName).Success ||
                        Utility.regex_NSO_notif.Match(attachName).Success ||
                        Utility.regex_NSO_notif2.Match(attachName).Success)
                    {

                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Lettura email " + e.mailMessage.eMailMsg.Subject);
                        ImapGestioneEmailNSO(e, (MimeKit.MimePart)attachment, ref attachReadFlag);

                    } else if (attachment.ContentType.Name != null && attachment.ContentType.Name.ToLower().Equals("postacert.eml")) {

                        // Every attachment of the message inside postacert.eml is handed to
                        // ImapGestioneEmailNSO. They all share this part's flag, so a single
                        // failure keeps the whole message from being marked.
                        for (int j = 0; j < ((MimeKit.MessagePart)attachment).Message.Attachments.Count(); j++) {
                            var att = ((MimeKit.MessagePart)attachment).Message.Attachments.ElementAt(j);
                            MimeKit.MimePart fileName = att as MimeKit.MimePart;

                            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Lettura email " + e.mailMessage.eMailMsg.Subject);
                            ImapGestioneEmailNSO(e, fileName, ref attachReadFlag);
                        }
                    }
                }
                if (!attachReadFlag) writeMsgReadFlag = false;
            }
            // This mailbox marks a message only when the timing is MARK_TIMING_OP_IMMEDIATE and
            // every part kept its flag. In that case the message is flagged Seen, and also Deleted
            // when DeleteMsgFromServer is set.
            if (imapServerNSO.MarkingOperation == TimingMarkingOperation.MARK_TIMING_OP_IMMEDIATE && writeMsgReadFlag) {
                imapServerNSO.ifolder.AddFlags(e.Uid, MailKit.MessageFlags.Seen, true);
                if (imapServerNSO.DeleteMsgFromServer) imapServerNSO.ifolder.AddFlags(e.Uid, MailKit.MessageFlags.Deleted, true);
            }

        }

        /// <summary>
        /// The grid filter is reapplied after the report closes, so orders imported in this pass
        /// appear in the grid.
        /// </summary>
        private void imapServerNSO_OnDownloadComplete(object sender, SolraLix.IMAPServer.OnDownloadCompleteEventArgs e) {
            StoreMailDownload(imapServerNSO, e, "Fattura Elettronica Pro - Report ricezione email - ordini NSO");
            //Applicazione filtro griglia
            btApplyFilter_ItemClick(btApplyFilter, new ItemClickEventArgs(btApplyFilter, btApplyFilter.Links[0]));
        }

        /// <summary>
        /// The end of a mailbox's download (the NSO one, or the invoice one for imapServer_OnDownloadComplete): stores
        /// what it left in the work folders, then shows the download report with that mailbox's message counters,
        /// unless the pass runs with ShowImapDownlReport off (the first of two, MainForm.ReceiveInvoices.cs), which turns it back on.
        /// </summary>
        private void StoreMailDownload(SolraLix.IMAPServer mailbox, SolraLix.IMAPServer.OnDownloadCompleteEventArgs e, string caption) {
            string msgReport;
            //Importazione Fatture ricevute
            if (this.GetFR_NotifFromPath(Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta ) == 0) {
                // The Var Hub outcome path is passed as "". Directory.Exists returns false for an
                // empty path, so InsertDataFromDir skips that step here.
                this.InsertDataFromDir(Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathFR + "\\" + dmodule.ConfigData.CodDitta, Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathNotif + "\\" + dmodule.ConfigData.CodDitta, "", "");
            }
            //Visuallizzazione report di acquisizione
            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Download completato : visualizzazione report");
            if (this.ShowImapDownlReport) {
                // The counters of the messages are those of the mailbox, which read them; the counters of the
                // files are kept in imapServer's results, where the import counts for either mailbox.
                msgReport = "<p style = \"text-align: center;\"><strong>Report download email</strong></p>" + "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Data e ora esecuzione                   : " +
                          DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + ".<br/></span>" +
                          "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Totale email gestite                    : " + e.TotalDownloaded.ToString() + ".<br/></span>" +
                          "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Totale email scaricate correttamente    : " + mailbox.ImapDownlResults.MailDownlOk.ToString() + ".<br/></span>" +
                          "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Totale email non scaricate              : " + mailbox.ImapDownlResults.MailDownlFailed.ToString() + ".<br/></span>" +
                          "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Totale file xml elaborati               : " + imapServer.ImapDownlResults.XmlTotalReaded.ToString() + ".<br/></span>" +
                          "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Totale file xml elaborati correttamente : " + imapServer.ImapDownlResults.XmlElaborated.ToString() + ".<br/></span>" +
                          "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Totale file xml non elaborati           : " + imapServer.ImapDownlResults.XmlWithError.ToString() + ".<br/></span></p>";


                // The list of download errors is added only when the mailbox recorded at least
                // one.
                if (mailbox.ImapDownlResults.ErrorMailDownl.Count > 0) {
                    msgReport += "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Errori riscontrati in fase di download delle email : <br/></span>";
                    foreach (string errDwn in mailbox.ImapDownlResults.ErrorMailDownl) {
                        msgReport += "<p style=\"text-align: left;\"><span style=\"color: #000000;\">" + errDwn + "<br/></span>";
                    }
                    msgReport += "</p>";
                }

                msgReport += "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Riepilogo elaborazione file XML<br/></span>";

                msgReport += "<table style=\"height: 49px;\" border=\"0\" width=\"100%\" cellspacing=\"3\" cellpadding=\"3\">";
                msgReport += "<tr><td style=\"text-align: center; nowrap\"><strong>Id email</strong></td><td style=\"text-align: center; nowrap\"><strong>Oggetto email</strong></td><td style=\"text-align: center; nowrap\"><strong>Data</strong></td><td style=\"text-align: center; nowrap\"><strong>File Xml</strong></td><td style=\"text-align: center;\"><strong>Esito</strong></td></tr>";

                // Each entry in imapServer's XmlReadError becomes one table row. An entry with
                // Readed false gets an orange-red background and its Error text, and any other
                // entry gets a white row marked as processed successfully. Failed delivery
                // receipts from the invoice mailbox also end up here.
                foreach (SolraLix.CXmlError err in this.imapServer.ImapDownlResults.XmlReadError) {
                    if (!err.Readed)
                        msgReport += "<tr style=\"background-color: OrangeRed\">";
                    else
                        msgReport += "<tr style=\"background-color: white\">";
                    // Path.GetFileName trims the stored XML path down to the file name alone.
                    msgReport += "<td>" + err.Uid.ToString() + "</td><td>" + err.Subject + "</td><td>" + err.Data + "</td><td>" + Path.GetFileName(err.FileXmlName) + "</td>";

                    if (!err.Readed) {
                        msgReport += "<td>" + err.Error + "</td></tr>";
                    } else {
                        msgReport += "<td>Elaborato con successo</td></tr>";
                    }

                }
                msgReport += "</table></p>";

                // The report is shown modally with the given caption. After it closes, the host
                // window is brought back to the front when ParentHandle is positive.
                ViewValidateResultForm rep = new ViewValidateResultForm(msgReport, dmodule, this);
                rep.Text = caption;
                rep.ShowDialog(this);

                if (this.ParentHandle > 0)
                    SetForegroundWindow(Convert.ToInt32(this.ParentHandle));

                rep.Dispose();
            } else {
                this.ShowImapDownlReport = true;
            }
        }

        private void mYear_ItemClick(object sender, ItemClickEventArgs e) {
            
        }

        /// <summary>
        /// The caption becomes "Anno rif. " followed by the chosen string. Trimming the text after
        /// the first '.' gives back that string, which is passed to UpdateInvoiceCounter, and the
        /// grid count is then refreshed.
        /// </summary>
        private void mYear_ListItemClick(object sender, ListItemClickEventArgs e) {
            this.mYear.Caption = "Anno rif. " + this.mYear.Strings[e.Index];
            this.UpdateInvoiceCounter((mYear.Caption.Substring(mYear.Caption.IndexOf(".") + 1)).Trim());
            this.UpdateGridElementCount();
        }

        /// <summary>
        /// An empty value does nothing, and "Tutti" clears both chart dates. Any other value must
        /// be a four-digit year: followed by "0101" and "1231", it parses as the first and last day
        /// of that year. Any other text makes ParseExact throw.
        /// </summary>
        private void cbChartYear_EditValueChanged(object sender, EventArgs e) {
           if (cbChartYear.EditValue == null || string.IsNullOrEmpty(cbChartYear.EditValue.ToString().Trim())) {
                return;
            }
           if (cbChartYear.EditValue.ToString().Trim().Equals("Tutti")) {
                this.edDaDataChart.EditValue = null;
                this.edADataChart.EditValue = null;
                return;
            }

            this.edDaDataChart.EditValue = DateTime.ParseExact(cbChartYear.EditValue.ToString().Trim() + "0101", "yyyyMMdd", null);
            this.edADataChart.EditValue = DateTime.ParseExact(cbChartYear.EditValue.ToString().Trim() + "1231", "yyyyMMdd", null);

        }

        /// <summary>
        /// Both ribbon buttons call ContabilizzaFR with the number held in their Tag. That Tag must
        /// contain a boxed int, or the cast throws.
        /// </summary>
        private void btCicloPasssivo_ItemClick(object sender, ItemClickEventArgs e) {
            this.ContabilizzaFR((int)btCicloPasssivo.Tag) ;
        }

        private void btNsoToOBVARIX_ItemClick(object sender, ItemClickEventArgs e) {
            this.ContabilizzaFR((int)btNsoToOBVARIX.Tag);
        }

        /// <summary>
        /// Deletes the file the exited process was started with. A failure is only logged.
        /// </summary>
        private void Proc_Exited(object sender, EventArgs e) {
            string path = "";
            try {
                path = ((System.Diagnostics.Process)sender).StartInfo.FileName;
                File.Delete(path);
            } catch (Exception ex) {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in cancellazione del file PDF temporaneo " + path + ":" + ex.Message);
            }
        }

        /// <summary>
        /// The flyout closes only for a button whose Tag is "CANCEL".
        /// </summary>
        private void flyoutPanelShowAttachs_ButtonClick(object sender, FlyoutPanelButtonClickEventArgs e) {
            if (Convert.ToString(((DevExpress.XtraEditors.ButtonPanel.BaseButton)e.Button).Tag) == "CANCEL") {
                this.flyoutPanelShowAttachs.HidePopup(true);
            }
        }

        /// <summary>
        /// Chooses the tree list of the current tab and requires exactly one checked node. It loads
        /// that node's header row from TESTANSO on the NSO tab or TESTAXML on any other, then
        /// parses the stored FILEXML when ALLEG_SN is "S". The attachment nodes of the chosen body
        /// are written to a temporary XML file and listed in the flyout.
        /// </summary>
        private void barButtonViewAttach_ItemClick(object sender, ItemClickEventArgs e) {
            // AttachedFiles is indexed by item position in Item_OnPictureClick, and it is emptied
            // at the start of every view.
            this.AttachedFiles.Clear();
            TreeList tlXml = null;
          
            if (tabControlMain.SelectedTabPage == xTabFirmaFatt) {
                tlXml = treeListFirmaFatt;
            } else if (tabControlMain.SelectedTabPage == xTabInviaFatt) {
                tlXml = treeListInvioFE;
            } else if (tabControlMain.SelectedTabPage == xtraTabFattInviareB2G) {
                tlXml = treeListFattInvioPA;
            } else if (tabControlMain.SelectedTabPage == xtraTabFattRicevute) {
                tlXml = treeListFattRicevute;
            } else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO) {
                tlXml = treeListOrdNSO;
            } else if (tabControlMain.SelectedTabPage == xtraTabAutoFatture) {
                    tlXml = treeListAutoFatture;
            }
           
            List<TreeListNode> checkedNodes;
            TreeListNode tnFattura = null;

            // the summary page has no list
            checkedNodes = tlXml != null ? tlXml.GetAllCheckedNodes() : new List<TreeListNode>();
            if (checkedNodes.Count == 1) {
                tnFattura = checkedNodes[0];
            } else if (checkedNodes.Count == 0) {
                WinControl.DPErrorMessage(NoNodeSelected, WinCaption);
                return;
            }
            else {
                WinControl.DPErrorMessage("Selezione multipla delle fatture non abilitata.", WinCaption);
                return;
            }

            List<DBTableObj> fatXml;
            fatXml = (tabControlMain.SelectedTabPage == xtraTabOrdNSO) ? 
                dmodule.dbTableTestaNso.Select("IDTESTATA = " + tnFattura.GetValue(tlXml.Columns.Count - 1).ToString().Trim(), true, null) :
                dmodule.dbTableTestaXml.Select("IDTESTATA = " + tnFattura.GetValue(tlXml.Columns.Count - 1).ToString().Trim(), true, null);
            if (fatXml != null) {

                if (fatXml.Count == 1) {

                    if (fatXml[0].GetFieldValue("ALLEG_SN", false).ToString().Equals("S")) {

                        //Lettura file XML contenente informazioni sull'attachment
                        byte[] arrFile = (byte[])fatXml[0].GetFieldValue("FILEXML", false);
                        String fattXml = arrFile != null ? Encoding.UTF8.GetString(arrFile) : "";
                        // numFatt is the 1-based position of the body inside the file, and NSO
                        // orders always use 1. For example, POSIZXML "2" selects bodyNodes[1].
                        int numFatt = (tabControlMain.SelectedTabPage == xtraTabOrdNSO) ?
                            1 : Convert.ToInt32(fatXml[0].GetFieldValue("POSIZXML", false).ToString()) ;

                        if (!string.IsNullOrEmpty(fattXml)) {

                            XmlReaderClass xmlReader = new XmlReaderClass();
                            XmlNodeList fatturaAttach = null;

                            MemoryStream file = new MemoryStream(arrFile); 
                            if (xmlReader.OpenFile(file) == 0) {

                                // The NSO query matches elements by local name, so it works
                                // whatever namespace prefix the document uses.
                                XmlNodeList bodyNodes = (tabControlMain.SelectedTabPage == xtraTabOrdNSO) ?
                                    xmlReader.GetNodesValue("/*[local-name() = 'StandardBusinessDocument']/*[local-name() = 'Order']") :
                                    xmlReader.GetNodesValue("FatturaElettronicaBody");

                                // A position beyond the bodies in the file shows an error and
                                // returns after closing the stream. For example, a file with one
                                // body and POSIZXML 2 takes this path.
                                if (bodyNodes.Count < numFatt) {
                                    WinControl.DPErrorMessage((tabControlMain.SelectedTabPage == xtraTabOrdNSO) ?
                                        "Posizione ordine, nel file Xml, non valida.": "Posizione fattura, nel file Xml, non valida.", WinCaption);
                                    file.Close();
                                    file.Dispose();
                                    return;
                                }


                                //Estraggo tutti i nodi allegati contenuti nella fattura
                                fatturaAttach = (tabControlMain.SelectedTabPage == xtraTabOrdNSO) ?
                                    bodyNodes[numFatt - 1].SelectNodes(@"*[local-name() = 'AdditionalDocumentReference']") : 
                                    bodyNodes[numFatt - 1].SelectNodes("Allegati");

                                if (fatturaAttach != null) {                                  
                                    string tmpFileName = Path.GetTempFileName();
                                    //Creo la root
                                    string files = "<AllAttach>";
                                    // i numbers only the attachments kept in lsAttFile, in
                                    // document order, and each number is stored in that
                                    // attachment's Tag.
                                    int i = 0;

                                    List<CAttachedFiles> lsAttFile = new List<CAttachedFiles>();

                                    foreach (XmlNode attach in fatturaAttach) {
                                        files += attach.OuterXml;

                                        CAttachedFiles attachObj;
                                        attachObj = new CAttachedFiles();
                                        attachObj.algoritmoCompressione = (tabControlMain.SelectedTabPage == xtraTabOrdNSO) ?
                                            "" : (attach["AlgoritmoCompressione"] != null ? attach["AlgoritmoCompressione"].InnerText.Trim() : "");


                                        //Documento NSO, sono presenti attributi come filename e mimecode
                                        if (tabControlMain.SelectedTabPage != xtraTabOrdNSO) {
                                            // An invoice attachment takes its name from
                                            // NomeAttachment and its type from FormatoAttachment
                                            // in upper case, or "" when that is missing.
                                            // DescrizioneAttachment is used as the description
                                            // when present, and the file name otherwise.
                                            attachObj.fileName = attach["NomeAttachment"].InnerText.Trim();
                                            attachObj.tipoFile = attach["FormatoAttachment"] != null ? attach["FormatoAttachment"].InnerText.Trim().ToUpper() : "";
                                            attachObj.fileDesrc = attach["DescrizioneAttachment"] != null ? attach["DescrizioneAttachment"].InnerText.Trim() : attachObj.fileName;
                                        } else {
                                            var docBynary = attach.SelectSingleNode(@"*[local-name() = 'Attachment']/*[local-name() = 'EmbeddedDocumentBinaryObject']");
                                            if (docBynary == null) {
                                                continue;
                                            }

                                            // The filename attribute is matched without regard to
                                            // case. The last match wins.
                                            for (int j = 0; j < docBynary.Attributes.Count; j++) {
                                                if (docBynary.Attributes[j].Name.ToLower().Equals("filename")) {
                                                    attachObj.fileName = docBynary.Attributes[j].Value.Trim();
                                                }
                                            }
                                            // The type is the extension in upper case without its
                                            // dot; for example, "scan.pdf" gives ".PDF", which
                                            // becomes "PDF".
                                            attachObj.tipoFile = (Path.GetExtension(attachObj.fileName).ToUpper()).Substring(1, Path.GetExtension(attachObj.fileName).Length - 1);
                                            attachObj.fileDesrc = attach[@"*[local-name() = 'DocumentType']"] != null ? attach[@"*[local-name() = 'DocumentType']"].InnerText.Trim() : "";
                                        }
                                            //Imposto il formato del file
                                        attachObj.fileImgIx = attachObj.GetIndexImageFileType(!string.IsNullOrEmpty(attachObj.tipoFile) ?
                                            attachObj.tipoFile : "");
                                        attachObj.Tag = i++;
                                        lsAttFile.Add(attachObj);
                                    }

                                    files += "</AllAttach>";

                                    // The temporary path goes into tmpFileName, so
                                    // MainForm_FormClosing deletes the file.
                                    File.WriteAllText(tmpFileName, files);
                                    this.tmpFileName.Add(tmpFileName);

                                    this.attachsFormCtrl1.Attachs.Clear();
                                    foreach (CAttachedFiles item in lsAttFile) {
                                        this.attachsFormCtrl1.Attachs.Add(item);
                                    }


                                    attachsFormCtrl1.SkinName = defaultLookAndFeel1.LookAndFeel.SkinName;
                                    attachsFormCtrl1.AllAttachFileText = tmpFileName;
                                    attachsFormCtrl1.ShowHeaderPanel = true;
                                    attachsFormCtrl1.SetNumFattLabel(tnFattura.GetValue(4).ToString().Trim());
                                    attachsFormCtrl1.SetDataFattLabel(tnFattura.GetValue(3).ToString().Trim());
                                    attachsFormCtrl1.OnBeforeShowAttach += AttachsFormCtrl1_OnBeforeShowAttach;
                                    Size flytSize = attachsFormCtrl1.ShowControl(this);



                                    // The flyout takes the control's reported size plus the height
                                    // of its own button panel.
                                    flyoutPanelShowAttachs.Size = new Size(flytSize.Width, flytSize.Height + flyoutPanelShowAttachs.OptionsButtonPanel.ButtonPanelHeight);
                                    flyoutPanelShowAttachs.ShowPopup();

                                } else {
                                    WinControl.DPErrorMessage(ErrorGettingAttach, WinCaption);
                                }
                            }
                            else {
                                WinControl.DPErrorMessage(ErrorOpeningXML, WinCaption);
                            }
                            file.Close();
                            file.Dispose();

                        } else {
                            WinControl.DPErrorMessage(ErrorReadingXML, WinCaption);
                        }

                    } else {
                        WinControl.DPErrorMessage(NoAttachFound, WinCaption);
                    }

                }
                else {
                    WinControl.DPErrorMessage(MultipleInvoiceFound, WinCaption);
                }
            }
            else {
                WinControl.DPErrorMessage(InvoiceNotFound, WinCaption);
            }
        }

        /// <summary>
        /// The attachments flyout is hidden before an attachment is opened.
        /// </summary>
        private void AttachsFormCtrl1_OnBeforeShowAttach(object sender, AttachsFormCtrl.OnBeforeShowAttachEventArgs e) {
            flyoutPanelShowAttachs.HidePopup(true);
        }

        /// <summary>
        /// The flyout is hidden first. Office-like and other files are refused if
        /// CAttachedFiles.IsExecutable matches; otherwise they are decoded from base64 in
        /// AttachedFiles, written to a temporary file and opened with the program associated with
        /// their extension. PDFs are shown from memory.
        /// </summary>
        private void Item_OnPictureClick(object sender, WinControls.AttachItem.OnPictureClickEventArgs e) {
            flyoutPanelShowAttachs.HidePopup(true);

            switch (e.ImageType) {
                case Struct.FileType.TYPE_DOC:
                case Struct.FileType.TYPE_RTF:
                case Struct.FileType.TYPE_ODF:
                case Struct.FileType.TYPE_XLS:
                case Struct.FileType.TYPE_ODS:
                case Struct.FileType.TYPE_OTHER:
                    if (CAttachedFiles.IsExecutable(e.AttachName)) {
                        WinControl.DPErrorMessage("Errore apertura allegato : tipo di file non consentito", WinCaption);
                        break;
                    }

                    // GetTempFileName creates an empty .tmp file. The copy that is opened swaps
                    // ".tmp" for the attachment's extension, for example turning a name ending in
                    // .tmp into one ending in .docx, so the shell picks the right program.
                    string fileTmpXmlNotif = System.IO.Path.GetTempFileName().Replace(".tmp", System.IO.Path.GetExtension(e.AttachName));
                    File.WriteAllBytes(fileTmpXmlNotif, Convert.FromBase64String(AttachedFiles[e.ItemPos]));
                    System.Diagnostics.ProcessStartInfo p1Info = new System.Diagnostics.ProcessStartInfo();
                    p1Info.FileName = fileTmpXmlNotif;
                    System.Diagnostics.Process p1 = new System.Diagnostics.Process();
                    p1.StartInfo = p1Info;
                    p1.Start();
                    // The handler waits until the launched program exits. Only then are both the
                    // renamed copy and the original .tmp file deleted.
                    p1.WaitForExit();
                    File.Delete(fileTmpXmlNotif);

                    File.Delete(fileTmpXmlNotif.Replace(Path.GetExtension(fileTmpXmlNotif), ".tmp"));

                    break;
                case Struct.FileType.TYPE_PDF:
                    //Visualizzo PDF in memoria
                    MemoryStream pfile = new MemoryStream(Convert.FromBase64String(AttachedFiles[e.ItemPos]));
                    // The viewer is the Windows one when UseWindowsPDFViewer is set and the
                    // DevExpress one otherwise. It is owned by ParentHandle and uses the current
                    // skin.
                    ShowPdfClass.ViewPdfFromStream((dmodule.ConfigData.LocalConfigData.UseWindowsPDFViewer) ? ShowPdfClass.ViewerTypeEnum.WINVIEWER
                        : ShowPdfClass.ViewerTypeEnum.DEVEXVIEWER, pfile, "", (System.IntPtr)this.ParentHandle, false, defaultLookAndFeel1.LookAndFeel.SkinName);
                    pfile.Close();
                    pfile.Dispose();
                    break;
            }

        }

        /// <summary>
        /// Checking a node also selects it.
        /// </summary>
        private void treeListFirmaFatt_AfterCheckNode(object sender, NodeEventArgs e) {
            if (!e.Node.Selected) {
                e.Node.Selected = true;
            }
        }

        /// <summary>
        /// The check runs only when both dates are set. An end date earlier than the start date
        /// shows an error and clears the end date.
        /// </summary>
        private void edAData_EditValueChanged(object sender, EventArgs e) {
            if (edAData.EditValue != null && edDaData.EditValue != null)  {
                if ((DateTime)edAData.EditValue < (DateTime)edDaData.EditValue) {
                    WinControl.DPErrorMessage(ADataNotValid, WinCaption);
                    edAData.EditValue = null;
                }
            }
        }

        /// <summary>
        /// The chosen skin is saved in the user settings and also written to the configuration row
        /// whose CODICE is CFGSKINNAME.
        /// </summary>
        private void skinRibbonGalleryBarItem1_GalleryItemClick(object sender, DevExpress.XtraBars.Ribbon.GalleryItemClickEventArgs e) {
            Properties.Settings.Default.SkinName = e.Item.Caption;
            Properties.Settings.Default.Save();
            dmodule.dbTableCfg.SetFieldValue("SDATA", e.Item.Caption);
            dmodule.dbTableCfg.Update("CODICE = " + DataModule.CFGSKINNAME.ToString() , null);
        }

        /// <summary>
        /// Every temporary file recorded in tmpFileName that still exists is deleted.
        /// CloseWindowsForm is then called with this form's handle.
        /// </summary>
        private void MainForm_FormClosing(object sender, FormClosingEventArgs e) {

            foreach (string tfile in this.tmpFileName) {
                if (System.IO.File.Exists(tfile)) {
                    File.Delete(tfile);
                }
            }

            MainDll.CloseWindowsForm(this.Handle);
        }

        private void alertControl_BeforeFormShow(object sender, DevExpress.XtraBars.Alerter.AlertFormEventArgs e) {
            // The alert is placed so that its bottom-right corner meets the form's bottom-right
            // corner.
            e.Location = new Point(this.Left + this.Width - e.AlertForm.Width, this.Top + this.Height - e.AlertForm.Height);
        }

        /// <summary>
        /// Public way to reload the grid, with the same effect as clicking the filter button.
        /// </summary>
        public void RefreshGrid() {
            //Applicazione filtro griglia
            btApplyFilter_ItemClick(btApplyFilter, new ItemClickEventArgs(btApplyFilter, btApplyFilter.Links[0]));
        }

    }
}
