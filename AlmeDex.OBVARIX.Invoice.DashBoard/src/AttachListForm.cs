/*
 * Shows an invoice's attachments in a fixed dialog that hosts one AttachsFormCtrl. The constructor
 * reads the skin and language rows from the configuration table, copies the attachment list into
 * the control, passes it the temporary XML file that holds the attachment data, and sizes the form
 * from the size the control returns. The form's window handle is passed to MainDll when the form
 * is shown and again when it closes, and closing also deletes that temporary file.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.DashBoard.Common;
using DevExpress.XtraEditors;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>
    /// Form containing attachments list
    /// </summary>
    public partial class AttachListForm : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// Set to "it" or "en" from the language row. It stays null when the row is missing or
        /// holds any other text, and is passed to the control as it is.
        /// </summary>
        string language;
        List<CAttachedFiles> attachedFiles;
        public uint iParentHandle;

        /// <summary>
        /// Default constructor
        /// </summary>
        public AttachListForm()
        {
            // The DevExpress default font is set before InitializeComponent so that the controls
            // created there use it.
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new Font("Tahoma", 8.25F);

            InitializeComponent();
            this.iParentHandle = 0;
        }

        /// <summary>
        /// Overloaded constructor
        /// </summary>
        /// <param name="dmodule"></param>
        /// <param name="AttachYN"></param>
        /// <param name="_attachedFiles"></param>
        /// <param name="xmlpartFile"></param>
        /// <param name="parentHandle"></param>
        public AttachListForm(DataModule dmodule, bool AttachYN, List<CAttachedFiles> _attachedFiles, String xmlpartFile, uint parentHandle = 0)
        {
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new Font("Tahoma", 8.25F);

            InitializeComponent();
            attachedFiles = _attachedFiles;
            // Select gives null when neither row exists yet (the dashboard writes them when it first opens)
            foreach (DBTableObj dbtRow in dmodule.dbTableCfg.Select("CODICE = " + DataModule.CFGSKINNAME.ToString() + " OR CODICE = " + DataModule.CFGLANGUAGE.ToString()) ?? new List<DBTableObj>())
            {
                if (Convert.ToInt32(dbtRow.GetFieldValue("CODICE")) == DataModule.CFGSKINNAME)
                {
                    defaultLookAndFeel1.LookAndFeel.SkinName = Convert.ToString(dbtRow.GetFieldValue("SDATA"));
                }
                if (Convert.ToInt32(dbtRow.GetFieldValue("CODICE")) == DataModule.CFGLANGUAGE)
                {
                    if (Convert.ToString(dbtRow.GetFieldValue("SDATA")).ToLower().Equals("italiano"))
                    {
                        language = "it";
                    }
                    else if (Convert.ToString(dbtRow.GetFieldValue("SDATA")).ToLower().Equals("english"))
                    {
                        language = "en";
                    }
                }
            }
            // attachs list
            attachsFormCtrl1.Attachs.Clear();
            foreach (CAttachedFiles CAFItem in _attachedFiles)
            {
                attachsFormCtrl1.Attachs.Add(CAFItem);
            }
            // This is the skin from the configuration row, or the designer value when no row was
            // found.
            attachsFormCtrl1.SkinName = defaultLookAndFeel1.LookAndFeel.SkinName;
            attachsFormCtrl1.Language = this.language;
            attachsFormCtrl1.AllAttachFileText = xmlpartFile;
            attachsFormCtrl1.ShowHeaderPanel = false;
            // ShowControl lays out the items and returns the panel size. The form adds the
            // 32-pixel button panel and a fixed 35 pixels to the height. With the header hidden
            // and two items of height H, the form is 2·(H+10)+10+32+35 tall.
            Size ctrlSize = attachsFormCtrl1.ShowControl(this);
            this.Size = new System.Drawing.Size(ctrlSize.Width,ctrlSize.Height + panelControl1.Height + 35);
            this.iParentHandle = parentHandle;
        }

        private void btCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void btCancel_Click_1(object sender, EventArgs e)
        {
            this.Close();
        }

        private void AttachListForm_Shown(object sender, EventArgs e)
        {
            // The same handle is later given to MainDll.CloseWindowsForm in the closing handler.
            MainDll.SetOpenedWindowsForm(this.Handle);
        }

        private void AttachListForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // The form owns the temporary file passed as xmlpartFile and removes it here, so the
            // control cannot read attachment data after the form closes.
            if (File.Exists(attachsFormCtrl1.AllAttachFileText))
            {
                File.Delete(attachsFormCtrl1.AllAttachFileText);
            }
            MainDll.CloseWindowsForm(this.Handle);
        }
    }
}
