/*
 * Drives the settings window for the invoice dashboard: when it is shown it resets every editor to
 * a fixed default, then fills it from dmodule.ConfigData, and UpdateRecord is the helper that
 * writes single fields back to the configuration table. The selected transmission channel, chosen
 * through rgChannelType, decides which tab pages are enabled and whether invoice compression is
 * allowed, so radioGroup1_SelectedIndexChanged is also called directly once loading has set the
 * channel. For the mail channel the IMAP folder list is read live from the first server through
 * imapServer1, and connection failures come back through imapServer1_OnError. Two check boxes keep
 * a dependency between per-user state change and confirmation from accounting, guarded by the
 * IsInternalCheck flag.
 */
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using AlmeDex.OBVARIX.Logger;
using System;
using System.Data;
using System.Diagnostics;
using System.Security.Authentication;
using DevExpress.XtraEditors;
using System.Windows.Forms;
using DevExpress.XtraSpreadsheet.Commands;
using static SolraLix.IMAPServer;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class ConfigForm : XtraForm
    {
        // aggiornamento del record
        private void UpdateRecord(int cod, string fieldtoupdate, object value, ref bool iserror, IDbTransaction trans = null)
        {
            if (iserror == false)
            {
                // aggiorna
                dmodule.dbTableCfg.SetFieldValue(fieldtoupdate, value);
                iserror = (dmodule.dbTableCfg.Update("CODICE = " + cod.ToString(), trans) != 0);
            }
        }

        // caricamento della configurazione all'apertura
        private void PecConfigForm_Shown(object sender, EventArgs e)
        {
            // Without a database module nothing can be read, so the window reports the problem and
            // closes before touching any control.
            if (dmodule == null)
            {
                WinControl.DPErrorMessage("Connessione database non configurata o non eseguita");
                Close();
                return;
            }
            try
            {
                // azzera i campi
                edImap1.Text = string.Empty;
                // Every editor first gets a known default (IMAP 993, SMTP 465, protocol index 2,
                // empty texts), so a field that the configuration leaves unset never shows a stale
                // value.
                edImapPort1.Value = 993;
                edSmtp1.Text = string.Empty;
                edSmtpPort1.Value = 465;
                edMailUser1.Text = string.Empty;
                edMailPwd1.Text = string.Empty;
                edMailAddrPrincipale.Text = string.Empty;
                cbDelMsgSrv1.Checked = false;
                cbEMailPathDownl.SelectedIndex = -1;
                cbProtocol.SelectedIndex = 2;
                edImap2.Text = string.Empty;
                edImapPort2.Value = 993;
                edSmtp2.Text = string.Empty;
                edSmtpPort2.Value = 465;
                edMailUser2.Text = string.Empty;
                edMailPwd2.Text = string.Empty;
                edMailAddrSecordaria.Text = string.Empty;
                cbDelMsgSrv2.Checked = false;
                edSDIPec1Invio.Text = string.Empty;
                edSDIPecStd.Text = string.Empty;
                cbSendToVHub.Checked = false;
                cbSendToHub.Checked = false;
                cbAbilitaElabNotif.Checked = false;
                cbConfermaCont.Checked = false;
                cbConsSostBackup.Checked = false;
                edConsSostOUTdir.Text = "";
                edConsSostESITOdir.Text = "";
                cbAbilitaCambiaStatoPerUtente.Checked = false;
                cbContabPerUtente.Checked = false;
                // In stand-alone mode the two per-user options are only unchecked and locked, and
                // they keep whatever value the configuration loads later.
                if (dmodule.ConfigData.IsStandAlone)
                {
                    cbAbilitaCambiaStatoPerUtente.Enabled = false;
                    cbContabPerUtente.Enabled = false;
                }

                //
                rgTipoDocExport.SelectedIndex = 0;

                // skin di default
                defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
                // "it" is the fallback UI language; only the configured values "italiano" and
                // "english" change it below.
                language = "it";

                // abilita l'autocompletamento per i testi di solo directory e path
                btPathEml.MaskBox.AutoCompleteSource = AutoCompleteSource.FileSystemDirectories;
                // Each directory field suggests and appends matching folder names from the local
                // file system while the user types.
                btPathEml.MaskBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
                btPathFEVarHub.MaskBox.AutoCompleteSource = AutoCompleteSource.FileSystemDirectories;
                btPathFEVarHub.MaskBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
                edVARHUBDownlPath.MaskBox.AutoCompleteSource = AutoCompleteSource.FileSystemDirectories;
                edVARHUBDownlPath.MaskBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
                btPathNotifVARHUB.MaskBox.AutoCompleteSource = AutoCompleteSource.FileSystemDirectories;
                btPathNotifVARHUB.MaskBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
                btPathFRnotifVARHUB.MaskBox.AutoCompleteSource = AutoCompleteSource.FileSystemDirectories;
                btPathFRnotifVARHUB.MaskBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
                btFEpathHUB.MaskBox.AutoCompleteSource = AutoCompleteSource.FileSystemDirectories;
                btFEpathHUB.MaskBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
                btFRNotifHUB.MaskBox.AutoCompleteSource = AutoCompleteSource.FileSystemDirectories;
                btFRNotifHUB.MaskBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
                edConsSostOUTdir.MaskBox.AutoCompleteSource = AutoCompleteSource.FileSystemDirectories;
                edConsSostOUTdir.MaskBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
                edConsSostRiceVHdir.MaskBox.AutoCompleteSource = AutoCompleteSource.FileSystemDirectories;
                edConsSostRiceVHdir.MaskBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
                edConsSostESITOdir.MaskBox.AutoCompleteSource = AutoCompleteSource.FileSystemDirectories;
                edConsSostESITOdir.MaskBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend;

                // skin di default
                defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
                rgChannelType.SelectedIndex = 0;

                // seleziona la pagina da mostrare
                xtraTabControl1.SelectedTabPage = xtraTabPage1;
                xtcDatiGenerali.SelectedTabPage = xtpDatiComuni;

                // blocca la visibilità
                SuspendLayout();

                // assegna i dati letti
                defaultLookAndFeel1.LookAndFeel.SkinName = dmodule.ConfigData.SkinName;
                // The comparison ignores case and surrounding blanks, so " English " gives "en";
                // any other value leaves "it".
                if (dmodule.ConfigData.UiLanguage.ToLower().Trim().Equals("italiano")) language = "it";
                else if (dmodule.ConfigData.UiLanguage.ToLower().Trim().Equals("english")) language = "en";
                // per le opzioni del documento ufficiale
                cbStyleSheetKind.SelectedIndex = dmodule.ConfigData.DefaultXsl;
                rgStyleSheet.SelectedIndex = dmodule.ConfigData.AskTypeXsl;
                // le mail
                cbSaveMail.Checked = dmodule.ConfigData.SaveMailCopy;
                rgSaveAs.SelectedIndex = dmodule.ConfigData.SaveMailAs;
                btPathEml.Text = dmodule.ConfigData.SaveMailPath;
                // falla comunque partire sempre non firmata
                cbSendNoSignInvoice.Checked = dmodule.ConfigData.SendB2BnoSign;
                // compressione delle fatture multiple
                cbZipInvioce.Checked  = dmodule.ConfigData.ZipMultipleInvoice;
                // tipo invio
                if (dmodule.ConfigData.UseVARHUB)
                    rgChannelType.SelectedIndex = 1;                
                cbVarHubSign.Checked = dmodule.ConfigData.VARHUBSign;
                edVARHUBDownlPath.Text = dmodule.ConfigData.VARHUBDowlnPath;
                btPathFEVarHub.Text = dmodule.ConfigData.VARHUBFePath;
                btPathNotifVARHUB.Text = dmodule.ConfigData.VARHUBSelfNotifPath;
                btPathFRnotifVARHUB.Text = dmodule.ConfigData.VARHUBFrNotifSdiPath;
                edIPServiceVARHUB.Text = dmodule.ConfigData.VARHUBSrvDedicato;
                edPortaServizioVARHUB.Value = dmodule.ConfigData.VARHUBSrvPort;                
                // Only the stored value 1 checks the send-immediately box; any other number leaves
                // it unchecked. The same rule applies to the generic hub below.
                cbSendToVHub.Checked = (dmodule.ConfigData.VARHUBSendImmediately == 1);

                // hub generico
                if (dmodule.ConfigData.UseGenericHUB)
                    rgChannelType.SelectedIndex = 2;
                cbGenericHUBSign.Checked = dmodule.ConfigData.GenericHUBSign;
                btFEpathHUB.Text = dmodule.ConfigData.GenericHUBFePath;
                btFRNotifHUB.Text = dmodule.ConfigData.GenericHUBFrNotifPath;
                edGenHUBMaxXMLSize.Value = dmodule.ConfigData.GenericHUBMaxXMLSize;                    
                cbSendToHub.Checked = (dmodule.ConfigData.GenericHUBSendImmediately == 1);

                // opzioni generali
                cbReportAlreadyExported.Checked = dmodule.ConfigData.ReportAlreadyExported;
                edNumMaxReordView.Value = dmodule.ConfigData.NumMaxRecordShow;
                cbAbilitaElabNotif.Checked = dmodule.ConfigData.EnableProcessesNotif;
                cbConfermaCont.Checked = dmodule.ConfigData.ConfermaDaContabilizzare;
                cbAbilitaCambiaStatoPerUtente.Checked = dmodule.ConfigData.AbilitaGestioneDirittoCambiaStatoFR;
                cbContabPerUtente.Checked = dmodule.ConfigData.AbilitaContabilizPerUtente;
                cbSplitFESummary.Checked = dmodule.ConfigData.SummarySplitFE1Chart;                

                // opzione di export
                rgTipoDocExport.SelectedIndex = dmodule.ConfigData.DocumentExportType;

                // conservazione sostitutiva
                cbConsSostBackup.Checked = dmodule.ConfigData.VARHUBConseSostBackUp;
                edConsSostOUTdir.Text = dmodule.ConfigData.VARHUBConseSostOUTPath;
                edConsSostRiceVHdir.Text = dmodule.ConfigData.VARHUBConseSostVDIRPath;
                edConsSostESITOdir.Text = dmodule.ConfigData.VARHUBConseSostHDIRPath;
                
                // canale selezionato
                IsInternalCheck = false;
                // Applies the page and compression rules for the loaded channel; with channel 1 or
                // 2 and compression loaded as checked, the user is told and compression is turned
                // off while the window opens.
                radioGroup1_SelectedIndexChanged(rgChannelType, System.EventArgs.Empty);
                // server
                edImap1.Text = dmodule.ConfigData.ImapSrv1;
                edImapPort1.Value = dmodule.ConfigData.ImapPort1;
                edSmtp1.Text = dmodule.ConfigData.SmtpSrv1;
                edSmtpPort1.Value = dmodule.ConfigData.SmtpPort1;
                edMailUser1.Text = dmodule.ConfigData.SrvUser1;
                edMailPwd1.Text = dmodule.ConfigData.SrvPwd1;
                edMailAddrPrincipale.Text = dmodule.ConfigData.MailFrom1;
                // Holds the sender address as loaded, before any user edit.
                OldSenderEmail = edMailAddrPrincipale.Text;
                // The delete-on-server flag is stored as text; only "S", in any case and with
                // blanks trimmed, checks the box.
                cbDelMsgSrv1.Checked = dmodule.ConfigData.DelMsg1.ToUpper().Trim().Equals("S");
                // le cartelle all'inizio non devono provocare un errore all'utilizzatore
                ShowMessageReadIMAPFolders = false;
                // The folder list is read from the server only for the mail channel, and it
                // depends on the server, port, user and password filled in just above.
                if (rgChannelType.SelectedIndex == 0)
                {
                    cbEMailDownlPath_Click(btEMailDownlPath, System.EventArgs.Empty);
                    bool forceselect = false;
                    // se non definito
                    if (string.IsNullOrEmpty(dmodule.ConfigData.Imap1FolderName))
                    {
                        // forza la selezione di inbox
                        forceselect = true;
                    }
                    else
                    {
                        // A saved folder name that the server did not list gives IndexOf -1, which
                        // leaves the combo with no selection.
                        cbEMailPathDownl.SelectedIndex = cbEMailPathDownl.Properties.Items.IndexOf(dmodule.ConfigData.Imap1FolderName);
                    }
                    if (forceselect)
                    {
                        // With no saved folder, the spellings "INBOX", "inbox" and "Inbox" are
                        // tried in that order, and the first one found in the list is selected.
                        if (cbEMailPathDownl.Properties.Items.IndexOf("INBOX") >= 0)
                            cbEMailPathDownl.SelectedIndex = cbEMailPathDownl.Properties.Items.IndexOf("INBOX");
                        else if (cbEMailPathDownl.Properties.Items.IndexOf("inbox") >= 0)
                            cbEMailPathDownl.SelectedIndex = cbEMailPathDownl.Properties.Items.IndexOf("inbox");
                        else if (cbEMailPathDownl.Properties.Items.IndexOf("Inbox") >= 0)
                            cbEMailPathDownl.SelectedIndex = cbEMailPathDownl.Properties.Items.IndexOf("Inbox");
                        else cbEMailPathDownl.SelectedIndex = -1;
                    }
                }

                // cerca l'indice corrispondente ai dati
                if (string.IsNullOrEmpty(dmodule.ConfigData.ProtocolSrv1))
                    cbProtocol.SelectedIndex = 2;
                else cbProtocol.SelectedIndex = cbProtocol.Properties.Items.IndexOf(dmodule.ConfigData.ProtocolSrv1);
                // indirizzi SDI
                edSDIPec1Invio.Text = dmodule.ConfigData.Sdi1Send;
                edSDIPecStd.Text = dmodule.ConfigData.SdiStdn;
                // veirfica se assegnare i valori di default
                if (string.IsNullOrEmpty(edSDIPec1Invio.Text) && string.IsNullOrEmpty(edSDIPecStd.Text))
                {
                    edSDIPec1Invio.Text = SdI1SendDefault;
                }
                // Holds the standard SDI address as loaded, before any user edit.
                OldSdiStandardSend = edSDIPecStd.Text;
                cbSelectCSForced.Checked = dmodule.ConfigData.ForcedCSinSelect;
                // server 2
                edImap2.Text = dmodule.ConfigData.ImapSrv2;
                edImapPort2.Value = dmodule.ConfigData.ImapPort2;
                edSmtp2.Text = dmodule.ConfigData.SmtpSrv2;
                edSmtpPort2.Value = dmodule.ConfigData.SmtpPort2;
                edMailUser2.Text = dmodule.ConfigData.SrvUser2;
                edMailPwd2.Text = dmodule.ConfigData.SrvPwd2;
                edMailAddrSecordaria.Text = dmodule.ConfigData.MailFrom2;
                cbDelMsgSrv2.Checked = (dmodule.ConfigData.DelMsg2.ToUpper().Trim().Equals("S"));

                // seleziona la prima pagina
                xtraTabControl1.SelectedTabPage = xtraTabPage1;
                xtcDatiGenerali.SelectedTabPage = xtpDatiComuni;
                // Matches the SuspendLayout above, so the form lays out once with all the loaded
                // values.
                ResumeLayout();
            }
            catch (Exception ex)
            {
                // A read failure, for example a null text setting reaching ToLower, is logged and
                // shown, and the window closes so that no half-loaded configuration stays open for
                // editing.
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione lettura configurazione : " + ex.Message);
                ResumeLayout();
                WinControl.DPErrorMessage("Eccezione lettura configurazione : " + ex.Message);
                Close();
            }
        }

        private void ConfigForm_FormClosing(object sender, FormClosingEventArgs e)
        {
        }

        private void ConfigForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Hands the window handle to MainDll.CloseWindowsForm once the form has closed.
            MainDll.CloseWindowsForm(Handle);
        }

        /// <summary>
        /// Can serve any ButtonEdit, because the target editor is taken from sender and the chosen
        /// folder is written back into that same editor.
        /// </summary>
        private void btPathEml_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            try
            {
                // prende il direttorio di wd
                ButtonEdit ed = (ButtonEdit)sender;
                xtraFolderBrowserDialog1.UseParentFormIcon = true;
                // The dialog starts on the desktop unless the editor already holds a folder that
                // exists, in which case it opens there.
                xtraFolderBrowserDialog1.SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop);
                if (!string.IsNullOrEmpty(ed.Text))
                {
                    if (System.IO.Directory.Exists(ed.Text))
                        xtraFolderBrowserDialog1.SelectedPath = ed.Text;
                }
                // Cancelling the dialog leaves the editor text unchanged.
                if (xtraFolderBrowserDialog1.ShowDialog() == DialogResult.OK)
                {
                    ed.Text = xtraFolderBrowserDialog1.SelectedPath;
                }
            }
            catch (Exception ex)
            {
                // A sender that is not a ButtonEdit fails the cast and ends here too, with the
                // same message.
                WinControl.DPErrorMessage("Impossibile aprire la finestra di selezione percorso : " + ex.Message);
            }
        }

        // verifica i path
        private bool CheckValidPath(string path)
        {            
            // Null or empty gives false. A path passes only if the directory exists and has at
            // most 250 characters, so an existing folder whose path has 251 characters is
            // rejected. Existence is checked first.
            if (!string.IsNullOrEmpty(path))
            {
                // verifica esistenza
                if (!System.IO.Directory.Exists(path)) return false;
                // lunghezza massimo 250 caratteri
                if (path.Length > 250) return false;
                // ok
                return true;
            }
            return false;
        }

        // cambio del canale di trasmissione
        private void radioGroup1_SelectedIndexChanged(object sender, EventArgs e)
        {            
            // Exactly one of the mail, VARHUB and generic hub pages is enabled, and the storage
            // page follows the mail channel. Compression of multiple invoices is allowed only for
            // mail, so switching to a hub first tells the user and unchecks it.
            switch (rgChannelType.SelectedIndex)
            {
                case 0:
                    xtraTabPage2.PageEnabled = true;
                    xtraTabPageVARHUB.PageEnabled = false;
                    xtraTabGenericHUB.PageEnabled = false;
                    xtraTabConservazVH.PageEnabled = true;
                    cbZipInvioce.Enabled = true;                    
                    break;
                case 1:
                    xtraTabPage2.PageEnabled = false;
                    xtraTabPageVARHUB.PageEnabled = true;
                    xtraTabGenericHUB.PageEnabled = false;
                    xtraTabConservazVH.PageEnabled = false;
                    if (cbZipInvioce.Checked)
                    {
                        WinControl.DPMessage("L'opzione di compressione fatture non è disponibile in fase di consegna a Var Hub. L'opzione sarà disabilitata automaticamente.");
                        cbZipInvioce.Checked = false;
                    }
                    cbZipInvioce.Enabled = false;                                        
                    break;
                case 2:
                    xtraTabPage2.PageEnabled = false;
                    xtraTabPageVARHUB.PageEnabled = false;
                    xtraTabGenericHUB.PageEnabled = true;
                    xtraTabConservazVH.PageEnabled = false;
                    if (cbZipInvioce.Checked)
                    {
                        WinControl.DPMessage("L'opzione di compressione fatture non è disponibile in fase di consegna a Hub generico. L'opzione sarà disabilitata automaticamente.");
                        cbZipInvioce.Checked = false;
                    }
                    cbZipInvioce.Enabled = false;
                    break;
                // Any other index, such as -1 when nothing is selected, is handled like the mail
                // channel.
                default:
                    xtraTabPage2.PageEnabled = true;
                    xtraTabPageVARHUB.PageEnabled = false;
                    xtraTabGenericHUB.PageEnabled = false;
                    xtraTabConservazVH.PageEnabled = true;
                    cbZipInvioce.Enabled = true;                    
                    break;
            }
        }


        // comandi di copia e taglia e incolla per casella di testo readonly, solo per quelle con textbox standand
        private void btPathFEVarHub_KeyDown(object sender, KeyEventArgs e)
        {
            // Only Ctrl+K and Ctrl+H are consumed. Every other key, with or without Ctrl, is left
            // unhandled so the editor processes it as usual.
            if (e.Control==true && e.KeyValue == 75)
            {
                // fa la copia se presenta ctrl+k (SetText refuses an empty text, so nothing selected copies nothing)
                var cb = sender as TextEdit;
                if (!string.IsNullOrEmpty(cb.SelectedText))
                    Clipboard.SetText(cb.SelectedText);
                e.Handled = true;
            }
            else if (e.Control)
            {
                var cb = sender as TextEdit;
                // ctrl+h incolla
                if (e.KeyValue == 72)
                {                    
                    cb.Paste();
                    e.Handled = true;
                }
                else
                    e.Handled = false;
            }
            else
                e.Handled = false;
        }

        /// <summary>
        /// Reads the folder list of the first IMAP mailbox from the values currently on screen. It
        /// is called directly while the window loads and again when the user clicks.
        /// </summary>
        private void cbEMailDownlPath_Click(object sender, EventArgs e)
        {
            // verifica la ricezione dei dati
            if (!string.IsNullOrEmpty(edImap1.Text) && !string.IsNullOrEmpty(edMailUser1.Text) && !string.IsNullOrEmpty(edMailPwd1.Text)
                && Convert.ToInt32(edImapPort1.Value)>0)
            {
                // verifica connessione
                if (imapServer1.IsConnected) imapServer1.DisConnect();
                // protocollo di sicurezza
                SslProtocols ssl = SslProtocols.Tls12 | SslProtocols.Tls11 | SslProtocols.Tls;
                // The protocol chosen for this mailbox on screen (the one OK saves) is compared
                // upper-cased and trimmed, so "tls12" and " TLS12 " both select TLS 1.2. Any
                // unknown value falls back to TLS 1.0, 1.1 and 1.2 combined.
                switch (Convert.ToString(cbProtocol.EditValue).ToUpper().Trim())
                {
                    case "DEFAULT":
                        ssl = SslProtocols.Default;
                        break;
                    case "NONE":
                        ssl = SslProtocols.None;
                        break;
                    case "SSL2":
                        ssl = SslProtocols.Ssl2;
                        break;
                    case "SSL3":
                        ssl = SslProtocols.Ssl3;
                        break;
                    case "TLS":
                        ssl = SslProtocols.Tls;
                        break;
                    case "TLS11":
                        ssl = SslProtocols.Tls11;
                        break;
                    case "TLS12":
                        ssl = SslProtocols.Tls12;
                        break;
                    default:
                        ssl = SslProtocols.Tls12 | SslProtocols.Tls11 | SslProtocols.Tls;
                        break;
                }                
                // A return value of 0 is taken as a successful connection. On any other value the
                // folder list is left as it was, and the combo stays enabled only if it already
                // held entries.
                if (imapServer1.Connect(edImap1.Text, Convert.ToInt32(edImapPort1.Value), edMailUser1.Text, edMailPwd1.Text, ssl, false) == 0)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.WARN, "Server connesso");
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] cbEMailDownlPath_Click - server connesso");
                    // estrae le cartelle e le memorizza
                    var folders = imapServer1.imapClient.GetFolders(imapServer1.imapClient.PersonalNamespaces[0]);
                    // assegna la lista al combobox
                    bool inboxif = false;
                    // The old entries and the current value are cleared before the new list is
                    // filled.
                    cbEMailPathDownl.Properties.Items.Clear();
                    cbEMailPathDownl.EditValue = "";
                    foreach (var folder in folders)
                    {
                        // aggiunge la cartella al combobox
                        MailKit.MailFolder folderEntry = (MailKit.MailFolder)folder;
                        DPSLogger.WriteLog(DPSLogger.LogLevel.WARN, "Add folder : " + folderEntry.Name + "(" + folderEntry.FullName + ")");
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] cbEMailDownlPath_Click - add folder : " + folderEntry.Name + "(" + folderEntry.FullName + ")");
                        // Folders nested under the inbox (FullName "INBOX.Fatture" added as
                        // "Fatture") mean the inbox itself may be missing from the list, so an
                        // extra "Inbox" entry is appended afterwards.
                        if (folderEntry.FullName.ToLower().StartsWith("inbox."))
                            inboxif = true;
                        // Only the short Name is added, so two folders with the same name under
                        // different parents appear twice with the same text.
                        cbEMailPathDownl.Properties.Items.Add(folderEntry.Name);
                    }
                    // forza inbox
                    if (inboxif)
                        cbEMailPathDownl.Properties.Items.Add("Inbox");
                    // default inbox
                    cbEMailPathDownl.EditValue = "Inbox";
                }
                // blocca gli input se erorre od excezione
                cbEMailPathDownl.Enabled = (cbEMailPathDownl.Properties.Items.Count > 0);
            }
            else
            {
                // After the silent first call made while loading, every incomplete attempt shows
                // the error.
                if (ShowMessageReadIMAPFolders)
                {
                    WinControl.DPErrorMessage("Dati connessioni IMAP non completi od errati.");
                }
                else
                {
                    ShowMessageReadIMAPFolders = true;
                }
            }
        }


        // errore nella connessione
        private void imapServer1_OnError(object sender, OnErrorEventArgs e)
        {
            // The user, the log and the trace output all get the server's error text. The trace
            // line names cbEMailDownlPath_Click, the method that opens the connection.
            WinControl.DPErrorMessage("Impossibile connettersi al server IMAP : " + e.Message);
            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Server non connesso : " + e.Message);
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] cbEMailDownlPath_Click - server non connesso : " + e.Message);
        }

        /// <summary>
        /// Enforces the rule that per-user state change needs confirmation from accounting. Without
        /// active user management the box is always forced back off.
        /// </summary>
        private void cbAbilitaCambiaStatoPerUtente_CheckedChanged(object sender, EventArgs e)
        {
            if (IsInternalCheck) return;
            if (!dmodule.ConfigData.IsUserActive)
            {
                WinControl.DPMessage("Questa opzione viene ignorata nel caso non sia attiva la gestione utenti in OBVARIX e sarà disattivata automaticamente.");
                ((CheckEdit)sender).Checked = false;
                return;
            }
            if (((CheckEdit)sender).Checked)
            {
                // Checking it while confirmation is off asks the user: Yes also checks
                // cbConfermaCont, and No undoes the check. Unchecking needs no prompt.
                if (cbConfermaCont.Checked == false)
                {
                    if (WinControl.DPAskMessage("L'attivazione di questa funzionalità prevede che 'Abilita conferma da contab. doc. pass.' sia abilitato. Procedere con l'attivazione?") ==
                        DialogResult.Yes)
                    {
                        cbConfermaCont.Checked = true;
                        return;
                    }
                    else
                    {
                        ((CheckEdit)sender).Checked = false;
                    }
                }
            }
        }

        /// <summary>
        /// The reverse side of the dependency: turning confirmation off while either per-user
        /// option is on asks the user. Yes clears both options, and No puts confirmation back on.
        /// </summary>
        private void cbConfermaCont_CheckedChanged(object sender, EventArgs e)
        {
            if (IsInternalCheck) return;
            if (((CheckEdit)sender).Checked == false)
            {
                if (cbAbilitaCambiaStatoPerUtente.Checked || cbContabPerUtente.Checked)
                {
                    if (WinControl.DPAskMessage("Disabilitando questa funzionalità verranno disattivate anche le opzioni " +
                    "'Abilita gestione Cambia stato fatt.' e 'Abilita contabiliz. per utente'. Procedere?") == DialogResult.Yes)
                    {
                        cbContabPerUtente.Checked = false;
                        cbAbilitaCambiaStatoPerUtente.Checked = false;
                        return;
                    }
                    else
                    {
                        ((CheckEdit)sender).Checked = true;
                    }
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            // Standard WinForms disposal: the designer's component container is disposed only on
            // an explicit Dispose call, and the base form is always disposed after it.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
