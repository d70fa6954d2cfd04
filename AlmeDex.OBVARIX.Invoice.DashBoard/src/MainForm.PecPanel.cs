/*
 * Handles two events of the main form: the button panel of the PEC configuration flyout and the
 * info button. On save, values from the mail server and certified-mail editors are copied into
 * dmodule.dbTablePECCfg, stamped with the current user and time, validated, and then written as a
 * single configuration row by insert or update. Validation and database errors are shown in a
 * message and leave the flyout open. The info button fills the application name and version labels
 * and then shows the info flyout.
 */
using System;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors.ButtonPanel;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.FEP;
using AlmeDex.OBVARIX.Invoice.DashBoard.Properties;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using System.Collections.Generic;

namespace AlmeDex.OBVARIX.Invoice.DashBoard {
    /// <summary>
    /// Gestore dei comandi dell'applicativo principale
    /// </summary>
    public partial class MainForm : RibbonForm
    {
        /// <summary>
        /// The clicked button's Tag selects the action; any tag other than SAVE or CANCEL does
        /// nothing.
        /// </summary>
        private void panelCfgPEC_ButtonClick(object sender, FlyoutPanelButtonClickEventArgs e) {
            string ErrorMessage;
            List<AlmeDex.OBVARIX.Database.DBTableObj> PECCfgRows;

            switch (Convert.ToString(e.Button.Tag)) {
                case "SAVE":
                    ErrorMessage = "";
                    #region MailServer

                    dmodule.dbTablePECCfg.SetFieldValue("IMAPSRV1", edImap1.Text);
                    dmodule.dbTablePECCfg.SetFieldValue("IMAPPORT1", edImapPort1.Value);
                    dmodule.dbTablePECCfg.SetFieldValue("SMTPSRV1", edSmtp1.Text);
                    dmodule.dbTablePECCfg.SetFieldValue("SMTPPORT1", edSmtpPort1.Value);
                    dmodule.dbTablePECCfg.SetFieldValue("SRVUSER1", edMailUser1.Text);
                    dmodule.dbTablePECCfg.SetFieldValue("SRVPWD1", edMailPwd1.Text);
                    // The checkbox state is stored as the one-letter text "S" or "N".
                    dmodule.dbTablePECCfg.SetFieldValue("DELMSG1", cbDelMsgSrv1.Checked ? "S" : "N");
                    dmodule.dbTablePECCfg.SetFieldValue("IMAPSRV2", edImap2.Text);
                    dmodule.dbTablePECCfg.SetFieldValue("IMAPPORT2", edImapPort2.Value);
                    dmodule.dbTablePECCfg.SetFieldValue("SMTPSRV2", edSmtp2.Text);
                    dmodule.dbTablePECCfg.SetFieldValue("SMTPPORT2", edSmtpPort2.Value);
                    dmodule.dbTablePECCfg.SetFieldValue("SRVUSER2", edMailUser2.Text);
                    dmodule.dbTablePECCfg.SetFieldValue("SRVPWD2", edMailPwd2.Text);
                    dmodule.dbTablePECCfg.SetFieldValue("DELMSG2", cbDelMsgSrv2.Checked ? "S" : "N");
                    #endregion
                    #region PostaCert
                    dmodule.dbTablePECCfg.SetFieldValue("SDI1SEND", edSDIPec1Invio.Text);
                    dmodule.dbTablePECCfg.SetFieldValue("SDISTDN", edSDIPecStd.Text);
                    #endregion
                    dmodule.dbTablePECCfg.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                    // The format yields 18 characters: eight date digits, a space, then hours,
                    // minutes, seconds and milliseconds.
                    dmodule.dbTablePECCfg.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd HHmmssfff"));

                    // ValidateDataTable reports problems through ErrorMessage; the string stays
                    // empty when all fields pass.
                    dmodule.dbTablePECCfg.ValidateDataTable(ref ErrorMessage);
                    if (string.IsNullOrEmpty(ErrorMessage)) {
                        // The configuration is treated as a single row. With no rows (Select gives
                        // null) a new one is inserted, otherwise the first row found is updated by its IDN.
                        PECCfgRows = dmodule.dbTablePECCfg.Select(null, true, null);
                        try {
                            if (PECCfgRows == null || PECCfgRows.Count == 0) {
                                dmodule.dbTablePECCfg.Insert(null);
                            }
                            else {
                                // The filter is built by concatenating the IDN value read from the
                                // first row.
                                dmodule.dbTablePECCfg.Update("IDN = " + PECCfgRows[0].GetFieldValue("IDN", false), null);
                            }
                            WinControl.DPMessage(TableInsertOK, WinCaption);
                            // The flyout closes only after a successful write; on an exception it
                            // stays open with the entered values.
                            panelCfgPEC.HidePopup(true);
                        }
                        catch (Exception ex) {
                            WinControl.DPErrorMessage(TableInsertError + ex.Message, WinCaption);
                        }
                    }
                    else if (!string.IsNullOrEmpty(ErrorMessage)) {
                        // FieldsNotSet is used as a format string that receives the validation
                        // message.
                        WinControl.DPErrorMessage(string.Format(FieldsNotSet, ErrorMessage), WinCaption);
                    }
                    break;
                case "CANCEL":
                    panelCfgPEC.HidePopup(true);
                    break;
            }
        }

        private void btInfo_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
            lApplName.Text = WinCaption;
            // Literal backslash-r backslash-n sequences in the resource text become real line
            // breaks, and then the library version is appended.
            lApplVer.Text = Resources.ResourceManager.GetString("Version", cul).Replace("\\r\\n", "\r\n") + DPFEPlibrary.GetVersion();
            flyoutPanelInfo.ShowPopup();

        }
    }
}
