/*
 * Adds to MainForm an enum of GetDeviceCaps index values and shared static settings, and defines
 * two borderless dialogs. SelectMonitorForm closes when one of its two labels is clicked and
 * leaves the choice in UseSecondaryMonitor. SelectSPPUserForm takes a user code, either typed or
 * picked through a search dialog. On confirm it checks that the user is active in dbTableSPPUtenti
 * and holds the needed flag in dbTableSPPDiritti. It then returns the code and the radio-group
 * choice through public fields with DialogResult.OK. Both dialogs dispose their designer
 * components in Dispose.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using AlmeDex.OBVARIX.Invoice.DashBoard.Properties;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : RibbonForm
    {

        /// <summary>
        /// These names and values match the index constants of the Win32 GetDeviceCaps function.
        /// </summary>
        public enum DeviceCap
        {
            DRIVERVERSION = 0,
            TECHNOLOGY = 2,
            HORZSIZE = 4,
            VERTSIZE = 6,
            HORZRES = 8,
            VERTRES = 10,
            BITSPIXEL = 12,
            PLANES = 14,
            NUMBRUSHES = 16,
            NUMPENS = 18,
            NUMMARKERS = 20,
            NUMFONTS = 22,
            NUMCOLORS = 24,
            PDEVICESIZE = 26,
            CURVECAPS = 28,
            LINECAPS = 30,
            POLYGONALCAPS = 32,
            TEXTCAPS = 34,
            CLIPCAPS = 36,
            RASTERCAPS = 38,
            ASPECTX = 40,
            ASPECTY = 42,
            ASPECTXY = 44,
            SHADEBLENDCAPS = 45,



            LOGPIXELSX = 88, 
            LOGPIXELSY = 90, 
            SIZEPALETTE = 104,
            NUMRESERVED = 106,
            COLORRES = 108,
            PHYSICALWIDTH = 110,
            PHYSICALHEIGHT = 111,
            PHYSICALOFFSETX = 112,
            PHYSICALOFFSETY = 113,
            SCALINGFACTORX = 114,
            SCALINGFACTORY = 115,
            VREFRESH = 116,
            DESKTOPVERTRES = 117,
            DESKTOPHORZRES = 118,
            BLTALIGNMENT = 119
        }

        /// <summary>
        /// These are static, so all MainForm instances and any other code share and can change the
        /// same values.
        /// </summary>
        public static int MaxRecordShowedInGrid = 1000;
        public static int DefaultValueRecordShowedInGrid = 300;
        public static string WinCaption = "Cruscotto fatture emesse/ricevute";
    }

    /// <summary>
    /// Small borderless chooser with no buttons. It closes only through a label click or a close
    /// from outside.
    /// </summary>
    public class SelectMonitorForm : XtraForm
    {
        #region public property
        /// <summary>
        /// Stays false unless the label tagged "1" is clicked, so closing the form any other way
        /// means the primary monitor.
        /// </summary>
        public bool UseSecondaryMonitor = false;
        #endregion

        /// <summary>
        /// Container for the look-and-feel component, released in Dispose.
        /// </summary>
        private IContainer components;
        private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;
        private PanelControl panelControl1;
        private LabelControl lSecondaryMonitor;
        private LabelControl lUsePrimary;


        public SelectMonitorForm()
        {
            // The default font is set before InitializeComponent so that the controls created
            // there pick it up.
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new System.Drawing.Font("Tahoma", 8.25F);
            InitializeComponent();
        }

        private void lSecondaryMonitor_Click(object sender, EventArgs e)
        {
            // The cast uses as, so the handler expects to be wired only to LabelControl clicks.
            var Label = sender as LabelControl;
            // Both labels share this handler. Tag "1" selects the secondary monitor and "0" the
            // primary one, and the caller reads UseSecondaryMonitor after Close.
            UseSecondaryMonitor = Convert.ToInt32(Label.Tag) == 1;
            // Close is enough because the caller reads the field afterwards, not a DialogResult.
            Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Both labels get the same Click handler. Their Tag strings "0" and "1" are the only thing
        /// that tells them apart.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.defaultLookAndFeel1 = new DevExpress.LookAndFeel.DefaultLookAndFeel(this.components);
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.lSecondaryMonitor = new DevExpress.XtraEditors.LabelControl();
            this.lUsePrimary = new DevExpress.XtraEditors.LabelControl();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // defaultLookAndFeel1
            // 
            this.defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
            // 
            // panelControl1
            // 
            this.panelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple;
            this.panelControl1.Controls.Add(this.lSecondaryMonitor);
            this.panelControl1.Controls.Add(this.lUsePrimary);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelControl1.Location = new System.Drawing.Point(0, 0);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(169, 66);
            this.panelControl1.TabIndex = 2;
            // 
            // lSecondaryMonitor
            // 
            this.lSecondaryMonitor.AppearanceHovered.BackColor = System.Drawing.Color.WhiteSmoke;
            this.lSecondaryMonitor.AppearanceHovered.Options.UseBackColor = true;
            this.lSecondaryMonitor.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.lSecondaryMonitor.Location = new System.Drawing.Point(2, 38);
            this.lSecondaryMonitor.Name = "lSecondaryMonitor";
            this.lSecondaryMonitor.Size = new System.Drawing.Size(164, 15);
            this.lSecondaryMonitor.TabIndex = 3;
            this.lSecondaryMonitor.Tag = "1";
            this.lSecondaryMonitor.Text = "Usa il monitor secondario";
            this.lSecondaryMonitor.Click += new System.EventHandler(this.lSecondaryMonitor_Click);
            // 
            // lUsePrimary
            // 
            this.lUsePrimary.AppearanceHovered.BackColor = System.Drawing.Color.WhiteSmoke;
            this.lUsePrimary.AppearanceHovered.Options.UseBackColor = true;
            this.lUsePrimary.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.lUsePrimary.Location = new System.Drawing.Point(2, 13);
            this.lUsePrimary.Name = "lUsePrimary";
            this.lUsePrimary.Size = new System.Drawing.Size(164, 15);
            this.lUsePrimary.TabIndex = 2;
            this.lUsePrimary.Tag = "0";
            this.lUsePrimary.Text = "Usa il monitor principale";
            this.lUsePrimary.Click += new System.EventHandler(this.lSecondaryMonitor_Click);
            // 
            // SelectMonitorForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(169, 66);
            this.Controls.Add(this.panelControl1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "SelectMonitorForm";
            this.Text = "SelectMonitorForm";
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
 
    /// <summary>
    /// Modal dialog that returns a user code in TheUserCode and a 0 or 1 choice in
    /// ActionOnRedInvioce. The caller should act on them only when ShowDialog returns OK.
    /// </summary>
    public class SelectSPPUserForm : XtraForm
    {
        /// <summary>
        /// Set by the search pick and by the database check in btOK_Click. A true value skips the
        /// user lookup on later OK clicks.
        /// </summary>
        private bool IsSPPUserActive = false;
        private DataModule dmodule;
        public string TheUserCode = "";
        /// <summary>
        /// Holds the value of the chosen radio item, 0 or 1, copied only on a successful confirm.
        /// </summary>
        public int ActionOnRedInvioce = 0;
        /// <summary>
        /// When false, Shown hides the radio group, so ActionOnRedInvioce comes back as 0.
        /// </summary>
        private bool AssignRedInvoice = false;
        /// <summary>
        /// Only "0" and "3" change behaviour. "0" fills in the configured user on Shown, and "3"
        /// lets an empty code be confirmed with option 0.
        /// </summary>
        private string ActualStatus = "0";

        private IContainer components;
        private ButtonEdit edSPPUser;
        private LabelControl labelControl2;
        private PanelControl panelControl1;
        private SimpleButton btOK;
        private SimpleButton btCancel;
        private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;
        private LabelControl lError;
        private RadioGroup rgAssignInvioceRed;

        public SelectSPPUserForm(DataModule _dmodule, string skinName = "Office 2013 Dark Gray", bool assignRedInvoice = false, string actualStatus="0")
        {
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new System.Drawing.Font("Tahoma", 8.25F);
            InitializeComponent();
            dmodule = _dmodule;
            // Set after InitializeComponent so the passed skin replaces the designer's default.
            defaultLookAndFeel1.LookAndFeel.SkinName = skinName;
            TheUserCode = "";
            AssignRedInvoice = assignRedInvoice;
            ActualStatus = actualStatus;
        }

        private void edSPPUser_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            // ReturnObject is cast to a dictionary read by the keys CODICE and STATO, so the
            // search form must return those columns for dbTableSPPUtenti.
            var SearchInTableForm = new SearchInTableForm(defaultLookAndFeel1.LookAndFeel.SkinName, dmodule.dbTableSPPUtenti);
            if (SearchInTableForm.ShowDialog() == DialogResult.OK)
            {
                // An active pick keeps the code but does not set IsSPPUserActive. The database
                // check is left to btOK_Click.
                edSPPUser.EditValue = ((string)((Dictionary<string, object>)SearchInTableForm.ReturnObject)["CODICE"]).Trim();
                // Only users with STATO "S" are accepted. Picking an inactive user clears the box
                // and leaves the flag false.
                if (!((string)((Dictionary<string, object>)SearchInTableForm.ReturnObject)["STATO"]).Trim().Equals("S"))
                {
                    edSPPUser.EditValue = "";
                    IsSPPUserActive = false;
                    WinControls.WinControl.DPErrorMessage("L'utente selezionato non è attivo. Modificare la selezione.", "Fattura Elettronica Pro");
                }
            }
            else
            {
                // Closing the search without OK also clears any code typed before.
                edSPPUser.EditValue = "";
            }
            // A form shown with ShowDialog is not disposed on close, so it is disposed here.
            SearchInTableForm.Dispose();
            SearchInTableForm = null;
        }

        private void btCancel_Click(object sender, EventArgs e)
        {
            TheUserCode = "";
            // Setting DialogResult on a modal form closes it.
            DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// Confirms in two database steps, first the active user and then the rights flag, and only
        /// sets DialogResult.OK when both pass or the empty-code case applies. A failed check shows
        /// lError and keeps the dialog open.
        /// </summary>
        private void btOK_Click(object sender, EventArgs e)
        {
            var ok = false;
            if (!string.IsNullOrEmpty(edSPPUser.Text))
            {
                // Once IsSPPUserActive is true, it is not looked up again on later clicks.
                if (!IsSPPUserActive)
                {
                    if (((edSPPUser.EditValue != null) && !string.IsNullOrEmpty(edSPPUser.EditValue.ToString())))
                    {
                        // Single quotes are doubled so that the code fits inside the quoted
                        // literal of the filter string. The user is active only if a row exists
                        // and its STATO is "S".
                        var cur = dmodule.dbTableSPPUtenti.Select2("CODICE = '" + edSPPUser.EditValue.ToString().Replace("'", "''") + "'", null, false, null);
                        // Eof right after Select2 means no row matched the code, which counts as
                        // not active.
                        if (!cur.Eof)
                            IsSPPUserActive = cur.GetCurrentItem().GetFieldValue("STATO", false).ToString().Trim().Equals("S");
                        else
                            IsSPPUserActive = false;

                    }
                    else
                        IsSPPUserActive = false;

                    // The box is cleared on failure, so the next OK click takes the empty-code
                    // branch unless a new code is entered.
                    if (!IsSPPUserActive)
                    {
                        lError.Text = "L'utente selezionato non è attivo o non valido. Modificare la selezione.";
                        lError.Visible = true;
                        TheUserCode = "";
                        edSPPUser.EditValue = "";
                        edSPPUser.Focus();
                    }
                }
                // Also reached straight away on a later click once the flag was set true earlier,
                // without a new user lookup.
                if (IsSPPUserActive)
                {
                    lError.Visible = false;
                    var cur = dmodule.dbTableSPPDiritti.Select2("UTENTE = '" + edSPPUser.EditValue.ToString().Trim().Replace("'", "''") + "'", null, false, null);
                    ok = false;
                    // Only the first matching rights row is read, and no row leaves ok false.
                    if (!cur.Eof)
                    {
                        // Rights are granted only when the eighth character (index 7) of FLAGS05
                        // is 'S'. For example, "NNNNNNNS" passes, while "NNNNNNN" is too short and
                        // fails.
                        if (cur.GetCurrentItem().GetFieldValue("FLAGS05", false) != null && !string.IsNullOrEmpty(cur.GetCurrentItem().GetFieldValue("FLAGS05", false).ToString().Trim()) &&
                            cur.GetCurrentItem().GetFieldValue("FLAGS05", false).ToString().TrimEnd().Length >= 8)
                            ok = cur.GetCurrentItem().GetFieldValue("FLAGS05", false).ToString()[7] == 'S';
                    }
                    if (!ok)
                    {
                        lError.Text = "L'utente selezionato non ha il diritto di contabilizzare documenti.";
                        lError.Visible = true;
                        edSPPUser.EditValue = "";
                    }
                }


            }
            else
            {
                // With an empty user code, confirming is allowed only when the current status is
                // "3" and option 0 (remove the assignment) is selected. In every other case OK
                // does nothing.
                if (ActualStatus == "3" && Convert.ToInt32(rgAssignInvioceRed.EditValue) == 0)
                    ok = true;
            }

            // TheUserCode comes from EditValue, not Text, so a typed value is used only if the
            // editor has committed it.
            if (ok)
            {
                TheUserCode = Convert.ToString(edSPPUser.EditValue);
                // TheUserCode and ActionOnRedInvioce are set only when confirming. Cancel leaves
                // TheUserCode empty.
                ActionOnRedInvioce= Convert.ToInt32(rgAssignInvioceRed.EditValue);
                DialogResult = DialogResult.OK;
            }
        }

        /// <summary>
        /// Runs once when the form is first shown. Calls to SetDefaultUser must come before
        /// ShowDialog to take effect here.
        /// </summary>
        private void SelectSPPUserForm_Shown(object sender, EventArgs e)
        {
            if (!AssignRedInvoice)
            {
                // Forcing 0 here means ActionOnRedInvioce is returned as 0 whenever the option is
                // hidden.
                rgAssignInvioceRed.EditValue = 0;
                rgAssignInvioceRed.Enabled = false;
                rgAssignInvioceRed.Visible = false;
                // When the radio group is hidden, the error label moves up and the borderless form
                // shrinks by the group's height minus 5. For example, 199 - 43 + 5 gives 161.
                lError.Top = lError.Top - rgAssignInvioceRed.Height;
                Height = Height - rgAssignInvioceRed.Height + 5;
            }
            else
            {
                // The radio group always starts at option 0, whatever was set before showing.
                rgAssignInvioceRed.EditValue = 0;
                // The configured user is filled in only for status "0", and only if the box is
                // still empty, so a value from SetDefaultUser is kept.
                if (ActualStatus == "0" && String.IsNullOrEmpty(edSPPUser.Text))
                    edSPPUser.Text = dmodule.ConfigData.User;
            }
        }

        /// <summary>
        /// Writes Text, not EditValue. btOK_Click reads both, so the value is used only once the
        /// editor syncs them.
        /// </summary>
        public void SetDefaultUser(string user)
        {
            // A null argument becomes an empty string.
            edSPPUser.Text = user?? "";
        }

        /// <summary>
        /// Same designer pattern as SelectMonitorForm: components holds the look-and-feel object,
        /// and disposing it follows the form.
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
        /// The radio items carry the values 0 and 1 that become ActionOnRedInvioce. The radio group
        /// is 43 high and the client height is 199, the numbers the Shown shrink works from.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.edSPPUser = new DevExpress.XtraEditors.ButtonEdit();
            this.labelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.btOK = new DevExpress.XtraEditors.SimpleButton();
            this.btCancel = new DevExpress.XtraEditors.SimpleButton();
            this.defaultLookAndFeel1 = new DevExpress.LookAndFeel.DefaultLookAndFeel(this.components);
            this.lError = new DevExpress.XtraEditors.LabelControl();
            this.rgAssignInvioceRed = new DevExpress.XtraEditors.RadioGroup();
            ((System.ComponentModel.ISupportInitialize)(this.edSPPUser.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.rgAssignInvioceRed.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // edSPPUser
            // 
            this.edSPPUser.Location = new System.Drawing.Point(136, 39);
            this.edSPPUser.Name = "edSPPUser";
            this.edSPPUser.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Search)});
            this.edSPPUser.Size = new System.Drawing.Size(135, 20);
            this.edSPPUser.TabIndex = 3;
            this.edSPPUser.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.edSPPUser_ButtonClick);
            // 
            // labelControl2
            // 
            this.labelControl2.Location = new System.Drawing.Point(19, 27);
            this.labelControl2.Name = "labelControl2";
            this.labelControl2.Size = new System.Drawing.Size(102, 39);
            this.labelControl2.TabIndex = 2;
            this.labelControl2.Text = "Codice utente OBVARIX\r\na cui assegnare i \r\ndocumenti selezionati";
            // 
            // panelControl1
            // 
            this.panelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl1.Controls.Add(this.btOK);
            this.panelControl1.Controls.Add(this.btCancel);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelControl1.Location = new System.Drawing.Point(0, 167);
            this.panelControl1.Margin = new System.Windows.Forms.Padding(0);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(284, 32);
            this.panelControl1.TabIndex = 17;
            // 
            // btOK
            // 
            this.btOK.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btOK.Dock = System.Windows.Forms.DockStyle.Right;
            this.btOK.ImageOptions.Image = Resources.checkmark_24;
            this.btOK.Location = new System.Drawing.Point(114, 0);
            this.btOK.Name = "btOK";
            this.btOK.Size = new System.Drawing.Size(85, 32);
            this.btOK.TabIndex = 1;
            this.btOK.Text = "Conferma";
            this.btOK.Click += new System.EventHandler(this.btOK_Click);
            // 
            // btCancel
            // 
            this.btCancel.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btCancel.Dock = System.Windows.Forms.DockStyle.Right;
            this.btCancel.ImageOptions.Image = Resources.undo24x24;
            this.btCancel.Location = new System.Drawing.Point(199, 0);
            this.btCancel.Name = "btCancel";
            this.btCancel.Size = new System.Drawing.Size(85, 32);
            this.btCancel.TabIndex = 0;
            this.btCancel.Text = "Annulla";
            this.btCancel.Click += new System.EventHandler(this.btCancel_Click);
            // 
            // defaultLookAndFeel1
            // 
            this.defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
            // 
            // lError
            // 
            this.lError.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.lError.Appearance.ForeColor = System.Drawing.Color.Red;
            this.lError.Appearance.Options.UseFont = true;
            this.lError.Appearance.Options.UseForeColor = true;
            this.lError.Appearance.Options.UseTextOptions = true;
            this.lError.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top;
            this.lError.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap;
            this.lError.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.lError.Location = new System.Drawing.Point(19, 122);
            this.lError.Name = "lError";
            this.lError.Size = new System.Drawing.Size(252, 39);
            this.lError.TabIndex = 18;
            this.lError.Text = "labelControl1";
            this.lError.Visible = false;
            // 
            // rgAssignInvioceRed
            // 
            this.rgAssignInvioceRed.Location = new System.Drawing.Point(18, 73);
            this.rgAssignInvioceRed.Name = "rgAssignInvioceRed";
            this.rgAssignInvioceRed.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.rgAssignInvioceRed.Properties.Appearance.Options.UseBackColor = true;
            this.rgAssignInvioceRed.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Rimuovi assegnazione doc. da non contab."),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Assegna anche doc. da non contab.")});
            this.rgAssignInvioceRed.Size = new System.Drawing.Size(252, 43);
            this.rgAssignInvioceRed.TabIndex = 19;
            // 
            // SelectSPPUserForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(284, 199);
            this.Controls.Add(this.rgAssignInvioceRed);
            this.Controls.Add(this.lError);
            this.Controls.Add(this.panelControl1);
            this.Controls.Add(this.edSPPUser);
            this.Controls.Add(this.labelControl2);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "SelectSPPUserForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "SelectSPPUserForm";
            this.Shown += new System.EventHandler(this.SelectSPPUserForm_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.edSPPUser.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.rgAssignInvioceRed.Properties)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
