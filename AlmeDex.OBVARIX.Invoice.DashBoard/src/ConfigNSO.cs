/*
 * Edits and saves how NSO orders are received: by PEC mail over IMAP, by a generic hub folder, or
 * by a Var Hub service. When the form is shown it fills its controls from dmodule.ConfigData. For
 * each section a check box picks either the dedicated NSO values or the shared invoice
 * send/receive values. In PEC mode it also connects to the IMAP server to list the mailbox
 * folders. The radio group picks the mode and enables only that mode's tab. Saving validates the
 * chosen mode, writes its records inside one database transaction, commits, then copies the values
 * back into dmodule.ConfigData.
 */
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using DevExpress.LookAndFeel;
using DevExpress.XtraEditors;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Security.Authentication;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>
    /// Settings form for NSO order reception. It depends on the DataModule passed in, for both the
    /// configuration values it reads and the tables it writes.
    /// </summary>
    public class ConfigNSO : DevExpress.XtraEditors.XtraForm
    {
        #region Private property
        /// <summary>
        /// Source of ConfigData and of the two configuration tables. It can be null, because the
        /// constructor does not check it; ConfigNSO_Shown tests it before any other use and closes
        /// the form when it is null.
        /// </summary>
        private DataModule dmodule;
        private string language;
        /// <summary>
        /// When false, the next incomplete-data call to btEMailDownlPathNSO_Click shows no error
        /// and sets the flag back to true. ConfigNSO_Shown clears it before its own call to that
        /// handler, so opening the form with empty IMAP fields shows no message.
        /// </summary>
        private bool ShowMessageReadIMAPFolders = true;
        #endregion

        #region Constructor
        /// <summary>
        /// Stores the data module and selects the PEC tab. The configuration is not loaded here;
        /// that is left to the Shown event.
        /// </summary>
        public ConfigNSO(DataModule dataModule)
        {
            // Set before InitializeComponent so that the editors it creates pick up this default
            // font.
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new Font("Tahoma", 8.25F);
            InitializeComponent();

            dmodule = dataModule;

            DPSLogger.AttachToLogger(); // attacco il logger all'applicazione

            // Matches radio index 0, the PEC mode, which is also the designer default for the
            // radio group.
            xtraTabControl1.SelectedTabPage = xtraTabPECNSO;
        }
        #endregion       

        #region Private methods
        private void ConfigNSO_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Runs however the form closes (Cancel, Save or an error in Shown), so the handle is
            // always passed on to MainDll.
            MainDll.CloseWindowsForm(this.Handle);
        }

        /// <summary>
        /// Keeps the tab control in step with the mode: index 0 is PEC, 1 the generic hub, 2 Var
        /// Hub, and these match the radio item values set in the designer. Only the chosen page is
        /// enabled and selected. Any other index, such as -1 for no selection, falls back to PEC.
        /// The handler also fires when code sets SelectedIndex or EditValue, so ConfigNSO_Shown
        /// relies on it to switch tabs.
        /// </summary>
        private void rgNSOReceiveType_SelectedIndexChanged(object sender, EventArgs e)
        {
            switch (rgNSOReceiveType.SelectedIndex)
            { 
                // PEC
                case 0:
                    xtraTabPECNSO.PageEnabled = true;
                    xTabVarHub.PageEnabled = false;
                    xTabGenericHUB.PageEnabled = false;
                    xtraTabControl1.SelectedTabPage = xtraTabPECNSO;
                    break;
                // HUB GENERICO
                case 1:
                    xtraTabPECNSO.PageEnabled = false;
                    xTabVarHub.PageEnabled = false;
                    xTabGenericHUB.PageEnabled = true;
                    xtraTabControl1.SelectedTabPage = xTabGenericHUB;
                    break;
                // VAR HUB
                case 2:
                    xtraTabPECNSO.PageEnabled = false;
                    xTabVarHub.PageEnabled = true;
                    xTabGenericHUB.PageEnabled = false;
                    xtraTabControl1.SelectedTabPage = xTabVarHub;
                    break;
                default:
                    xtraTabPECNSO.PageEnabled = true;
                    xTabVarHub.PageEnabled = false;
                    xTabGenericHUB.PageEnabled = false;
                    xtraTabControl1.SelectedTabPage = xtraTabPECNSO;
                    break;

          }  
        }

        private void DoSetCfgData()
        {
        }

        /// <summary>
        /// Loads the configuration into the controls in two passes. The first pass resets every
        /// control to a fixed default. The second overwrites the defaults from dmodule.ConfigData,
        /// and for each section picks the dedicated NSO values or the shared values according to
        /// that section's flag. Setting the Checked properties fires the CheckedChanged handlers,
        /// which enable or disable the dependent fields.
        /// </summary>
        private void ConfigNSO_Shown(object sender, EventArgs e)
        {
            // Must run first: the CheckedChanged handler of cbUseFEFRcfgDataVH reads
            // dmodule.ConfigData when it fires during the loading below.
            if (dmodule == null)
            {
                WinControl.DPErrorMessage("Connessione database non configurata o non eseguita", "Fattura Elettronica Pro");
                this.Close();
                return;
            }

            // Any exception while reading the configuration is logged and shown, and the form then
            // closes instead of staying half filled.
            try
            {
                // Impostazione inziale dei controlli
                // Setting iniziale
                defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
                // Replaced below only when UiLanguage, trimmed and lower-cased, is "italiano" or
                // "english"; any other value leaves "it".
                language = "it";

                // Fires rgNSOReceiveType_SelectedIndexChanged, so the PEC tab is active until the
                // stored mode is applied below.
                rgNSOReceiveType.EditValue = 0;

                // Sezione PEC
                cbUseMailServerFEFR.Checked = true;
                edImapNSO.Text = "";
                edImapPortNSO.Value = 993;
                cbDelMsgSrvNSO.Checked = false;
                // Index 2 of the protocol list set in the designer is "SSL2", after "Default" and
                // "Nessuno".
                cbProtocolNSO.SelectedIndex = 2;
                cbUsePECUserFEFR.Checked = true;
                edMailUserNSO.Text = "";
                edMailPwdNSO.Text = "";
                edMailAddrNSO.Text = "";
                cbEMailPathDownlNSO.SelectedIndex = -1;
                //// Sezione Var Hub
                cbUseFEFRcfgDataVH.Checked = true;
                btPathVHReceivedNSO.Text = "";
                edIPServiceVARHUB.Text = "";
                // Default service port; it matches the designer default for this spin editor.
                edPortaServizioVARHUB.Value = 9229;

                // Sezione HUB generico
                cbUseHUBcfgDataFEFR.Checked = false;
                btHUBReceivedNSO.Text = "";

                // The folder-path editors suggest existing file-system directories as the user
                // types.
                btPathVHReceivedNSO.MaskBox.AutoCompleteSource = AutoCompleteSource.FileSystemDirectories;
                btPathVHReceivedNSO.MaskBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend;

                btHUBReceivedNSO.MaskBox.AutoCompleteSource = AutoCompleteSource.FileSystemDirectories;
                btHUBReceivedNSO.MaskBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend;

                xtraTabControl1.SelectedTabPage = xtraTabPECNSO;
                // Layout stays suspended while the stored values go in; both the success path and
                // the catch block call ResumeLayout.
                this.SuspendLayout();

                defaultLookAndFeel1.LookAndFeel.SkinName = dmodule.ConfigData.SkinName;

                // Throws if UiLanguage is null; the catch below then closes the form.
                if (dmodule.ConfigData.UiLanguage.ToLower().Trim().Equals("italiano"))
                {
                    language = "it";
                }
                else if (dmodule.ConfigData.UiLanguage.ToLower().Trim().Equals("english"))
                {
                    language = "en";
                }

                cbAbilitaConfermaNSO.Checked = dmodule.ConfigData.NSOEnableToElaborate;

                /********** Imposto campi per Var Hub **********/
                if (dmodule.ConfigData.NSOUseVarHub)
                {
                    rgNSOReceiveType.SelectedIndex = 2;
                }
                
                // Utilizza dati di invio/ricezione (VarHub interno)
                cbUseFEFRcfgDataVH.Checked = dmodule.ConfigData.NSOVARHUBuseFRcfg;

                // Se non utilizzo i dati di invio/ricezione allora cariso la configurazione dedicata per NSO
                if (!cbUseFEFRcfgDataVH.Checked)
                {
                    // Dedicated mode: the NSO download path is used whether or not the shared Var
                    // Hub service is on.
                    btPathVHReceivedNSO.Text = dmodule.ConfigData.NSOVARHUBdownlPath;                        

                    // Se non utilizzo il servizio VarHub caricat il valore comunque ma visualizzalo disabilitato
                    if (!dmodule.ConfigData.UseVARHUB)
                    {
                        edIPServiceVARHUB.Text = dmodule.ConfigData.NSOVARHUBSrvDedicato;
                        edPortaServizioVARHUB.Value = dmodule.ConfigData.NSOVARHUBSrvPort;
                    }
                    else
                    {
                        edIPServiceVARHUB.Text = dmodule.ConfigData.VARHUBSrvDedicato;
                        edPortaServizioVARHUB.Value = dmodule.ConfigData.VARHUBSrvPort;
                        edIPServiceVARHUB.Enabled = false;
                        edPortaServizioVARHUB.Enabled = false;
                    }
                }
                else
                {
                    // Shared mode: the path comes from the shared notification folder setting, and
                    // the service address and port from the shared server.
                    btPathVHReceivedNSO.Text = dmodule.ConfigData.VARHUBFrNotifSdiPath;
                    edIPServiceVARHUB.Text = dmodule.ConfigData.VARHUBSrvDedicato;
                    edPortaServizioVARHUB.Value = dmodule.ConfigData.VARHUBSrvPort;
                }

                 /********** Imposto campi per HUB generico **********/
                if (dmodule.ConfigData.NSOUseGenericHUB)
                {
                    // Overrides the index 2 chosen above when both hub flags are set.
                    rgNSOReceiveType.SelectedIndex = 1;
                }

                // Utilizza dati di invio/ricezione (HUB generico)
                cbUseHUBcfgDataFEFR.Checked = dmodule.ConfigData.NSOGenericHUBuseFRcfg;
                // Se non utilizzo i dati di invio/ricezione allora cariso la configurazione dedicata per NSO
                if (!cbUseHUBcfgDataFEFR.Checked)
                {
                    // Only the download path differs between dedicated and shared mode for the
                    // generic hub.
                    btHUBReceivedNSO.Text = dmodule.ConfigData.NSOGenericHUBdownlPath;
                }
                else
                {
                    btHUBReceivedNSO.Text = dmodule.ConfigData.GenericHUBFrNotifPath;
                }

                 /********** Imposto campi per PEC **********/
                // Utilizza dati di invio/ricezione PEC
                cbUseMailServerFEFR.Checked = dmodule.ConfigData.NSOuseImapFRCfg;
                // Se non utilizzo i dati di invio/ricezione allora cariso la configurazione dedicata per NSO
                if (!cbUseMailServerFEFR.Checked)
                {
                    
                    edImapNSO.Text = dmodule.ConfigData.NSOImapSrv;
                    edImapPortNSO.Value = dmodule.ConfigData.NSOImapPort;
                    // The flag is stored as "S" or "N"; any other value, including lower case,
                    // leaves the box unchecked.
                    cbDelMsgSrvNSO.Checked = (dmodule.ConfigData.NSODelMsg.Equals("S")) ? true : false;

                    // An empty stored protocol falls back to index 2 ("SSL2"). A non-empty one is
                    // looked up by exact text, so a value missing from the list gives -1 and
                    // clears the selection.
                    if (string.IsNullOrEmpty(dmodule.ConfigData.NSOProtocolSrv))
                    {
                        cbProtocolNSO.SelectedIndex = 2;
                    }
                    else 
                    {
                        cbProtocolNSO.SelectedIndex = cbProtocolNSO.Properties.Items.IndexOf(dmodule.ConfigData.NSOProtocolSrv);
                    }
                }
                else
                {
                    // Shared PEC server: the values come from the first mail server settings of
                    // the invoice configuration.
                    edImapNSO.Text = dmodule.ConfigData.ImapSrv1;
                    edImapPortNSO.Value = dmodule.ConfigData.ImapPort1;
                    cbDelMsgSrvNSO.Checked = (dmodule.ConfigData.DelMsg1.Equals("S")) ? true : false;
                    if (string.IsNullOrEmpty(dmodule.ConfigData.ProtocolSrv1))
                    {
                        cbProtocolNSO.SelectedIndex = 2;
                    }
                    else
                    {
                        cbProtocolNSO.SelectedIndex = cbProtocolNSO.Properties.Items.IndexOf(dmodule.ConfigData.ProtocolSrv1);
                    }
                }
                // Utilizza dati di invio/ricezione PEC
                cbUsePECUserFEFR.Checked = dmodule.ConfigData.NSOuseFRaccountData;
                // Se non utilizzo i dati di invio/ricezione allora cariso la configurazione dedicata per NSO
                if (!cbUsePECUserFEFR.Checked)
                {
                    edMailUserNSO.Text = dmodule.ConfigData.NSOSrvUser;
                    edMailPwdNSO.Text = dmodule.ConfigData.NSOSrvPwd;
                    edMailAddrNSO.Text = dmodule.ConfigData.NSOMailFrom;
                }
                else
                {
                    edMailUserNSO.Text = dmodule.ConfigData.SrvUser1;
                    edMailPwdNSO.Text = dmodule.ConfigData.SrvPwd1;
                    edMailAddrNSO.Text = dmodule.ConfigData.MailFrom1;
                }

                // Silences the incomplete-data message for the automatic folder read below.
                ShowMessageReadIMAPFolders = false;
                // Connetto al server IMAP e mi logo per leggere le directories di casella
                if (rgNSOReceiveType.SelectedIndex == 0)
                {
                    // Calls the button handler directly, so the folder list is filled from the
                    // values just loaded. Server, user and password must be non-empty for it to
                    // connect.
                    btEMailDownlPathNSO_Click(btEMailDownlPathNSO, EventArgs.Empty);
                    bool bput = false;
                    // Folder choice order: the NSO folder name, then the shared folder name, and
                    // only when both are empty an inbox entry. A stored name not found in the list
                    // gives index -1, not an inbox fallback.
                    if (string.IsNullOrEmpty(dmodule.ConfigData.NSOImapFolderName))
                    {
                        if (string.IsNullOrEmpty(dmodule.ConfigData.Imap1FolderName))
                        {
                            bput = true;
                        }
                        else
                        {
                            cbEMailPathDownlNSO.SelectedIndex = cbEMailPathDownlNSO.Properties.Items.IndexOf(dmodule.ConfigData.Imap1FolderName);
                        }
                    }
                    else
                    {
                        cbEMailPathDownlNSO.SelectedIndex = cbEMailPathDownlNSO.Properties.Items.IndexOf(dmodule.ConfigData.NSOImapFolderName);
                    }
                    // Tries the exact casings "INBOX", "inbox" and "Inbox" in that order; the
                    // first one present in the list is selected.
                    if (bput)
                    {                         
                        if (cbEMailPathDownlNSO.Properties.Items.IndexOf("INBOX") >= 0)
                        {
                            cbEMailPathDownlNSO.SelectedIndex = cbEMailPathDownlNSO.Properties.Items.IndexOf("INBOX");
                        }
                        else if (cbEMailPathDownlNSO.Properties.Items.IndexOf("inbox") >= 0)
                        {
                            cbEMailPathDownlNSO.SelectedIndex = cbEMailPathDownlNSO.Properties.Items.IndexOf("inbox");
                        }
                        else if (cbEMailPathDownlNSO.Properties.Items.IndexOf("Inbox") >= 0)
                        {
                            cbEMailPathDownlNSO.SelectedIndex = cbEMailPathDownlNSO.Properties.Items.IndexOf("Inbox");
                        }
                        else
                        {
                            cbEMailPathDownlNSO.SelectedIndex = -1;
                        }
                    }
                }

                this.ResumeLayout();
            }
            catch (Exception ex)
            {
                // Both the log and the dialog carry only ex.Message, so the stack trace is not
                // recorded.
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione lettura configurazione : " + ex.Message);
                // Keeps the Suspend/Resume pair balanced when an exception leaves the try block
                // early.
                this.ResumeLayout();
                WinControl.DPErrorMessage("Eccezione lettura configurazione : " + ex.Message, "Fattura Elettronica Pro");
                this.Close();
            }
        }

        /// <summary>
        /// Connects to the IMAP server with the values in the PEC fields and replaces the folder
        /// combo's items with the folder names found. It runs when the user clicks the button and
        /// once from ConfigNSO_Shown. Incomplete data shows an error unless
        /// ShowMessageReadIMAPFolders has muted it. A failed connection is reported through
        /// imapServer1_OnError.
        /// </summary>
        private void btEMailDownlPathNSO_Click(object sender, EventArgs e)
        {
            // All four conditions are needed: server, user and password non-empty, and a port
            // greater than zero. The address field is not checked here.
            if (!(string.IsNullOrEmpty(edImapNSO.Text)) && !(string.IsNullOrEmpty(edMailUserNSO.Text)) && !(string.IsNullOrEmpty(edMailPwdNSO.Text)) && Convert.ToInt32(edImapPortNSO.Value) > 0)
            {
                // Drops any earlier session so each call starts a new connection with the current
                // values.
                if (imapServer1.IsConnected)
                {
                    imapServer1.DisConnect();
                }
                // Maps the protocol combo text, upper-cased and trimmed, to SslProtocols. For
                // example, "TLS12" becomes SslProtocols.Tls12. Text that matches no case, such as
                // an empty value, ends in the default branch as Ssl2.
                SslProtocols prot = SslProtocols.Ssl2;
                // il protocollo mostrato (quello del server in uso, che OK salva)
                switch (Convert.ToString(cbProtocolNSO.EditValue).ToUpper().Trim())
                {
                    case "DEFAULT":
                        prot = SslProtocols.Default;
                        break;
                    case "NONE":
                        prot = SslProtocols.None;
                        break;
                    case "SSL2":
                        prot = SslProtocols.Ssl2;
                        break;
                    case "SSL3":
                        prot = SslProtocols.Ssl3;
                        break;
                    case "TLS":
                        prot = SslProtocols.Tls;
                        break;
                    case "TLS11":
                        prot = SslProtocols.Tls11;
                        break;
                    case "TLS12":
                        prot = SslProtocols.Tls12;
                        break;
                    default:
                        prot = SslProtocols.Ssl2;
                        break;
                }
                // A return value of 0 is treated as success; on any other value the folder list is
                // left as it was.
                if (imapServer1.Connect(edImapNSO.Text, Convert.ToInt32(edImapPortNSO.Value), edMailUserNSO.Text, edMailPwdNSO.Text, prot, false) == 0)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Server connesso");
#pragma warning disable CS0618 // Il tipo o il membro è obsoleto
                    // Lists the folders of the first personal namespace of the connected MailKit
                    // client, without subscription filtering or status items.
                    var fnamespaces = imapServer1.imapClient.GetFolders(imapServer1.imapClient.PersonalNamespaces[0], MailKit.StatusItems.None, false); 
#pragma warning restore CS0618 // Il tipo o il membro è obsoleto
                    bool inboxinserted = false;
                    cbEMailPathDownlNSO.Properties.Items.Clear();
                    cbEMailPathDownlNSO.EditValue = "";
                    // Each folder adds its short Name, not FullName. If any FullName starts with
                    // "inbox." in any casing, for example "INBOX.Ordini", an extra "Inbox" item is
                    // appended after the loop.
                    foreach (var fl in fnamespaces)
                    {
                        MailKit.MailFolder folder = (MailKit.MailFolder)fl;
                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Add folder : " + folder.Name + "(" + folder.FullName + ")");
                        if (folder.FullName.ToLower().StartsWith("inbox."))
                        {
                            inboxinserted = true;
                        }
                        cbEMailPathDownlNSO.Properties.Items.Add(folder.Name);
                    }
                    if (inboxinserted)
                    {
                        cbEMailPathDownlNSO.Properties.Items.Add("Inbox");
                    }
                    // Sets "Inbox" as the edit value even when no such item was added;
                    // ConfigNSO_Shown then sets SelectedIndex itself.
                    cbEMailPathDownlNSO.EditValue = "Inbox";
                }
                // Checked after every complete-data call, so a failed connection leaves the combo
                // enabled only if items from an earlier read remain.
                cbEMailPathDownlNSO.Enabled = (cbEMailPathDownlNSO.Properties.Items.Count) > 0;
            }
            else
            {
                if (ShowMessageReadIMAPFolders)
                {
                    WinControl.DPErrorMessage("Dati connessioni IMAP non completi od errati.", "Fattura Elettronica Pro");
                }
                else
                {
                    ShowMessageReadIMAPFolders = true;
                }
            }
        }

        /// <summary>
        /// Raised by the IMAP component when it cannot connect, both from the button and from the
        /// automatic read in ConfigNSO_Shown. The user gets a message and the log gets an error
        /// line.
        /// </summary>
        private void imapServer1_OnError(object sender, SolraLix.IMAPServer.OnErrorEventArgs e)
        {
            WinControl.DPErrorMessage("Impossibile connettersi al server IMAP : " + e.Message, "Fattura Elettronica Pro");
            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Server non connesso : " + e.Message);
        }

        /// <summary>
        /// Shared by both path editors, which the designer wires to this one handler, so the target
        /// is taken from sender. The dialog opens on the editor's current text when that is an
        /// existing directory, otherwise on the desktop. Only OK writes the chosen path back.
        /// </summary>
        private void btPathVHReceivedNSO_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            try
            {
                DevExpress.XtraEditors.ButtonEdit bt = (DevExpress.XtraEditors.ButtonEdit)sender;

                xtraFolderBrowserDialog1.UseParentFormIcon = true;
                xtraFolderBrowserDialog1.SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop);

                if (!string.IsNullOrEmpty(bt.Text) && Directory.Exists(bt.Text))
                {
                    xtraFolderBrowserDialog1.SelectedPath = bt.Text;
                }

                if (xtraFolderBrowserDialog1.ShowDialog() == DialogResult.OK)
                {
                    bt.Text = xtraFolderBrowserDialog1.SelectedPath;
                }
            }
            catch (Exception ex)
            {
                WinControl.DPErrorMessage("Impossibile aprire la finestra di selezione percorso : " + ex.Message, "Fattura Elettronica Pro");
            }
        }

        /// <summary>
        /// Also shared by both path editors. Ctrl+K copies the selected text and Ctrl+H pastes into
        /// the editor; both set Handled so the key goes no further. Every other key is passed on
        /// unchanged.
        /// </summary>
        private void btPathVHReceivedNSO_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Control && e.KeyValue == (int)Keys.K)
            {
                // SetText refuses an empty text, so nothing selected copies nothing
                if (!string.IsNullOrEmpty((sender as DevExpress.XtraEditors.TextEdit).SelectedText))
                    Clipboard.SetText((sender as DevExpress.XtraEditors.TextEdit).SelectedText);
                e.Handled = true;
            }
            else if (e.Control && e.KeyValue == (int)Keys.H)
            {
                (sender as DevExpress.XtraEditors.TextEdit).Paste();
                e.Handled = true;
            }
            else
            {
                e.Handled = false;
            }
        }

        /// <summary>
        /// When the shared hub data is used, the dedicated path cannot be edited.
        /// </summary>
        private void cbUseHUBcfgDataFEFR_CheckedChanged(object sender, EventArgs e)
        {
            btHUBReceivedNSO.Enabled = !cbUseHUBcfgDataFEFR.Checked;
        }

        /// <summary>
        /// With the shared data box checked, the path and service fields are disabled. With it
        /// unchecked, the path is enabled. The service address and port become editable only if the
        /// shared Var Hub service is off. When it is on they are refilled from the shared server
        /// values and stay locked.
        /// </summary>
        private void cbUseFEFRcfgDataVH_CheckedChanged(object sender, EventArgs e)
        {
            btPathVHReceivedNSO.Enabled = !cbUseFEFRcfgDataVH.Checked;
            if (!cbUseFEFRcfgDataVH.Checked)
            {
                // Se non utilizzo il servizio VarHub caricat il valore comunque ma visualizzalo disabilitato
                if (dmodule.ConfigData.UseVARHUB)
                {
                    edIPServiceVARHUB.Text = dmodule.ConfigData.VARHUBSrvDedicato;
                    edPortaServizioVARHUB.Value = dmodule.ConfigData.VARHUBSrvPort;
                    edIPServiceVARHUB.Enabled = false;
                    edPortaServizioVARHUB.Enabled = false;
                }
                else
                {
                    edIPServiceVARHUB.Enabled = !cbUseFEFRcfgDataVH.Checked;
                    edPortaServizioVARHUB.Enabled = !cbUseFEFRcfgDataVH.Checked;                    
                }
            }
            else
            {
                edIPServiceVARHUB.Enabled = !cbUseFEFRcfgDataVH.Checked;
                edPortaServizioVARHUB.Enabled = !cbUseFEFRcfgDataVH.Checked;
            }
        }

        /// <summary>
        /// Locks the four dedicated server fields while the shared mail server box is checked; the
        /// account fields are governed by cbUsePECUserFEFR instead.
        /// </summary>
        private void cbUseMailServerFEFR_CheckedChanged(object sender, EventArgs e)
        {
            edImapNSO.Enabled = !cbUseMailServerFEFR.Checked;
            edImapPortNSO.Enabled = !cbUseMailServerFEFR.Checked;
            cbDelMsgSrvNSO.Enabled = !cbUseMailServerFEFR.Checked;
            cbProtocolNSO.Enabled = !cbUseMailServerFEFR.Checked;
        }

        /// <summary>
        /// Locks the user, password and address fields while the shared account box is checked.
        /// </summary>
        private void cbUsePECUserFEFR_CheckedChanged(object sender, EventArgs e)
        {
            edMailUserNSO.Enabled = !cbUsePECUserFEFR.Checked;
            edMailPwdNSO.Enabled = !cbUsePECUserFEFR.Checked;
            edMailAddrNSO.Enabled = !cbUsePECUserFEFR.Checked;
        }
        #endregion

        #region Bottoni
        /// <summary>
        /// Closes only when the user answers Yes; nothing is written, and ConfigNSO_FormClosed
        /// still runs.
        /// </summary>
        private void btCancel_Click(object sender, EventArgs e)
        {
            if (WinControl.DPAskMessage("Attenzione : eventuali dati non salvati andranno persi. Proseguire?", "Fattura Elettronica Pro") == DialogResult.Yes)
            {
                this.Close();
            }
        }
        /// <summary>
        ///  Salva in tabella i dati leti dalla form
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btOK_Click(object sender, EventArgs e)
        {
            // Set by any failed insert or update. Once true, UpdateRecord skips all further
            // updates, and the final commit block does not run.
            bool iserror = false;
            string errMessage = "";
            // Verifico se ci sono tutti i dati necassari per effettuare il download
            if (rgNSOReceiveType.SelectedIndex == 0)
            {
                // Verifico se ci sono tutti i dati necassari per effettuare il download
                errMessage = "";
                if (!cbUseMailServerFEFR.Checked)
                {
                    if (string.IsNullOrEmpty(edImapNSO.Text))
                    {
                        errMessage = "Nome server IMAP non impostato";
                    }
                    // These account checks sit inside the server check, so they run only when both
                    // shared boxes are unchecked.
                    if (!cbUsePECUserFEFR.Checked)
                    {
                        if (string.IsNullOrEmpty(errMessage) && string.IsNullOrEmpty(edMailUserNSO.Text))
                        {
                            errMessage = "Utente per la connessione non impostato";
                        }
                        if (string.IsNullOrEmpty(errMessage) && string.IsNullOrEmpty(edMailPwdNSO.Text))
                        {
                            errMessage = "Password per la connessione non impostata";
                        }
                        if (string.IsNullOrEmpty(errMessage) && string.IsNullOrEmpty(edMailAddrNSO.Text))
                        {
                            errMessage = "Indirizzo email non impostato";
                        }
                    }
                }
                if (!string.IsNullOrEmpty(errMessage))
                {
                    WinControl.DPErrorMessage(errMessage, "Fattura Elettronica Pro");

                    return;
                }
            }
            else if (rgNSOReceiveType.SelectedIndex == 2)
            {
                // Verifico i dati di configurazione Var Hub
                errMessage = "";
                if (!cbUseFEFRcfgDataVH.Checked)
                {                    
                    // The dedicated path must pass CheckValidPath, and the service address must be
                    // non-empty. The port is not checked here.
                    if (!CheckValidPath(btPathVHReceivedNSO.Text.Trim()))
                    {
                        errMessage = "Il percorso di deposito degli ordini NSO non è stato inserito o non è valido.";
                    }
                    if (string.IsNullOrEmpty(errMessage) && string.IsNullOrEmpty(edIPServiceVARHUB.Text))
                    {
                        errMessage = "Indirizzo/nome del servizio di gestione pacchetti Var Hub non valido o non indicato.";
                    }

                    if (!string.IsNullOrEmpty(errMessage))
                    {
                        WinControl.DPErrorMessage(errMessage, "Fattura Elettronica Pro");
                        return;
                    }
                }
            }
            else if (rgNSOReceiveType.SelectedIndex == 1)
            {
                // Verifico i dati di configurazione HUB generico
                errMessage = "";
                if (!cbUseHUBcfgDataFEFR.Checked)
                {
                    if (!CheckValidPath(btHUBReceivedNSO.Text.Trim()))
                    {
                        errMessage = "Il percorso di deposito degli ordini NSO non è stato inserito o non è valido.";
                    }
                    if (!string.IsNullOrEmpty(errMessage))
                    {
                        WinControl.DPErrorMessage(errMessage, "Fattura Elettronica Pro");
                        return;
                    }
                }
            }

            CDataCursor cur = null;
            // A single transaction is opened on the PEC table's connection and passed to every
            // select, insert and update on both tables. A failure in one part rolls back all
            // writes made so far.
            IDbTransaction trans = dmodule.dbTablePECCfg.dbConnection.StartTransaction();
            
            // Sezione generale
            if (rgNSOReceiveType.SelectedIndex == 0)
            {
                // Reads the configuration records inside the transaction. cur.retList is then
                // searched by CODICE to choose between inserting a record and updating it.
                cur = dmodule.dbTableCfg.Select2(null, null, true, trans);

                // Abilitazione ricezione NSO tramite VAR-HUB abilitato a false
                if (dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                    new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGNSOENABLEVARHUB, cur.retList)))
                {
                    UpdateRecord(DataModule.CFGNSOENABLEVARHUB, "NDATA", 0, ref iserror, trans);
                }
                // Abilitazione ricezione NSO tramite HUB generico abilitato a false
                if (dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                    new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGNSOENABLEGENERICHUB, cur.retList)))
                {
                    UpdateRecord(DataModule.CFGNSOENABLEGENERICHUB, "NDATA", 0, ref iserror, trans);
                }
                // Abilitazione gestione conferma validità NSO
                if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                    new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGNSOENABLECHECKSTATUS, cur.retList)))
                {
                    // InsertCfgRec takes the code, a description, the numeric value and the
                    // transaction. Any non-zero return is treated as failure.
                    if (dmodule.InsertCfgRec(DataModule.CFGNSOENABLECHECKSTATUS, "Abilita gestione conferma validità NSO", (cbAbilitaConfermaNSO.Checked) ? 1 : 0, trans) != 0)
                    {
                        iserror = true;
                    }
                }
                else
                {
                    UpdateRecord(DataModule.CFGNSOENABLECHECKSTATUS, "NDATA", (cbAbilitaConfermaNSO.Checked) ? 1 : 0, ref iserror, trans);
                }

                // The error text comes from the PEC table's last SQL error, even when the failing
                // call was on the configuration table. After the rollback the form stays open.
                if (iserror)
                {
                    WinControl.DPErrorMessage("Errore salvataggio dati configurazione PEC : " + dmodule.dbTablePECCfg.GetLastSqlError(), "Fattura Elettronica Pro");
                    dmodule.dbTablePECCfg.dbConnection.DoRollBack(ref trans);
                    return;
                }

                // Sezione di configurazione
                cur = dmodule.dbTablePECCfg.Select2(null, null, true, trans);
                bool bIsEOF = false;
                if (cur != null)
                {
                    bIsEOF = cur.Eof;
                }

                // IDN is read from the cursor's current item only when a row exists; -1 marks the
                // insert case and is never used for an update.
                int idn = (!bIsEOF) ? Convert.ToInt32(cur.GetCurrentItem().GetFieldValue("IDN", false)) : -1;

                // Starts the field set from empty before the values below are assigned, for either
                // Insert or Update.
                dmodule.dbTablePECCfg.ClearAllFieldsValue();

                dmodule.dbTablePECCfg.SetFieldValue("NSOUSEFRSRV", (cbUseMailServerFEFR.Checked) ? "S" : "N");
                // Se non utilizzo i dati di invio/ricezione allora caricso la configurazione dedicata per NSO
                if (!cbUseMailServerFEFR.Checked)
                {
                    dmodule.dbTablePECCfg.SetFieldValue("NSOIMAPSRV", edImapNSO.Text);
                    dmodule.dbTablePECCfg.SetFieldValue("NSOIMAPPORT", edImapPortNSO.Value);

                    // With no protocol selected, "SSL2" is stored, the same fallback
                    // ConfigNSO_Shown uses when the stored value is empty.
                    if (cbProtocolNSO.SelectedIndex >= 0)
                    {
                        dmodule.dbTablePECCfg.SetFieldValue("NSOPROTOCOL", cbProtocolNSO.Properties.Items[cbProtocolNSO.SelectedIndex].ToString());
                    }
                    else
                    {
                        dmodule.dbTablePECCfg.SetFieldValue("NSOPROTOCOL", "SSL2");
                    }
                    dmodule.dbTablePECCfg.SetFieldValue("NSODELMSG", (cbDelMsgSrvNSO.Checked) ? "S" : "N");

                    dmodule.dbTablePECCfg.SetFieldValue("NSOSRVUSER", edMailUserNSO.Text);
                    dmodule.dbTablePECCfg.SetFieldValue("NSOPWDUSER", edMailPwdNSO.Text);
                    dmodule.dbTablePECCfg.SetFieldValue("NSOEMAILUSR", edMailAddrNSO.Text);
                }
                else
                {
                    // With the shared server in use, the dedicated fields are reset to fixed
                    // defaults: empty server, port 993, "SSL2", no deletion and an empty account.
                    dmodule.dbTablePECCfg.SetFieldValue("NSOIMAPSRV", "");
                    dmodule.dbTablePECCfg.SetFieldValue("NSOIMAPPORT", 993);
                    dmodule.dbTablePECCfg.SetFieldValue("NSOPROTOCOL", "SSL2");
                    dmodule.dbTablePECCfg.SetFieldValue("NSODELMSG", "N");

                    dmodule.dbTablePECCfg.SetFieldValue("NSOSRVUSER", "");
                    dmodule.dbTablePECCfg.SetFieldValue("NSOPWDUSER", "");
                    dmodule.dbTablePECCfg.SetFieldValue("NSOEMAILUSR", "");
                }
                // Cartella di download imap
                dmodule.dbTablePECCfg.SetFieldValue("NSOUSEFRACCOUNT", (cbUsePECUserFEFR.Checked) ? "S" : "N");
                // With no folder selected, "INBOX" is stored.
                if (cbEMailPathDownlNSO.SelectedIndex >= 0)
                {
                    dmodule.dbTablePECCfg.SetFieldValue("NSOMAILFOLDER", cbEMailPathDownlNSO.Properties.Items[cbEMailPathDownlNSO.SelectedIndex].ToString());
                }
                else
                {
                    dmodule.dbTablePECCfg.SetFieldValue("NSOMAILFOLDER", "INBOX");
                }
                dmodule.dbTablePECCfg.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                // Stores the date as a four-digit year followed by a two-digit month and day, with
                // no separators.
                dmodule.dbTablePECCfg.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));

                // Any exception from Insert or Update is caught here: it marks the error, shows it
                // and rolls back. Without the catch the transaction would be left open.
                try
                {
                    if (bIsEOF)
                    {
                        iserror = (dmodule.dbTablePECCfg.Insert(trans) != 0);
                    }
                    else
                    {
                        iserror = (dmodule.dbTablePECCfg.Update(String.Format("IDN = {0}", idn), trans) != 0);
                    }
                    if (iserror)
                    {
                        WinControl.DPErrorMessage("Errore salvataggio dati configurazione PEC : " + dmodule.dbTablePECCfg.GetLastSqlError(), "Fattura Elettronica Pro");
                        dmodule.dbTablePECCfg.dbConnection.DoRollBack(ref trans);
                    }
                }
                catch (Exception ex)
                {
                    iserror = true;
                    WinControl.DPErrorMessage("Errore salvataggio dati configurazione PEC : " + ex.Message, "Fattura Elettronica Pro");
                    dmodule.dbTablePECCfg.dbConnection.DoRollBack(ref trans);
                }
            }
            else if (rgNSOReceiveType.SelectedIndex == 2)
            {
                // Sezione di configurazione
                cur = dmodule.dbTableCfg.Select2(null, null, true, trans);

                // Abilitazione ricezione NSO tramite HUB generico a false
                if (dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                    new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGNSOENABLEGENERICHUB, cur.retList)))
                {
                    UpdateRecord(DataModule.CFGNSOENABLEGENERICHUB, "NDATA", 0, ref iserror, trans);
                }

                // Abilitazione ricezione NSO tramite VAR-HUB
                if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                    new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGNSOENABLEVARHUB, cur.retList)))
                {
                    if (dmodule.InsertCfgRec(DataModule.CFGNSOENABLEVARHUB, "Utilizza Var Hub per ricezione NSO", 1, trans) != 0)
                    {
                        iserror = true;
                    }
                }
                else
                {
                    UpdateRecord(DataModule.CFGNSOENABLEVARHUB, "NDATA", 1, ref iserror, trans);
                }
                // Abilita utilizzo dati FEFR per Var Hub
                if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                    new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGNSOENABLEUSEVARHUBFRDATA, cur.retList)))
                {
                    if (dmodule.InsertCfgRec(DataModule.CFGNSOENABLEUSEVARHUBFRDATA, "Utilizza dati conf. Var Hub invio/ricezione docum.", (cbUseFEFRcfgDataVH.Checked) ? 1 : 0, trans) != 0)
                    {
                        iserror = true;
                    }
                }
                else
                {
                    UpdateRecord(DataModule.CFGNSOENABLEUSEVARHUBFRDATA, "NDATA", (cbUseFEFRcfgDataVH.Checked) ? 1 : 0, ref iserror, trans);
                }
                if (!cbUseFEFRcfgDataVH.Checked)
                {
                    // Percorso di dowload NSO
                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGNSOVARHUBDWNLFOLDER, cur.retList)))
                    {
                        // For path records the path text is passed in the argument the other calls
                        // use for a description, with 0 as the number. Updates write it into SDATA
                        // instead of NDATA.
                        if (dmodule.InsertCfgRec(DataModule.CFGNSOVARHUBDWNLFOLDER, btPathVHReceivedNSO.Text, 0, trans) != 0)
                        {
                            iserror = true;
                        }
                    }
                    else
                    {
                        UpdateRecord(DataModule.CFGNSOVARHUBDWNLFOLDER, "SDATA", btPathVHReceivedNSO.Text, ref iserror, trans);
                    }

                    // Dati di configuazione VH per NSO
                    if (!dmodule.ConfigData.UseVARHUB)
                    {
                        if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                            new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGNSOVARHUBSRVIP, cur.retList)))
                        {
                            if (dmodule.InsertCfgRec(DataModule.CFGNSOVARHUBSRVIP, edIPServiceVARHUB.Text, 0, trans) != 0)
                            {
                                iserror = true;
                            }
                        }
                        else
                        {
                            UpdateRecord(DataModule.CFGNSOVARHUBSRVIP, "SDATA", edIPServiceVARHUB.Text, ref iserror, trans);
                        }
                        if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                            new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGNSOVARHUBSRVPORT, cur.retList)))
                        {
                            // The spin editor's decimal value is converted to int for the numeric
                            // field.
                            if (dmodule.InsertCfgRec(DataModule.CFGNSOVARHUBSRVPORT, "Porta comunicazione DPSHubSvc per NSO", Convert.ToInt32(edPortaServizioVARHUB.Value), trans) != 0)
                            {
                                iserror = true;
                            }
                        }
                        else
                        {
                            UpdateRecord(DataModule.CFGNSOVARHUBSRVPORT, "NDATA", Convert.ToInt32(edPortaServizioVARHUB.Value), ref iserror, trans);
                        }
                    }
                }

                if (iserror)
                {
                    WinControl.DPErrorMessage("Errore salvataggio dati configurazione Var Hub : " + dmodule.dbTablePECCfg.GetLastSqlError(), "Fattura Elettronica Pro");
                    dmodule.dbTablePECCfg.dbConnection.DoRollBack(ref trans);
                }
            }
            else if (rgNSOReceiveType.SelectedIndex == 1)
            {
                // Sezione di configurazione
                cur = dmodule.dbTableCfg.Select2(null, null, true, trans);

                // Abilitazione ricezione NSO tramite VAR-HUB a false
                if (dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                    new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGNSOENABLEVARHUB, cur.retList)))
                {
                    UpdateRecord(DataModule.CFGNSOENABLEVARHUB, "NDATA", 0, ref iserror, trans);
                }

                // Abilitazione ricezione NSO tramite HUB generico
                if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                    new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGNSOENABLEGENERICHUB, cur.retList)))
                {
                    if (dmodule.InsertCfgRec(DataModule.CFGNSOENABLEGENERICHUB, "Utilizza HUB generico per ricezione NSO", 1, trans) != 0)
                    {
                        iserror = true;
                    }
                }
                else
                {
                    UpdateRecord(DataModule.CFGNSOENABLEGENERICHUB, "NDATA", 1, ref iserror, trans);
                }
                // Abilita utilizzo dati FEFR per HUB generico
                if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                    new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGNSOENABLEUSEHUBFRDATA, cur.retList)))
                {
                    if (dmodule.InsertCfgRec(DataModule.CFGNSOENABLEUSEHUBFRDATA, "Utilizza dati conf. Var Hub invio/ricezione docum.", (cbUseHUBcfgDataFEFR.Checked) ? 1 : 0, trans) != 0)
                    {
                        iserror = true;
                    }
                }
                else
                {
                    UpdateRecord(DataModule.CFGNSOENABLEUSEHUBFRDATA, "NDATA", (cbUseHUBcfgDataFEFR.Checked) ? 1 : 0, ref iserror, trans);
                }
                if (!cbUseHUBcfgDataFEFR.Checked)
                {
                    // Percorso di dowload NSO
                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGNSOPATHGENERICHUB, cur.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGNSOPATHGENERICHUB, btHUBReceivedNSO.Text, 0, trans) != 0)
                        {
                            iserror = true;
                        }
                    }
                    else
                    {
                        UpdateRecord(DataModule.CFGNSOPATHGENERICHUB, "SDATA", btHUBReceivedNSO.Text, ref iserror, trans);
                    }
                }

                if (iserror)
                {
                    WinControl.DPErrorMessage("Errore salvataggio dati configurazione HUB generico : " + dmodule.dbTablePECCfg.GetLastSqlError(), "Fattura Elettronica Pro");
                    dmodule.dbTablePECCfg.dbConnection.DoRollBack(ref trans);
                }
            }

            // Reached after the chosen branch. On success the confirmation is shown, the
            // transaction is committed, and the in-memory configuration is brought in line so the
            // rest of the program sees the new values without reading them again. After a rollback
            // the form stays open.
            if (!iserror)
            {
                WinControl.DPMessage("Dati salvati con successo", "Fattura Elettronica Pro");
                dmodule.dbTablePECCfg.dbConnection.DoCommit(ref trans);
                // Caricamento dei dati letti da database
                dmodule.ConfigData.NSOUseVarHub = (rgNSOReceiveType.SelectedIndex == 2);
                dmodule.ConfigData.NSOUseGenericHUB = (rgNSOReceiveType.SelectedIndex == 1);

                // Sezione PEC
                dmodule.ConfigData.NSOuseImapFRCfg = cbUseMailServerFEFR.Checked;
                // Se non utilizzo i dati di invio/ricezione allora caricso la configurazione dedicata per NSO
                if (!cbUseMailServerFEFR.Checked)
                {
                    dmodule.ConfigData.NSOImapSrv = edImapNSO.Text;
                    dmodule.ConfigData.NSOImapPort = (int)edImapPortNSO.Value;
                    dmodule.ConfigData.NSODelMsg = (cbDelMsgSrvNSO.Checked) ? "S" : "N";
                    dmodule.ConfigData.NSOProtocolSrv = (cbProtocolNSO.SelectedIndex >= 0) ? cbProtocolNSO.Properties.Items[cbProtocolNSO.SelectedIndex].ToString() : "SSL2";
                }
                dmodule.ConfigData.NSOuseFRaccountData = cbUsePECUserFEFR.Checked;
                if (!cbUsePECUserFEFR.Checked)
                {
                    dmodule.ConfigData.NSOSrvUser = edMailUserNSO.Text;
                    dmodule.ConfigData.NSOSrvPwd = edMailPwdNSO.Text;
                    dmodule.ConfigData.NSOMailFrom = edMailAddrNSO.Text;
                }
                // Risorsa di download dei messaggi
                dmodule.ConfigData.NSOImapFolderName = (cbEMailPathDownlNSO.SelectedIndex >= 0) ? cbEMailPathDownlNSO.Properties.Items[cbEMailPathDownlNSO.SelectedIndex].ToString() : "INBOX";
                // Abilitazione gestione conferma validità NSO
                dmodule.ConfigData.NSOEnableToElaborate = cbAbilitaConfermaNSO.Checked;


                // Imposto campi per NSO invio tramite VarHub
                // Utilizza dati di invio/ricezione (VarHub interno)
                dmodule.ConfigData.NSOVARHUBuseFRcfg = cbUseFEFRcfgDataVH.Checked;
                // Se non utilizzo i dati di invio/ricezione allora cariso la configurazione dedicata per NSO
                if (!cbUseFEFRcfgDataVH.Checked)
                {
                    dmodule.ConfigData.NSOVARHUBdownlPath = btPathVHReceivedNSO.Text;
                    dmodule.ConfigData.NSOVARHUBSrvDedicato = edIPServiceVARHUB.Text;
                    dmodule.ConfigData.NSOVARHUBSrvPort = Convert.ToInt32(edPortaServizioVARHUB.Value);
                }

                // Imposto campi per NSO invio tramite HUB generico
                // Utilizza dati di invio/ricezione (HUB generico)
                dmodule.ConfigData.NSOGenericHUBuseFRcfg = cbUseHUBcfgDataFEFR.Checked;
                // Se non utilizzo i dati di invio/ricezione allora cariso la configurazione dedicata per NSO
                if (!cbUseHUBcfgDataFEFR.Checked)
                {
                    dmodule.ConfigData.NSOGenericHUBdownlPath = btHUBReceivedNSO.Text;
                }

                this.Close();
            }
        }

        #endregion


        /// <summary>
        /// Writes one field of the configuration record whose CODICE equals cod, inside the given
        /// transaction. It does nothing once iserror is already true, so a chain of calls stops at
        /// the first failure. A non-zero return from Update sets iserror for the caller.
        /// </summary>
        private void UpdateRecord(int cod, string fieldtoupdate, object value, ref bool iserror, IDbTransaction trans)
        {
            if (!iserror)
            {
                dmodule.dbTableCfg.SetFieldValue(fieldtoupdate, value);
                iserror = (dmodule.dbTableCfg.Update("CODICE = " + cod.ToString(), trans) != 0);
            }
        }

        /// <summary>
        /// Returns true only for a non-empty path that names an existing directory and has at most
        /// 250 characters. For example, an empty string, a missing folder, or an existing
        /// 260-character path all return false. The existence check runs before the length check.
        /// </summary>
        private bool CheckValidPath(string path)
        {
            if (!string.IsNullOrEmpty(path))
            { 
                // Verifica esistenza percorso
                if (!Directory.Exists(path))
                {
                    return false;
                }
                // Verifica lunghezza massim percorso
                if (path.Length > 250)
                {
                    return false;
                }
                return true;
            }
            return false;
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Container for designer components; Dispose releases it together with the form.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Mode selector; its item values 0, 1 and 2 are the indices tested throughout the form.
        /// </summary>
        private DevExpress.XtraEditors.RadioGroup rgNSOReceiveType;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        private DevExpress.XtraEditors.SimpleButton btOK;
        private DevExpress.XtraEditors.SimpleButton btCancel;
        private DevExpress.XtraEditors.PanelControl panelControl2;
        private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;
        private DevExpress.XtraTab.XtraTabControl xtraTabControl1;
        private DevExpress.XtraTab.XtraTabPage xtraTabPECNSO;
        private DevExpress.XtraTab.XtraTabPage xTabVarHub;
        private DevExpress.XtraEditors.GroupControl groupControlMailServer1;
        private DevExpress.XtraEditors.CheckEdit cbUseMailServerFEFR;
        /// <summary>
        /// Protocol list whose item order fixes index 2 as "SSL2", the fallback used when loading
        /// and saving.
        /// </summary>
        private DevExpress.XtraEditors.ComboBoxEdit cbProtocolNSO;
        private DevExpress.XtraEditors.LabelControl labelControl14;
        private DevExpress.XtraEditors.CheckEdit cbDelMsgSrvNSO;
        private DevExpress.XtraEditors.SpinEdit edImapPortNSO;
        private DevExpress.XtraEditors.LabelControl lPortImap1;
        private DevExpress.XtraEditors.LabelControl lImap1;
        private DevExpress.XtraEditors.TextEdit edImapNSO;
        private DevExpress.XtraEditors.GroupControl groupControlPECUserNSO;
        private DevExpress.XtraEditors.CheckEdit cbUsePECUserFEFR;
        private DevExpress.XtraEditors.LabelControl labelControl2;
        private DevExpress.XtraEditors.TextEdit edMailAddrNSO;
        private DevExpress.XtraEditors.LabelControl lPwdMail1;
        private DevExpress.XtraEditors.TextEdit edMailPwdNSO;
        private DevExpress.XtraEditors.LabelControl lUserMail1;
        private DevExpress.XtraEditors.TextEdit edMailUserNSO;
        private DevExpress.XtraEditors.SimpleButton btEMailDownlPathNSO;
        /// <summary>
        /// Folder list filled only by btEMailDownlPathNSO_Click; it starts disabled and turns on
        /// once it holds at least one item.
        /// </summary>
        private DevExpress.XtraEditors.ComboBoxEdit cbEMailPathDownlNSO;
        private DevExpress.XtraEditors.LabelControl lEmailDownlPath;
        private DevExpress.XtraEditors.CheckEdit cbUseFEFRcfgDataVH;
        private DevExpress.XtraEditors.GroupControl groupControl2;
        private DevExpress.XtraEditors.SpinEdit edPortaServizioVARHUB;
        private DevExpress.XtraEditors.LabelControl labelControl11;
        private DevExpress.XtraEditors.TextEdit edIPServiceVARHUB;
        private DevExpress.XtraEditors.LabelControl labelControl10;
        private DevExpress.XtraEditors.LabelControl labelControl6;
        private DevExpress.XtraEditors.ButtonEdit btPathVHReceivedNSO;
        private DevExpress.XtraTab.XtraTabPage xTabGenericHUB;
        private DevExpress.XtraEditors.CheckEdit cbUseHUBcfgDataFEFR;
        private DevExpress.XtraEditors.LabelControl labelControl7;
        private DevExpress.XtraEditors.ButtonEdit btHUBReceivedNSO;
        /// <summary>
        /// IMAP client component used only to list mailbox folders; its errors arrive through
        /// imapServer1_OnError.
        /// </summary>
        private SolraLix.IMAPServer imapServer1;
        private DevExpress.XtraEditors.XtraFolderBrowserDialog xtraFolderBrowserDialog1;
        private DevExpress.XtraEditors.PanelControl panelControl3;
        private DevExpress.XtraEditors.CheckEdit cbAbilitaConfermaNSO;

        /// <summary>
        /// Disposes the designer container only on an explicit dispose, then hands off to the base
        /// form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the controls and wires their events. Both path editors get the same ButtonClick
        /// and KeyDown handlers. The Var Hub and hub tabs start disabled. The port editors default
        /// to 993 and 9229. The form's Shown and FormClosed events are connected to the handlers
        /// above.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ConfigNSO));
            DevExpress.XtraEditors.Controls.EditorButtonImageOptions editorButtonImageOptions1 = new DevExpress.XtraEditors.Controls.EditorButtonImageOptions();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject1 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject2 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject3 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject4 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.XtraEditors.Controls.EditorButtonImageOptions editorButtonImageOptions2 = new DevExpress.XtraEditors.Controls.EditorButtonImageOptions();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject5 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject6 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject7 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject8 = new DevExpress.Utils.SerializableAppearanceObject();
            this.rgNSOReceiveType = new DevExpress.XtraEditors.RadioGroup();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.btOK = new DevExpress.XtraEditors.SimpleButton();
            this.btCancel = new DevExpress.XtraEditors.SimpleButton();
            this.panelControl2 = new DevExpress.XtraEditors.PanelControl();
            this.xtraTabControl1 = new DevExpress.XtraTab.XtraTabControl();
            this.xtraTabPECNSO = new DevExpress.XtraTab.XtraTabPage();
            this.btEMailDownlPathNSO = new DevExpress.XtraEditors.SimpleButton();
            this.cbEMailPathDownlNSO = new DevExpress.XtraEditors.ComboBoxEdit();
            this.lEmailDownlPath = new DevExpress.XtraEditors.LabelControl();
            this.groupControlPECUserNSO = new DevExpress.XtraEditors.GroupControl();
            this.cbUsePECUserFEFR = new DevExpress.XtraEditors.CheckEdit();
            this.labelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.edMailAddrNSO = new DevExpress.XtraEditors.TextEdit();
            this.lPwdMail1 = new DevExpress.XtraEditors.LabelControl();
            this.edMailPwdNSO = new DevExpress.XtraEditors.TextEdit();
            this.lUserMail1 = new DevExpress.XtraEditors.LabelControl();
            this.edMailUserNSO = new DevExpress.XtraEditors.TextEdit();
            this.groupControlMailServer1 = new DevExpress.XtraEditors.GroupControl();
            this.cbUseMailServerFEFR = new DevExpress.XtraEditors.CheckEdit();
            this.cbProtocolNSO = new DevExpress.XtraEditors.ComboBoxEdit();
            this.labelControl14 = new DevExpress.XtraEditors.LabelControl();
            this.cbDelMsgSrvNSO = new DevExpress.XtraEditors.CheckEdit();
            this.edImapPortNSO = new DevExpress.XtraEditors.SpinEdit();
            this.lPortImap1 = new DevExpress.XtraEditors.LabelControl();
            this.lImap1 = new DevExpress.XtraEditors.LabelControl();
            this.edImapNSO = new DevExpress.XtraEditors.TextEdit();
            this.xTabVarHub = new DevExpress.XtraTab.XtraTabPage();
            this.cbUseFEFRcfgDataVH = new DevExpress.XtraEditors.CheckEdit();
            this.groupControl2 = new DevExpress.XtraEditors.GroupControl();
            this.edPortaServizioVARHUB = new DevExpress.XtraEditors.SpinEdit();
            this.labelControl11 = new DevExpress.XtraEditors.LabelControl();
            this.edIPServiceVARHUB = new DevExpress.XtraEditors.TextEdit();
            this.labelControl10 = new DevExpress.XtraEditors.LabelControl();
            this.labelControl6 = new DevExpress.XtraEditors.LabelControl();
            this.btPathVHReceivedNSO = new DevExpress.XtraEditors.ButtonEdit();
            this.xTabGenericHUB = new DevExpress.XtraTab.XtraTabPage();
            this.cbUseHUBcfgDataFEFR = new DevExpress.XtraEditors.CheckEdit();
            this.labelControl7 = new DevExpress.XtraEditors.LabelControl();
            this.btHUBReceivedNSO = new DevExpress.XtraEditors.ButtonEdit();
            this.defaultLookAndFeel1 = new DevExpress.LookAndFeel.DefaultLookAndFeel();
            this.imapServer1 = new SolraLix.IMAPServer();
            this.xtraFolderBrowserDialog1 = new DevExpress.XtraEditors.XtraFolderBrowserDialog();
            this.panelControl3 = new DevExpress.XtraEditors.PanelControl();
            this.cbAbilitaConfermaNSO = new DevExpress.XtraEditors.CheckEdit();
            ((System.ComponentModel.ISupportInitialize)(this.rgNSOReceiveType.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl2)).BeginInit();
            this.panelControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.xtraTabControl1)).BeginInit();
            this.xtraTabControl1.SuspendLayout();
            this.xtraTabPECNSO.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbEMailPathDownlNSO.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlPECUserNSO)).BeginInit();
            this.groupControlPECUserNSO.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbUsePECUserFEFR.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailAddrNSO.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailPwdNSO.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailUserNSO.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlMailServer1)).BeginInit();
            this.groupControlMailServer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbUseMailServerFEFR.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbProtocolNSO.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbDelMsgSrvNSO.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edImapPortNSO.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edImapNSO.Properties)).BeginInit();
            this.xTabVarHub.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbUseFEFRcfgDataVH.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl2)).BeginInit();
            this.groupControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edPortaServizioVARHUB.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edIPServiceVARHUB.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btPathVHReceivedNSO.Properties)).BeginInit();
            this.xTabGenericHUB.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbUseHUBcfgDataFEFR.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btHUBReceivedNSO.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl3)).BeginInit();
            this.panelControl3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbAbilitaConfermaNSO.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // rgNSOReceiveType
            // 
            this.rgNSOReceiveType.Dock = System.Windows.Forms.DockStyle.Top;
            this.rgNSOReceiveType.EditValue = 0;
            this.rgNSOReceiveType.Location = new System.Drawing.Point(0, 0);
            this.rgNSOReceiveType.Name = "rgNSOReceiveType";
            this.rgNSOReceiveType.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.rgNSOReceiveType.Properties.Appearance.Options.UseBackColor = true;
            this.rgNSOReceiveType.Properties.Columns = 2;
            this.rgNSOReceiveType.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Ricevi ordini NSO tramite PEC"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Ricevi ordini NSO tramite HUB"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(2, "Ricevi ordini NSO tramite Var Hub")});
            this.rgNSOReceiveType.Size = new System.Drawing.Size(493, 50);
            this.rgNSOReceiveType.TabIndex = 0;
            this.rgNSOReceiveType.SelectedIndexChanged += new System.EventHandler(this.rgNSOReceiveType_SelectedIndexChanged);
            // 
            // panelControl1
            // 
            this.panelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl1.Controls.Add(this.btOK);
            this.panelControl1.Controls.Add(this.btCancel);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelControl1.Location = new System.Drawing.Point(0, 430);
            this.panelControl1.Margin = new System.Windows.Forms.Padding(0);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(493, 32);
            this.panelControl1.TabIndex = 17;
            // 
            // btOK
            // 
            this.btOK.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btOK.Dock = System.Windows.Forms.DockStyle.Right;
            this.btOK.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.save24x24;
            this.btOK.Location = new System.Drawing.Point(343, 0);
            this.btOK.Name = "btOK";
            this.btOK.Size = new System.Drawing.Size(75, 32);
            this.btOK.TabIndex = 2;
            this.btOK.Text = "Salva";
            this.btOK.Click += new System.EventHandler(this.btOK_Click);
            // 
            // btCancel
            // 
            this.btCancel.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btCancel.Dock = System.Windows.Forms.DockStyle.Right;
            this.btCancel.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.undo24x24;
            this.btCancel.Location = new System.Drawing.Point(418, 0);
            this.btCancel.Name = "btCancel";
            this.btCancel.Size = new System.Drawing.Size(75, 32);
            this.btCancel.TabIndex = 3;
            this.btCancel.Text = "Annulla";
            this.btCancel.Click += new System.EventHandler(this.btCancel_Click);
            // 
            // panelControl2
            // 
            this.panelControl2.Controls.Add(this.xtraTabControl1);
            this.panelControl2.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelControl2.Location = new System.Drawing.Point(0, 82);
            this.panelControl2.Name = "panelControl2";
            this.panelControl2.Size = new System.Drawing.Size(493, 348);
            this.panelControl2.TabIndex = 1;
            // 
            // xtraTabControl1
            // 
            this.xtraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.xtraTabControl1.HeaderLocation = DevExpress.XtraTab.TabHeaderLocation.Top;
            this.xtraTabControl1.Location = new System.Drawing.Point(2, 2);
            this.xtraTabControl1.Margin = new System.Windows.Forms.Padding(0);
            this.xtraTabControl1.Name = "xtraTabControl1";
            this.xtraTabControl1.SelectedTabPage = this.xtraTabPECNSO;
            this.xtraTabControl1.Size = new System.Drawing.Size(489, 344);
            this.xtraTabControl1.TabIndex = 0;
            this.xtraTabControl1.TabPages.AddRange(new DevExpress.XtraTab.XtraTabPage[] {
            this.xtraTabPECNSO,
            this.xTabVarHub,
            this.xTabGenericHUB});
            // 
            // xtraTabPECNSO
            // 
            this.xtraTabPECNSO.Controls.Add(this.btEMailDownlPathNSO);
            this.xtraTabPECNSO.Controls.Add(this.cbEMailPathDownlNSO);
            this.xtraTabPECNSO.Controls.Add(this.lEmailDownlPath);
            this.xtraTabPECNSO.Controls.Add(this.groupControlPECUserNSO);
            this.xtraTabPECNSO.Controls.Add(this.groupControlMailServer1);
            this.xtraTabPECNSO.Name = "xtraTabPECNSO";
            this.xtraTabPECNSO.Size = new System.Drawing.Size(463, 342);
            this.xtraTabPECNSO.Text = "Mail (PEC)";
            // 
            // btEMailDownlPathNSO
            // 
            this.btEMailDownlPathNSO.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("btEMailDownlPathNSO.ImageOptions.Image")));
            this.btEMailDownlPathNSO.Location = new System.Drawing.Point(421, 307);
            this.btEMailDownlPathNSO.Name = "btEMailDownlPathNSO";
            this.btEMailDownlPathNSO.Size = new System.Drawing.Size(20, 20);
            this.btEMailDownlPathNSO.TabIndex = 3;
            this.btEMailDownlPathNSO.Click += new System.EventHandler(this.btEMailDownlPathNSO_Click);
            // 
            // cbEMailPathDownlNSO
            // 
            this.cbEMailPathDownlNSO.Enabled = false;
            this.cbEMailPathDownlNSO.Location = new System.Drawing.Point(92, 307);
            this.cbEMailPathDownlNSO.Name = "cbEMailPathDownlNSO";
            this.cbEMailPathDownlNSO.Properties.AutoComplete = false;
            this.cbEMailPathDownlNSO.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cbEMailPathDownlNSO.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.cbEMailPathDownlNSO.Size = new System.Drawing.Size(323, 20);
            this.cbEMailPathDownlNSO.TabIndex = 2;
            // 
            // lEmailDownlPath
            // 
            this.lEmailDownlPath.Location = new System.Drawing.Point(20, 305);
            this.lEmailDownlPath.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.lEmailDownlPath.Name = "lEmailDownlPath";
            this.lEmailDownlPath.Size = new System.Drawing.Size(46, 26);
            this.lEmailDownlPath.TabIndex = 40;
            this.lEmailDownlPath.Text = "Cartella \r\ndownload";
            // 
            // groupControlPECUserNSO
            // 
            this.groupControlPECUserNSO.Controls.Add(this.cbUsePECUserFEFR);
            this.groupControlPECUserNSO.Controls.Add(this.labelControl2);
            this.groupControlPECUserNSO.Controls.Add(this.edMailAddrNSO);
            this.groupControlPECUserNSO.Controls.Add(this.lPwdMail1);
            this.groupControlPECUserNSO.Controls.Add(this.edMailPwdNSO);
            this.groupControlPECUserNSO.Controls.Add(this.lUserMail1);
            this.groupControlPECUserNSO.Controls.Add(this.edMailUserNSO);
            this.groupControlPECUserNSO.Location = new System.Drawing.Point(20, 148);
            this.groupControlPECUserNSO.Name = "groupControlPECUserNSO";
            this.groupControlPECUserNSO.Size = new System.Drawing.Size(421, 142);
            this.groupControlPECUserNSO.TabIndex = 1;
            this.groupControlPECUserNSO.Text = "Dati connessione";
            // 
            // cbUsePECUserFEFR
            // 
            this.cbUsePECUserFEFR.Location = new System.Drawing.Point(8, 24);
            this.cbUsePECUserFEFR.Name = "cbUsePECUserFEFR";
            this.cbUsePECUserFEFR.Properties.Caption = "Utilizza dati connessione di invio/ricezione fatture";
            this.cbUsePECUserFEFR.Size = new System.Drawing.Size(294, 19);
            this.cbUsePECUserFEFR.TabIndex = 0;
            this.cbUsePECUserFEFR.CheckedChanged += new System.EventHandler(this.cbUsePECUserFEFR_CheckedChanged);
            // 
            // labelControl2
            // 
            this.labelControl2.Location = new System.Drawing.Point(9, 111);
            this.labelControl2.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.labelControl2.Name = "labelControl2";
            this.labelControl2.Size = new System.Drawing.Size(24, 13);
            this.labelControl2.TabIndex = 36;
            this.labelControl2.Text = "Email";
            // 
            // edMailAddrNSO
            // 
            this.edMailAddrNSO.Location = new System.Drawing.Point(72, 106);
            this.edMailAddrNSO.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.edMailAddrNSO.Name = "edMailAddrNSO";
            this.edMailAddrNSO.Size = new System.Drawing.Size(341, 20);
            this.edMailAddrNSO.TabIndex = 3;
            // 
            // lPwdMail1
            // 
            this.lPwdMail1.Location = new System.Drawing.Point(8, 84);
            this.lPwdMail1.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.lPwdMail1.Name = "lPwdMail1";
            this.lPwdMail1.Size = new System.Drawing.Size(46, 13);
            this.lPwdMail1.TabIndex = 35;
            this.lPwdMail1.Text = "Password";
            // 
            // edMailPwdNSO
            // 
            this.edMailPwdNSO.Location = new System.Drawing.Point(72, 80);
            this.edMailPwdNSO.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.edMailPwdNSO.Name = "edMailPwdNSO";
            this.edMailPwdNSO.Properties.PasswordChar = '•';
            this.edMailPwdNSO.Size = new System.Drawing.Size(341, 20);
            this.edMailPwdNSO.TabIndex = 2;
            // 
            // lUserMail1
            // 
            this.lUserMail1.Location = new System.Drawing.Point(9, 59);
            this.lUserMail1.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.lUserMail1.Name = "lUserMail1";
            this.lUserMail1.Size = new System.Drawing.Size(33, 13);
            this.lUserMail1.TabIndex = 34;
            this.lUserMail1.Text = "Utente";
            // 
            // edMailUserNSO
            // 
            this.edMailUserNSO.Location = new System.Drawing.Point(72, 54);
            this.edMailUserNSO.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.edMailUserNSO.Name = "edMailUserNSO";
            this.edMailUserNSO.Size = new System.Drawing.Size(341, 20);
            this.edMailUserNSO.TabIndex = 1;
            // 
            // groupControlMailServer1
            // 
            this.groupControlMailServer1.Controls.Add(this.cbUseMailServerFEFR);
            this.groupControlMailServer1.Controls.Add(this.cbProtocolNSO);
            this.groupControlMailServer1.Controls.Add(this.labelControl14);
            this.groupControlMailServer1.Controls.Add(this.cbDelMsgSrvNSO);
            this.groupControlMailServer1.Controls.Add(this.edImapPortNSO);
            this.groupControlMailServer1.Controls.Add(this.lPortImap1);
            this.groupControlMailServer1.Controls.Add(this.lImap1);
            this.groupControlMailServer1.Controls.Add(this.edImapNSO);
            this.groupControlMailServer1.Location = new System.Drawing.Point(20, 12);
            this.groupControlMailServer1.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.groupControlMailServer1.Name = "groupControlMailServer1";
            this.groupControlMailServer1.Size = new System.Drawing.Size(421, 119);
            this.groupControlMailServer1.TabIndex = 0;
            this.groupControlMailServer1.Text = "Mail server";
            // 
            // cbUseMailServerFEFR
            // 
            this.cbUseMailServerFEFR.Location = new System.Drawing.Point(8, 24);
            this.cbUseMailServerFEFR.Name = "cbUseMailServerFEFR";
            this.cbUseMailServerFEFR.Properties.Caption = "Utilizza dati mail server di invio/ricezione fatture";
            this.cbUseMailServerFEFR.Size = new System.Drawing.Size(294, 19);
            this.cbUseMailServerFEFR.TabIndex = 0;
            this.cbUseMailServerFEFR.CheckedChanged += new System.EventHandler(this.cbUseMailServerFEFR_CheckedChanged);
            // 
            // cbProtocolNSO
            // 
            this.cbProtocolNSO.Location = new System.Drawing.Point(315, 86);
            this.cbProtocolNSO.Name = "cbProtocolNSO";
            this.cbProtocolNSO.Properties.AutoComplete = false;
            this.cbProtocolNSO.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cbProtocolNSO.Properties.Items.AddRange(new object[] {
            "Default",
            "Nessuno",
            "SSL2",
            "SSL3",
            "TLS",
            "TLS11",
            "TLS12"});
            this.cbProtocolNSO.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.cbProtocolNSO.Size = new System.Drawing.Size(91, 20);
            this.cbProtocolNSO.TabIndex = 4;
            // 
            // labelControl14
            // 
            this.labelControl14.Location = new System.Drawing.Point(260, 90);
            this.labelControl14.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.labelControl14.Name = "labelControl14";
            this.labelControl14.Size = new System.Drawing.Size(47, 13);
            this.labelControl14.TabIndex = 7;
            this.labelControl14.Text = "Protocollo";
            // 
            // cbDelMsgSrvNSO
            // 
            this.cbDelMsgSrvNSO.Location = new System.Drawing.Point(8, 86);
            this.cbDelMsgSrvNSO.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.cbDelMsgSrvNSO.Name = "cbDelMsgSrvNSO";
            this.cbDelMsgSrvNSO.Properties.Caption = "Cancellare i messaggi ricevuti dal server";
            this.cbDelMsgSrvNSO.Size = new System.Drawing.Size(238, 19);
            this.cbDelMsgSrvNSO.TabIndex = 3;
            // 
            // edImapPortNSO
            // 
            this.edImapPortNSO.EditValue = new decimal(new int[] {
            993,
            0,
            0,
            0});
            this.edImapPortNSO.Location = new System.Drawing.Point(346, 51);
            this.edImapPortNSO.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.edImapPortNSO.Name = "edImapPortNSO";
            this.edImapPortNSO.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.edImapPortNSO.Properties.IsFloatValue = false;
            this.edImapPortNSO.Properties.Mask.EditMask = "N00";
            this.edImapPortNSO.Size = new System.Drawing.Size(60, 20);
            this.edImapPortNSO.TabIndex = 2;
            // 
            // lPortImap1
            // 
            this.lPortImap1.Location = new System.Drawing.Point(315, 58);
            this.lPortImap1.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.lPortImap1.Name = "lPortImap1";
            this.lPortImap1.Size = new System.Drawing.Size(26, 13);
            this.lPortImap1.TabIndex = 2;
            this.lPortImap1.Text = "Porta";
            // 
            // lImap1
            // 
            this.lImap1.Location = new System.Drawing.Point(8, 58);
            this.lImap1.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.lImap1.Name = "lImap1";
            this.lImap1.Size = new System.Drawing.Size(24, 13);
            this.lImap1.TabIndex = 1;
            this.lImap1.Text = "Imap";
            // 
            // edImapNSO
            // 
            this.edImapNSO.Location = new System.Drawing.Point(65, 51);
            this.edImapNSO.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.edImapNSO.Name = "edImapNSO";
            this.edImapNSO.Size = new System.Drawing.Size(237, 20);
            this.edImapNSO.TabIndex = 1;
            // 
            // xTabVarHub
            // 
            this.xTabVarHub.Controls.Add(this.cbUseFEFRcfgDataVH);
            this.xTabVarHub.Controls.Add(this.groupControl2);
            this.xTabVarHub.Controls.Add(this.labelControl6);
            this.xTabVarHub.Controls.Add(this.btPathVHReceivedNSO);
            this.xTabVarHub.Name = "xTabVarHub";
            this.xTabVarHub.PageEnabled = false;
            this.xTabVarHub.Size = new System.Drawing.Size(463, 342);
            this.xTabVarHub.Text = "Var Hub";
            // 
            // cbUseFEFRcfgDataVH
            // 
            this.cbUseFEFRcfgDataVH.Location = new System.Drawing.Point(9, 11);
            this.cbUseFEFRcfgDataVH.Name = "cbUseFEFRcfgDataVH";
            this.cbUseFEFRcfgDataVH.Properties.Caption = "Utilizza dati configurazione di invio/ricezione fatture";
            this.cbUseFEFRcfgDataVH.Size = new System.Drawing.Size(294, 19);
            this.cbUseFEFRcfgDataVH.TabIndex = 0;
            this.cbUseFEFRcfgDataVH.CheckedChanged += new System.EventHandler(this.cbUseFEFRcfgDataVH_CheckedChanged);
            // 
            // groupControl2
            // 
            this.groupControl2.Controls.Add(this.edPortaServizioVARHUB);
            this.groupControl2.Controls.Add(this.labelControl11);
            this.groupControl2.Controls.Add(this.edIPServiceVARHUB);
            this.groupControl2.Controls.Add(this.labelControl10);
            this.groupControl2.Location = new System.Drawing.Point(9, 106);
            this.groupControl2.Name = "groupControl2";
            this.groupControl2.Size = new System.Drawing.Size(445, 78);
            this.groupControl2.TabIndex = 14;
            this.groupControl2.Text = "Dati connessione servizio gestione pacchetti Var Hub";
            // 
            // edPortaServizioVARHUB
            // 
            this.edPortaServizioVARHUB.EditValue = new decimal(new int[] {
            9229,
            0,
            0,
            0});
            this.edPortaServizioVARHUB.Location = new System.Drawing.Point(367, 32);
            this.edPortaServizioVARHUB.Name = "edPortaServizioVARHUB";
            this.edPortaServizioVARHUB.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.edPortaServizioVARHUB.Properties.IsFloatValue = false;
            this.edPortaServizioVARHUB.Properties.Mask.EditMask = "N00";
            this.edPortaServizioVARHUB.Size = new System.Drawing.Size(73, 20);
            this.edPortaServizioVARHUB.TabIndex = 3;
            // 
            // labelControl11
            // 
            this.labelControl11.Location = new System.Drawing.Point(326, 35);
            this.labelControl11.Name = "labelControl11";
            this.labelControl11.Size = new System.Drawing.Size(26, 13);
            this.labelControl11.TabIndex = 2;
            this.labelControl11.Text = "Porta";
            // 
            // edIPServiceVARHUB
            // 
            this.edIPServiceVARHUB.Location = new System.Drawing.Point(79, 32);
            this.edIPServiceVARHUB.Name = "edIPServiceVARHUB";
            this.edIPServiceVARHUB.Size = new System.Drawing.Size(227, 20);
            this.edIPServiceVARHUB.TabIndex = 2;
            // 
            // labelControl10
            // 
            this.labelControl10.Location = new System.Drawing.Point(7, 28);
            this.labelControl10.Name = "labelControl10";
            this.labelControl10.Size = new System.Drawing.Size(53, 26);
            this.labelControl10.TabIndex = 0;
            this.labelControl10.Text = "Indirizzo IP\r\nNome host";
            // 
            // labelControl6
            // 
            this.labelControl6.Location = new System.Drawing.Point(9, 51);
            this.labelControl6.Name = "labelControl6";
            this.labelControl6.Size = new System.Drawing.Size(188, 13);
            this.labelControl6.TabIndex = 17;
            this.labelControl6.Text = "Percorso di deposito ordini NSO ricevuti";
            // 
            // btPathVHReceivedNSO
            // 
            this.btPathVHReceivedNSO.Location = new System.Drawing.Point(9, 70);
            this.btPathVHReceivedNSO.Name = "btPathVHReceivedNSO";
            editorButtonImageOptions1.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter;
            this.btPathVHReceivedNSO.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis, "", -1, true, true, false, editorButtonImageOptions1, new DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), serializableAppearanceObject1, serializableAppearanceObject2, serializableAppearanceObject3, serializableAppearanceObject4, "", null, null, DevExpress.Utils.ToolTipAnchor.Default)});
            this.btPathVHReceivedNSO.Size = new System.Drawing.Size(445, 20);
            this.btPathVHReceivedNSO.TabIndex = 1;
            this.btPathVHReceivedNSO.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.btPathVHReceivedNSO_ButtonClick);
            this.btPathVHReceivedNSO.KeyDown += new System.Windows.Forms.KeyEventHandler(this.btPathVHReceivedNSO_KeyDown);
            // 
            // xTabGenericHUB
            // 
            this.xTabGenericHUB.Controls.Add(this.cbUseHUBcfgDataFEFR);
            this.xTabGenericHUB.Controls.Add(this.labelControl7);
            this.xTabGenericHUB.Controls.Add(this.btHUBReceivedNSO);
            this.xTabGenericHUB.Name = "xTabGenericHUB";
            this.xTabGenericHUB.PageEnabled = false;
            this.xTabGenericHUB.Size = new System.Drawing.Size(463, 342);
            this.xTabGenericHUB.Text = "HUB generico";
            // 
            // cbUseHUBcfgDataFEFR
            // 
            this.cbUseHUBcfgDataFEFR.Location = new System.Drawing.Point(9, 11);
            this.cbUseHUBcfgDataFEFR.Name = "cbUseHUBcfgDataFEFR";
            this.cbUseHUBcfgDataFEFR.Properties.Caption = "Utilizza dati configurazione di invio/ricezione fatture";
            this.cbUseHUBcfgDataFEFR.Size = new System.Drawing.Size(294, 19);
            this.cbUseHUBcfgDataFEFR.TabIndex = 0;
            this.cbUseHUBcfgDataFEFR.CheckedChanged += new System.EventHandler(this.cbUseHUBcfgDataFEFR_CheckedChanged);
            // 
            // labelControl7
            // 
            this.labelControl7.Location = new System.Drawing.Point(9, 51);
            this.labelControl7.Name = "labelControl7";
            this.labelControl7.Size = new System.Drawing.Size(256, 13);
            this.labelControl7.TabIndex = 17;
            this.labelControl7.Text = "Percorso di deposito ordini NSO ricevuti (tramite HUB)";
            // 
            // btHUBReceivedNSO
            // 
            this.btHUBReceivedNSO.Location = new System.Drawing.Point(9, 70);
            this.btHUBReceivedNSO.Name = "btHUBReceivedNSO";
            editorButtonImageOptions2.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter;
            this.btHUBReceivedNSO.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis, "", -1, true, true, false, editorButtonImageOptions2, new DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), serializableAppearanceObject5, serializableAppearanceObject6, serializableAppearanceObject7, serializableAppearanceObject8, "", null, null, DevExpress.Utils.ToolTipAnchor.Default)});
            this.btHUBReceivedNSO.Size = new System.Drawing.Size(445, 20);
            this.btHUBReceivedNSO.TabIndex = 1;
            this.btHUBReceivedNSO.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.btPathVHReceivedNSO_ButtonClick);
            this.btHUBReceivedNSO.KeyDown += new System.Windows.Forms.KeyEventHandler(this.btPathVHReceivedNSO_KeyDown);
            // 
            // defaultLookAndFeel1
            // 
            this.defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
            // 
            // imapServer1
            // 
            this.imapServer1.ActiveDebugLog = false;
            this.imapServer1.DeleteMsgFromServer = false;
            this.imapServer1.ImapPort = 0;
            this.imapServer1.ImapServer = null;
            this.imapServer1.ImapUsr = null;
            this.imapServer1.ImapUsrPasswd = "";
            this.imapServer1.MarkingOperation = TimingMarkingOperation.AfterDownload;
            this.imapServer1.Name = "imapServer1";
            this.imapServer1.SslProtocols = System.Security.Authentication.SslProtocols.Ssl2;
            this.imapServer1.OnError += new SolraLix.IMAPServer.OnErrorEventHandler(this.imapServer1_OnError);
            // 
            // xtraFolderBrowserDialog1
            // 
            this.xtraFolderBrowserDialog1.SelectedPath = "xtraFolderBrowserDialog1";
            // 
            // panelControl3
            // 
            this.panelControl3.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl3.Controls.Add(this.cbAbilitaConfermaNSO);
            this.panelControl3.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelControl3.Location = new System.Drawing.Point(0, 50);
            this.panelControl3.Name = "panelControl3";
            this.panelControl3.Size = new System.Drawing.Size(493, 30);
            this.panelControl3.TabIndex = 18;
            // 
            // cbAbilitaConfermaNSO
            // 
            this.cbAbilitaConfermaNSO.Location = new System.Drawing.Point(4, 6);
            this.cbAbilitaConfermaNSO.Name = "cbAbilitaConfermaNSO";
            this.cbAbilitaConfermaNSO.Properties.Caption = "Acquisisci ordine come da validare";
            this.cbAbilitaConfermaNSO.Size = new System.Drawing.Size(209, 19);
            this.cbAbilitaConfermaNSO.TabIndex = 0;
            // 
            // ConfigNSO
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(493, 462);
            this.Controls.Add(this.panelControl3);
            this.Controls.Add(this.panelControl2);
            this.Controls.Add(this.panelControl1);
            this.Controls.Add(this.rgNSOReceiveType);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ConfigNSO";
            this.Text = "Fattura Elettonica PRO - Configurazione gestione ordini NSO";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.ConfigNSO_FormClosed);
            this.Shown += new System.EventHandler(this.ConfigNSO_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.rgNSOReceiveType.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl2)).EndInit();
            this.panelControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.xtraTabControl1)).EndInit();
            this.xtraTabControl1.ResumeLayout(false);
            this.xtraTabPECNSO.ResumeLayout(false);
            this.xtraTabPECNSO.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbEMailPathDownlNSO.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlPECUserNSO)).EndInit();
            this.groupControlPECUserNSO.ResumeLayout(false);
            this.groupControlPECUserNSO.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbUsePECUserFEFR.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailAddrNSO.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailPwdNSO.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailUserNSO.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlMailServer1)).EndInit();
            this.groupControlMailServer1.ResumeLayout(false);
            this.groupControlMailServer1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbUseMailServerFEFR.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbProtocolNSO.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbDelMsgSrvNSO.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edImapPortNSO.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edImapNSO.Properties)).EndInit();
            this.xTabVarHub.ResumeLayout(false);
            this.xTabVarHub.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbUseFEFRcfgDataVH.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl2)).EndInit();
            this.groupControl2.ResumeLayout(false);
            this.groupControl2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edPortaServizioVARHUB.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edIPServiceVARHUB.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btPathVHReceivedNSO.Properties)).EndInit();
            this.xTabGenericHUB.ResumeLayout(false);
            this.xTabGenericHUB.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbUseHUBcfgDataFEFR.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btHUBReceivedNSO.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl3)).EndInit();
            this.panelControl3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.cbAbilitaConfermaNSO.Properties)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion
    }    
}
