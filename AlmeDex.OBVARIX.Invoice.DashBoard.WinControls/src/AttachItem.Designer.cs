namespace AlmeDex.OBVARIX.Invoice.DashBoard.WinControls
{
    partial class AttachItem
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AttachItem));
            this.pictureDoc = new DevExpress.XtraEditors.PictureEdit();
            this.lFileName = new DevExpress.XtraEditors.LabelControl();
            this.lDescription = new DevExpress.XtraEditors.LabelControl();
            this.imageDoc = new System.Windows.Forms.ImageList();
            this.lCompressionType = new DevExpress.XtraEditors.LabelControl();
            this.lFileType = new DevExpress.XtraEditors.LabelControl();
            this.pictureEditDownload = new DevExpress.XtraEditors.PictureEdit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureDoc.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureEditDownload.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // pictureDoc
            // 
            this.pictureDoc.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureDoc.Location = new System.Drawing.Point(12, 15);
            this.pictureDoc.Margin = new System.Windows.Forms.Padding(2);
            this.pictureDoc.Name = "pictureDoc";
            this.pictureDoc.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureDoc.Properties.Appearance.Options.UseBackColor = true;
            this.pictureDoc.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureDoc.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureDoc.Size = new System.Drawing.Size(40, 46);
            this.pictureDoc.TabIndex = 0;
            this.pictureDoc.ToolTip = "Apertura allegato";
            this.pictureDoc.Click += new System.EventHandler(this.pictureDoc_Click);
            // 
            // lFileName
            // 
            this.lFileName.Appearance.Font = new System.Drawing.Font("Tahoma", 7.8F, System.Drawing.FontStyle.Bold);
            this.lFileName.Appearance.Options.UseFont = true;
            this.lFileName.Appearance.Options.UseTextOptions = true;
            this.lFileName.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap;
            this.lFileName.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.lFileName.Location = new System.Drawing.Point(62, 9);
            this.lFileName.Margin = new System.Windows.Forms.Padding(2);
            this.lFileName.Name = "lFileName";
            this.lFileName.Size = new System.Drawing.Size(220, 13);
            this.lFileName.TabIndex = 1;
            this.lFileName.Text = "lFileName";
            // 
            // lDescription
            // 
            this.lDescription.Appearance.Options.UseTextOptions = true;
            this.lDescription.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center;
            this.lDescription.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap;
            this.lDescription.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.lDescription.Location = new System.Drawing.Point(62, 66);
            this.lDescription.Margin = new System.Windows.Forms.Padding(2);
            this.lDescription.Name = "lDescription";
            this.lDescription.Size = new System.Drawing.Size(218, 32);
            this.lDescription.TabIndex = 2;
            this.lDescription.Text = "lDescription";
            // 
            // imageDoc
            // 
            this.imageDoc.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageDoc.ImageStream")));
            this.imageDoc.TransparentColor = System.Drawing.Color.Transparent;
            this.imageDoc.Images.SetKeyName(0, "google-docs_48.png");
            this.imageDoc.Images.SetKeyName(1, "txt_48.png");
            this.imageDoc.Images.SetKeyName(2, "pdf_48.png");
            this.imageDoc.Images.SetKeyName(3, "doc_48.png");
            this.imageDoc.Images.SetKeyName(4, "xls_48.png");
            this.imageDoc.Images.SetKeyName(5, "image-file_48.png");
            this.imageDoc.Images.SetKeyName(6, "box_48.png");
            // 
            // lCompressionType
            // 
            this.lCompressionType.Appearance.Options.UseTextOptions = true;
            this.lCompressionType.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap;
            this.lCompressionType.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.lCompressionType.Location = new System.Drawing.Point(62, 49);
            this.lCompressionType.Margin = new System.Windows.Forms.Padding(2);
            this.lCompressionType.Name = "lCompressionType";
            this.lCompressionType.Size = new System.Drawing.Size(220, 13);
            this.lCompressionType.TabIndex = 3;
            this.lCompressionType.Text = "lCompressionType";
            // 
            // lFileType
            // 
            this.lFileType.Appearance.Options.UseTextOptions = true;
            this.lFileType.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap;
            this.lFileType.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.lFileType.Location = new System.Drawing.Point(62, 28);
            this.lFileType.Margin = new System.Windows.Forms.Padding(2);
            this.lFileType.Name = "lFileType";
            this.lFileType.Size = new System.Drawing.Size(220, 13);
            this.lFileType.TabIndex = 4;
            this.lFileType.Text = "lFileType";
            // 
            // pictureEditDownload
            // 
            this.pictureEditDownload.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureEditDownload.EditValue = global::AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.Properties.Resources.downloading_24;
            this.pictureEditDownload.Location = new System.Drawing.Point(12, 66);
            this.pictureEditDownload.Name = "pictureEditDownload";
            this.pictureEditDownload.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureEditDownload.Properties.Appearance.Options.UseBackColor = true;
            this.pictureEditDownload.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureEditDownload.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureEditDownload.Size = new System.Drawing.Size(40, 25);
            this.pictureEditDownload.TabIndex = 5;
            this.pictureEditDownload.ToolTip = "Salvataggio allegato ";
            this.pictureEditDownload.Click += new System.EventHandler(this.pictureEditDownload_Click);
            // 
            // AttachItem
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pictureEditDownload);
            this.Controls.Add(this.lFileType);
            this.Controls.Add(this.lCompressionType);
            this.Controls.Add(this.lDescription);
            this.Controls.Add(this.lFileName);
            this.Controls.Add(this.pictureDoc);
            this.Margin = new System.Windows.Forms.Padding(2);
            this.Name = "AttachItem";
            this.Size = new System.Drawing.Size(283, 100);
            ((System.ComponentModel.ISupportInitialize)(this.pictureDoc.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureEditDownload.Properties)).EndInit();
            this.ResumeLayout(false);
        }

        private DevExpress.XtraEditors.PictureEdit pictureDoc;
        private DevExpress.XtraEditors.LabelControl lFileName;
        private DevExpress.XtraEditors.LabelControl lDescription;
        private System.Windows.Forms.ImageList imageDoc;
        private DevExpress.XtraEditors.LabelControl lCompressionType;
        private DevExpress.XtraEditors.LabelControl lFileType;
        private DevExpress.XtraEditors.PictureEdit pictureEditDownload;
    }
}
