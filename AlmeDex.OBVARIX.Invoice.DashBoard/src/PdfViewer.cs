/*
 * Loads the caller's MemoryStream into a DevExpress PDF viewer while the form is being built. A
 * read failure is not thrown: it is kept in loadError and logged, so the constructor always
 * returns a form. The Shown handler then reports the message and closes the form. Print and Close
 * act on the one loaded document, and CancelButton lets Escape close the window.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using AlmeDex.OBVARIX.Logger;
using DevExpress.XtraEditors;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>
    /// Modal window showing one PDF held in memory (a notification rendered by its style sheet). The stream is read
    /// whole in the constructor; the caller closes it after ShowDialog. A document that cannot be read is reported
    /// when the window opens, and the window closes.
    /// </summary>
    public class PdfViewer : XtraForm
    {
        /// <summary>
        /// Null when the document loaded; otherwise the message that PdfViewer_Shown displays
        /// before closing.
        /// </summary>
        private string loadError;

        private IContainer components;
        private DevExpress.XtraPdfViewer.PdfViewer pdfViewer1;
        private PanelControl panelControl1;
        private SimpleButton btPrint;
        private SimpleButton btClose;

        public PdfViewer(string skinName, MemoryStream pdf)
        {
            // Set before InitializeComponent so the controls created there pick it up; the setting
            // is static, so it applies to every DevExpress form, not only this one.
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new System.Drawing.Font("Tahoma", 8.25F);
            InitializeComponent();
            if (!string.IsNullOrEmpty(skinName))
                this.LookAndFeel.SetSkinStyle(skinName);
            try
            {
                // The stream may come positioned at its end, as written.
                pdf.Position = 0;
                this.pdfViewer1.LoadDocument(pdf);
            }
            catch (Exception ex)
            {
                loadError = "Impossibile visualizzare il documento PDF: " + ex.Message;
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, loadError);
            }
        }

        private void PdfViewer_Shown(object sender, EventArgs e)
        {
            // Handled here rather than in the constructor, which runs before the window is
            // displayed.
            if (loadError != null)
            {
                WinControl.DPErrorMessage(loadError, "Fattura Elettronica Pro");
                this.Close();
            }
        }

        private void btPrint_Click(object sender, EventArgs e)
        {
            this.pdfViewer1.Print();
        }

        private void btClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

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
            this.components = new System.ComponentModel.Container();
            this.pdfViewer1 = new DevExpress.XtraPdfViewer.PdfViewer();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.btPrint = new DevExpress.XtraEditors.SimpleButton();
            this.btClose = new DevExpress.XtraEditors.SimpleButton();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // pdfViewer1
            // 
            this.pdfViewer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pdfViewer1.Location = new System.Drawing.Point(0, 0);
            this.pdfViewer1.Name = "pdfViewer1";
            this.pdfViewer1.Size = new System.Drawing.Size(640, 448);
            this.pdfViewer1.TabIndex = 0;
            // 
            // panelControl1
            // 
            this.panelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl1.Controls.Add(this.btPrint);
            this.panelControl1.Controls.Add(this.btClose);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelControl1.Location = new System.Drawing.Point(0, 448);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(640, 32);
            this.panelControl1.TabIndex = 1;
            // 
            // btPrint
            // 
            this.btPrint.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btPrint.Dock = System.Windows.Forms.DockStyle.Right;
            this.btPrint.Location = new System.Drawing.Point(460, 0);
            this.btPrint.Name = "btPrint";
            this.btPrint.Size = new System.Drawing.Size(90, 32);
            this.btPrint.TabIndex = 0;
            this.btPrint.Text = "Stampa";
            this.btPrint.Click += new System.EventHandler(this.btPrint_Click);
            // 
            // btClose
            // 
            this.btClose.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btClose.Dock = System.Windows.Forms.DockStyle.Right;
            this.btClose.Location = new System.Drawing.Point(550, 0);
            this.btClose.Name = "btClose";
            this.btClose.Size = new System.Drawing.Size(90, 32);
            this.btClose.TabIndex = 1;
            this.btClose.Text = "Chiudi";
            this.btClose.Click += new System.EventHandler(this.btClose_Click);
            // 
            // PdfViewer
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btClose;
            this.ClientSize = new System.Drawing.Size(640, 480);
            this.Controls.Add(this.pdfViewer1);
            this.Controls.Add(this.panelControl1);
            this.Name = "PdfViewer";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Fattura Elettronica Pro - Visualizzatore PDF";
            this.Shown += new System.EventHandler(this.PdfViewer_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
