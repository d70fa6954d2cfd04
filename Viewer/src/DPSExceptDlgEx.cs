/*
 * Shows a modal, skinned message dialog for errors, warnings, confirmations and information. The
 * icon is chosen by type, and the button captions are read through UtilityU.DPMsgRead. A caller
 * either builds an empty form and calls ShowDialogEx, or uses a parameterized constructor that
 * shows the dialog at once, stores the outcome in DialogResult and disposes the form. DetectOS
 * measures display DPI during construction and shifts the buttons to suit. The more-info button
 * later toggles a details box under the main message for error dialogs, or answers Yes for
 * confirmations.
 */
namespace Viewer
{
    using System;
    using System.Windows.Forms;
    using System.Drawing;
    using DevExpress.XtraEditors;
    using System.Runtime.InteropServices;
    using Microsoft.Win32;

    public class DPSExceptDlgEx :
        DevExpress.XtraEditors.XtraForm
    {
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Win32 GetDeviceCaps indices for logical pixels per inch, horizontal and vertical, passed
        /// to DPI.
        /// </summary>
        private const int LOGPIXELSX = 88;
        private const int LOGPIXELSY = 90;
        private DevExpress.XtraEditors.MemoEdit ExceptMsg;
        private DevExpress.XtraEditors.PictureEdit DlgImage;
        private DevExpress.XtraEditors.MemoEdit ErrorMsg;
        private DevExpress.XtraEditors.SimpleButton btClose;
        private DevExpress.XtraEditors.SimpleButton btMoreInfo;
        private DevExpress.XtraEditors.MemoEdit memoEdit1;
        private DevExpress.XtraEditors.PictureEdit pictureEdit1;
        private DevExpress.XtraEditors.MemoEdit memoEdit2;
        private DevExpress.XtraEditors.SimpleButton simpleButton1;
        private DevExpress.XtraEditors.SimpleButton simpleButton2;
        private System.Windows.Forms.ImageList imageListDlgType;
        private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;
        [DllImport("Gdi32.dll")]
        private static extern int GetDeviceCaps(IntPtr hDC, int nIndex);

        [DllImport("Gdi32.dll")]
        private static extern IntPtr CreateDC(string lpszDriver, string lpszDeviceName, string lpszOutput, IntPtr devMode);

        [DllImport("Gdi32.dll")]
        private static extern bool DeleteDC(IntPtr hDC);

        /// <summary>
        /// Disposes the designer container, which owns the image list and the look-and-feel
        /// component, before the base form's own cleanup.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if ((disposing) && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: ExceptMsg starts hidden and only 27 pixels high, and the image list
        /// keys at indices 0 to 3 line up with the DPSDlgType values in order.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DPSExceptDlgEx));
            this.ExceptMsg = new DevExpress.XtraEditors.MemoEdit();
            this.DlgImage = new DevExpress.XtraEditors.PictureEdit();
            this.ErrorMsg = new DevExpress.XtraEditors.MemoEdit();
            this.btClose = new DevExpress.XtraEditors.SimpleButton();
            this.btMoreInfo = new DevExpress.XtraEditors.SimpleButton();
            this.memoEdit1 = new DevExpress.XtraEditors.MemoEdit();
            this.pictureEdit1 = new DevExpress.XtraEditors.PictureEdit();
            this.memoEdit2 = new DevExpress.XtraEditors.MemoEdit();
            this.simpleButton1 = new DevExpress.XtraEditors.SimpleButton();
            this.simpleButton2 = new DevExpress.XtraEditors.SimpleButton();
            this.imageListDlgType = new System.Windows.Forms.ImageList(this.components);
            this.defaultLookAndFeel1 = new DevExpress.LookAndFeel.DefaultLookAndFeel(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.ExceptMsg.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DlgImage.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ErrorMsg.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.memoEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.memoEdit2.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // ExceptMsg
            // 
            this.ExceptMsg.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ExceptMsg.Location = new System.Drawing.Point(87, 110);
            this.ExceptMsg.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.ExceptMsg.Name = "ExceptMsg";
            this.ExceptMsg.Properties.ReadOnly = true;
            this.ExceptMsg.Size = new System.Drawing.Size(423, 27);
            this.ExceptMsg.TabIndex = 4;
            this.ExceptMsg.Visible = false;
            // 
            // DlgImage
            // 
            this.DlgImage.Location = new System.Drawing.Point(22, 21);
            this.DlgImage.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.DlgImage.Name = "DlgImage";
            this.DlgImage.Properties.Appearance.BackColor = System.Drawing.Color.White;
            this.DlgImage.Properties.Appearance.Options.UseBackColor = true;
            this.DlgImage.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.DlgImage.Properties.ReadOnly = true;
            this.DlgImage.Properties.ShowMenu = false;
            this.DlgImage.Size = new System.Drawing.Size(58, 62);
            this.DlgImage.TabIndex = 3;
            this.DlgImage.ImageChanged += new System.EventHandler(this.DlgImage_ImageChanged);
            // 
            // ErrorMsg
            // 
            this.ErrorMsg.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ErrorMsg.EditValue = "";
            this.ErrorMsg.Location = new System.Drawing.Point(87, 21);
            this.ErrorMsg.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.ErrorMsg.Name = "ErrorMsg";
            this.ErrorMsg.Properties.ReadOnly = true;
            this.ErrorMsg.Size = new System.Drawing.Size(423, 85);
            this.ErrorMsg.TabIndex = 2;
            // 
            // btClose
            // 
            this.btClose.Location = new System.Drawing.Point(423, 129);
            this.btClose.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.btClose.Name = "btClose";
            this.btClose.Size = new System.Drawing.Size(87, 23);
            this.btClose.TabIndex = 6;
            this.btClose.Text = "Chiudi";
            this.btClose.Click += new System.EventHandler(this.btClose_Click);
            // 
            // btMoreInfo
            // 
            this.btMoreInfo.Location = new System.Drawing.Point(330, 129);
            this.btMoreInfo.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.btMoreInfo.Name = "btMoreInfo";
            this.btMoreInfo.Size = new System.Drawing.Size(87, 23);
            this.btMoreInfo.TabIndex = 5;
            this.btMoreInfo.Text = "Dettagli >>";
            this.btMoreInfo.Click += new System.EventHandler(this.btMoreInfo_Click);
            // 
            // memoEdit1
            // 
            this.memoEdit1.Location = new System.Drawing.Point(0, 0);
            this.memoEdit1.Name = "memoEdit1";
            this.memoEdit1.Size = new System.Drawing.Size(100, 96);
            this.memoEdit1.TabIndex = 0;
            // 
            // pictureEdit1
            // 
            this.pictureEdit1.Location = new System.Drawing.Point(0, 0);
            this.pictureEdit1.Name = "pictureEdit1";
            this.pictureEdit1.Size = new System.Drawing.Size(100, 96);
            this.pictureEdit1.TabIndex = 0;
            // 
            // memoEdit2
            // 
            this.memoEdit2.Location = new System.Drawing.Point(0, 0);
            this.memoEdit2.Name = "memoEdit2";
            this.memoEdit2.Size = new System.Drawing.Size(100, 96);
            this.memoEdit2.TabIndex = 0;
            // 
            // simpleButton1
            // 
            this.simpleButton1.Location = new System.Drawing.Point(0, 0);
            this.simpleButton1.Name = "simpleButton1";
            this.simpleButton1.Size = new System.Drawing.Size(75, 23);
            this.simpleButton1.TabIndex = 0;
            // 
            // simpleButton2
            // 
            this.simpleButton2.Location = new System.Drawing.Point(0, 0);
            this.simpleButton2.Name = "simpleButton2";
            this.simpleButton2.Size = new System.Drawing.Size(75, 23);
            this.simpleButton2.TabIndex = 0;
            // 
            // imageListDlgType
            // 
            this.imageListDlgType.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListDlgType.ImageStream")));
            this.imageListDlgType.TransparentColor = System.Drawing.Color.GreenYellow;
            this.imageListDlgType.Images.SetKeyName(0, "error.png");
            this.imageListDlgType.Images.SetKeyName(1, "warning2.gif");
            this.imageListDlgType.Images.SetKeyName(2, "confirmation.png");
            this.imageListDlgType.Images.SetKeyName(3, "information.png");
            // 
            // defaultLookAndFeel1
            // 
            this.defaultLookAndFeel1.LookAndFeel.SkinName = "The Asphalt World";
            // 
            // DPSExceptDlgEx
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(533, 157);
            this.ControlBox = false;
            this.Controls.Add(this.ExceptMsg);
            this.Controls.Add(this.DlgImage);
            this.Controls.Add(this.ErrorMsg);
            this.Controls.Add(this.btClose);
            this.Controls.Add(this.btMoreInfo);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DPSExceptDlgEx";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "DPSExceptDlgEx";
            ((System.ComponentModel.ISupportInitialize)(this.ExceptMsg.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DlgImage.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ErrorMsg.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.memoEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.memoEdit2.Properties)).EndInit();
            this.ResumeLayout(false);

        }

        public static Int32 DPIX()
        {
            return DPI(LOGPIXELSX);
        }

        private Int32 DPIY()
        {
            return DPI(LOGPIXELSY);
        }

        /// <summary>
        /// Opens a device context for the whole display, reads the requested capability, then
        /// deletes the context before returning, so each call leaves no handle behind; a display at
        /// 100% scale reports 96.
        /// </summary>
        private static Int32 DPI(Int32 logPixelOrientation)
        {
            IntPtr hDC = CreateDC("DISPLAY", null, null, IntPtr.Zero);
            
            int caps = GetDeviceCaps(hDC, logPixelOrientation);
            DeleteDC(hDC);
            return caps;
        }

        private void DetectOS()
        {
            OperatingSystem os = Environment.OSVersion;
            IsWindows6 = ((os.Version.Major >= 6) && (os.Version.Minor == 1));
            // IsWindows6 takes its final value here: true when horizontal DPI is above 96, for
            // instance 120 at 125% scaling.
            IsWindows6 = DPIX() > 96;
            // At 96 DPI or less, both buttons move up 10 pixels and the form grows by 10.
            if (!IsWindows6)
            {
                btClose.Top -= 10;
                btMoreInfo.Top -= 10;
                Height += 10;
            }
        }

        /// <summary>
        /// Order matches the image list indices 0 to 3 used by ShowDialogEx.
        /// </summary>
        public enum DPSDlgType
        {
            dtError, dtWarning, dtConfirmation, dtInformation
        }
        /// <summary>
        /// Recorded by ShowDialogEx so that btMoreInfo_Click knows whether to answer Yes or to
        /// toggle the details.
        /// </summary>
        private DPSDlgType dlgType = DPSDlgType.dtInformation;

        /// <summary>
        /// Native owner window handle; IntPtr.Zero means the dialog is shown without an owner.
        /// </summary>
        IntPtr theOwner = IntPtr.Zero;
        private bool IsWindows6 = false;

        /// <summary>
        /// Skin name applied to the look-and-feel component each time ShowDialogEx runs, so it must
        /// be set before that call.
        /// </summary>
        public string Look = "The Asphalt World";

        /// <summary>
        /// Builds the form without showing it; the caller then calls ShowDialogEx.
        /// </summary>
        public DPSExceptDlgEx()
        {
            InitializeComponent();
            DevExpress.Skins.SkinManager.EnableFormSkins();
            DevExpress.UserSkins.BonusSkins.Register();
            DevExpress.UserSkins.OfficeSkins.Register();

            DetectOS();
        }

        /// <summary>
        /// Shows the dialog immediately and modally, keeps the outcome in DialogResult, then
        /// disposes the form. Callers read DialogResult right after construction and do not show
        /// the form again.
        /// </summary>
        public DPSExceptDlgEx(DPSDlgType type, string message, string caption,
            string exceptMsg)
        {
            InitializeComponent();
            DevExpress.Skins.SkinManager.EnableFormSkins();
            DevExpress.UserSkins.BonusSkins.Register();
            DevExpress.UserSkins.OfficeSkins.Register();
            DetectOS();
            DialogResult = ShowDialogEx(type, message, caption, exceptMsg);
            Dispose();
        }
        public DPSExceptDlgEx(IntPtr owner, DPSDlgType type, string message, string caption,
            string exceptMsg)
        {
            InitializeComponent();
            DevExpress.Skins.SkinManager.EnableFormSkins();
            DevExpress.UserSkins.BonusSkins.Register();
            DevExpress.UserSkins.OfficeSkins.Register();
            // Set before ShowDialogEx, which reads theOwner to pick the owner window.
            theOwner = owner;
            DetectOS();
            
            DialogResult = ShowDialogEx(type, message, caption, exceptMsg);
            Dispose();
        }

        public DPSExceptDlgEx(DPSDlgType type, string message, string caption,
            string exceptMsg, string theLook)
        {
            InitializeComponent();
            DevExpress.Skins.SkinManager.EnableFormSkins();
            DevExpress.UserSkins.BonusSkins.Register();
            DevExpress.UserSkins.OfficeSkins.Register();
            // Look must be assigned before ShowDialogEx applies it as the skin.
            Look = theLook;
            DetectOS();
            DialogResult = ShowDialogEx(type, message, caption, exceptMsg);
            Dispose();
        }
        public DPSExceptDlgEx(IntPtr owner, DPSDlgType type, string message, string caption,
            string exceptMsg, string theLook)
        {
            InitializeComponent();
            DevExpress.Skins.SkinManager.EnableFormSkins();
            DevExpress.UserSkins.BonusSkins.Register();
            DevExpress.UserSkins.OfficeSkins.Register();
            Look = theLook;
            theOwner = owner;
            DetectOS();

            DialogResult = ShowDialogEx(type, message, caption, exceptMsg);
            Dispose();
        }

        /// <summary>
        /// Resets the form for a new message, applies the skin, texts and icon by type, then shows
        /// the form modally and returns the result. Earlier text is cleared first because the add
        /// helpers append.
        /// </summary>
        public DialogResult ShowDialogEx(DPSDlgType type, string message, string caption,
            string exceptMsg)
        {
            defaultLookAndFeel1.LookAndFeel.SkinName = Look;
            ClearAllMsg();
            dlgType = type;
            btMoreInfo.Visible = false;
            // Captions come from message file entries, 1 for close and 3 for more info by default;
            // some types below override them.
            btClose.Text = UtilityU.DPMsgRead(1);
            btMoreInfo.Text = UtilityU.DPMsgRead(3);
            Text = caption;
            AddErrorMsgLine(message);
            AddExceptMsgLine(exceptMsg);
            switch (type)
            {
                case DPSDlgType.dtError:
                    DlgImage.Image = imageListDlgType.Images[0];
                    // For errors, the details button appears only when the exception text is
                    // non-empty.
                    btMoreInfo.Visible = (exceptMsg.Length > 0);
                    break;
                case DPSDlgType.dtWarning:
                    DlgImage.Image = imageListDlgType.Images[1];
                    break;
                case DPSDlgType.dtConfirmation:
                    DlgImage.Image = imageListDlgType.Images[2];
                    btMoreInfo.Text = UtilityU.DPMsgRead(6);
                    btClose.Text = UtilityU.DPMsgRead(4);
                    // Confirmation preselects No and relabels the buttons from entries 6 and 4, so
                    // the more-info button becomes the Yes answer.
                    DialogResult = DialogResult.No;
                    btMoreInfo.Visible = true;
                    break;
                case DPSDlgType.dtInformation:
                    DlgImage.Image = imageListDlgType.Images[3];
                    btClose.Text = UtilityU.DPMsgRead(5);
                    break;
                default:
                    DialogResult = DialogResult.None;
                    break;
            }
            btClose.Select();
            // A nonzero owner handle is wrapped so it can be passed to ShowDialog as the owner
            // window.
            ParentWndWrapper theWindow = null;
            if (theOwner != IntPtr.Zero)
                theWindow = new ParentWndWrapper(theOwner);
            return (theWindow != null) ? ShowDialog(theWindow) : ShowDialog();
        }

        private void ClearAllMsg()
        {
            ErrorMsg.ResetText();
            ExceptMsg.ResetText();
        }

        private void AddErrorMsgLine(string msg)
        {
            ErrorMsg.Text += msg;
        }

        private void AddExceptMsgLine(string msg)
        {
            ExceptMsg.Text += msg;
        }

        private void btClose_Click(object sender, System.EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// For confirmations, setting DialogResult to Yes closes the modal dialog with that answer.
        /// For errors, the click toggles the details box, and its current visibility decides
        /// whether to expand or collapse.
        /// </summary>
        private void btMoreInfo_Click(object sender, System.EventArgs e)
        {
            if (dlgType == DPSDlgType.dtConfirmation)
                DialogResult = DialogResult.Yes;
            else
                if (dlgType == DPSDlgType.dtError)
                {
                    if (ExceptMsg.Visible == false)
                    {
                        // Expanding grows the form by 75, gives the details box 69 pixels, moves
                        // both buttons down 69 and switches the caption to entry 2. Collapsing
                        // undoes the same amounts and restores entry 3.
                        Height += 75;
                        ExceptMsg.Height = 69;
                        btMoreInfo.Top += 69;
                        btMoreInfo.Text = UtilityU.DPMsgRead(2);
                        btClose.Top += 69;
                    }
                    else
                    {
                        Height -= 75;
                        ExceptMsg.Height = 15;
                        btMoreInfo.Top -= 69;
                        btMoreInfo.Text = UtilityU.DPMsgRead(3);
                        btClose.Top -= 69;
                    }
                    // Details sit below the message at a fixed offset: 90 pixels (the value of
                    // LOGPIXELSY) on high-DPI displays, 72 otherwise. With ErrorMsg at top 21,
                    // that gives 111 or 93.
                    if (IsWindows6)
                        ExceptMsg.Top = ErrorMsg.Top + LOGPIXELSY;
                    else
                        ExceptMsg.Top = ErrorMsg.Top + 72;
                    ExceptMsg.Visible = !ExceptMsg.Visible;
                }
        }

        /// <summary>
        /// Replaces the designer's white picture background with the form's back colour whenever an
        /// icon is set.
        /// </summary>
        private void DlgImage_ImageChanged(object sender, System.EventArgs e)
        {
            DlgImage.BackColor = this.BackColor;
        }
    }
}
