/*
 * Every tab page keeps its own PdfViewer in Tag, so CurrentViewer, Print and tab closing act only
 * on the selected tab. AddPdfPage is the one place a file is loaded. On failure it disposes the
 * viewer, clears PdfOpened, fills eMessage, logs and returns null, so no empty tab appears. On
 * success it resets both fields. The window closes when Shown finds no tab or the last tab is
 * closed, and FormClosing removes the collected XML paths before calling MainDll.CloseWindowsForm
 * with the handle.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Logger;
using DevExpress.XtraEditors;
using DevExpress.XtraTab;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>
    /// The program's PDF viewer window, shown modeless by ShowPdfClass and found again by its caption: each PDF opens
    /// in a tab of its own, with the document's attachments beside it when it has any. After the constructor and
    /// after each OpenPdfTab, PdfOpened says whether the PDF could be read, and eMessage why not. The temporary XML
    /// files holding the attachments are deleted when the window closes.
    /// </summary>
    public class PdfViewerFormMT : XtraForm
    {
        private const string Caption = "Fattura Elettronica Pro - Visualizzatore file ";

        /// <summary>
        /// Reflects only the latest load attempt; a later success sets it true again even if an
        /// earlier tab failed.
        /// </summary>
        public bool PdfOpened;
        public string eMessage = "";

        /// <summary>
        /// Paths gathered across OpenPdfTab calls. A duplicate is kept, but the File.Exists check
        /// skips deleting it a second time.
        /// </summary>
        private readonly List<string> attachXmlFiles = new List<string>();

        private IContainer components;
        private XtraTabControl tabPdf;
        private PanelControl panelControl1;
        private SimpleButton btPrint;
        private SimpleButton btCloseTab;
        private SimpleButton btClose;

        /// <summary>
        /// Shared setup for both public constructors.
        /// </summary>
        private PdfViewerFormMT()
        {
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new Font("Tahoma", 8.25F);
            InitializeComponent();
        }

        /// <summary>Opens an invoice's PDF, with its attachments (attachXmlFile holds their section of the XML).</summary>
        public PdfViewerFormMT(DataModule dmodule, string pdfPath, bool hasAttach, List<CAttachedFiles> attachList, string attachXmlFile) : this()
        {
            // dmodule may be null, in which case the default skin stays.
            if (dmodule != null && !string.IsNullOrEmpty(dmodule.ConfigData.SkinName))
                this.LookAndFeel.SetSkinStyle(dmodule.ConfigData.SkinName);
            OpenPdfTab(dmodule, pdfPath, hasAttach, attachList, attachXmlFile);
        }

        /// <summary>Opens a PDF (a report or a rendered document). The third argument is kept for the callers, which
        /// pass 0; it changes nothing.</summary>
        public PdfViewerFormMT(string skinName, string pdfPath, int mode) : this()
        {
            if (!string.IsNullOrEmpty(skinName))
                this.LookAndFeel.SetSkinStyle(skinName);
            OpenPdfTab(pdfPath, mode, Path.GetFileNameWithoutExtension(pdfPath));
        }

        /// <summary>Adds a tab with the PDF and, when hasAttach, the attachments of the document beside it.</summary>
        public void OpenPdfTab(DataModule dmodule, string pdfPath, bool hasAttach, List<CAttachedFiles> attachList, string attachXmlFile)
        {
            // Recorded before the PDF loads, so the file is deleted on close even when this PDF
            // fails to open.
            if (!string.IsNullOrEmpty(attachXmlFile))
                attachXmlFiles.Add(attachXmlFile);

            XtraTabPage page = AddPdfPage(pdfPath, Path.GetFileNameWithoutExtension(pdfPath));
            // After a failed load, page is null and no attachment panel is built.
            if (page == null || !hasAttach || attachList == null || attachList.Count == 0)
                return;

            // The panel goes into the same tab page as the viewer, to its right.
            AttachsFormCtrl attachs = new AttachsFormCtrl();
            foreach (CAttachedFiles attach in attachList)
                attachs.Attachs.Add(attach);
            attachs.AllAttachFileText = attachXmlFile;
            attachs.SkinName = dmodule != null ? dmodule.ConfigData.SkinName : "";
            attachs.ShowHeaderPanel = false;
            page.Controls.Add(attachs);
            // ShowControl receives this form and returns the size the panel needs. Only the width
            // is used, because the height follows from the docking.
            Size size = attachs.ShowControl(this);
            // Added after the Fill-docked viewer, so the panel takes its width from the right edge
            // and the viewer fills what remains.
            attachs.Dock = DockStyle.Right;
            attachs.Width = size.Width;
        }

        /// <summary>Adds a tab titled title with the PDF.</summary>
        public void OpenPdfTab(string pdfPath, int mode, string title)
        {
            AddPdfPage(pdfPath, title);
        }

        private XtraTabPage AddPdfPage(string pdfPath, string title)
        {
            // A new viewer for each tab; it joins the tab control only after it has loaded.
            DevExpress.XtraPdfViewer.PdfViewer viewer = new DevExpress.XtraPdfViewer.PdfViewer();
            try
            {
                viewer.LoadDocument(pdfPath);
            }
            catch (Exception ex)
            {
                // The viewer never joined a page, so it is disposed here. The caller, or Shown,
                // sees the failure through PdfOpened and eMessage.
                viewer.Dispose();
                PdfOpened = false;
                eMessage = "Impossibile aprire il file PDF " + pdfPath + " : " + ex.Message;
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, eMessage);
                return null;
            }
            PdfOpened = true;
            eMessage = "";

            XtraTabPage page = new XtraTabPage();
            // An empty title falls back to a generic caption; for example, a path ending in a
            // separator gives an empty file name.
            page.Text = string.IsNullOrEmpty(title) ? "Documento" : title;
            // CurrentViewer finds this page's viewer through Tag.
            page.Tag = viewer;
            viewer.Dock = DockStyle.Fill;
            page.Controls.Add(viewer);
            tabPdf.TabPages.Add(page);
            // The new tab becomes the selected one, so Print applies to the document just opened.
            tabPdf.SelectedTabPage = page;
            return page;
        }

        private DevExpress.XtraPdfViewer.PdfViewer CurrentViewer
        {
            // Null when no tab is selected or the tag holds no viewer; the as cast avoids
            // throwing.
            get { return tabPdf.SelectedTabPage != null ? tabPdf.SelectedTabPage.Tag as DevExpress.XtraPdfViewer.PdfViewer : null; }
        }

        private void PdfViewerFormMT_Shown(object sender, EventArgs e)
        {
            // Opened without a readable PDF (a caller that does not check PdfOpened): say why and close.
            if (tabPdf.TabPages.Count == 0)
            {
                // Only a failed load leaves the tab control empty at this point, so eMessage holds
                // that failure's message.
                AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage(eMessage, "Fattura Elettronica Pro");
                this.Close();
            }
        }

        private void btPrint_Click(object sender, EventArgs e)
        {
            if (CurrentViewer != null)
                CurrentViewer.Print();
        }

        private void btCloseTab_Click(object sender, EventArgs e)
        {
            XtraTabPage page = tabPdf.SelectedTabPage;
            if (page == null)
                return;
            // Removing a page does not dispose it, so the page and the viewer it contains are
            // disposed explicitly.
            tabPdf.TabPages.Remove(page);
            page.Dispose();
            // Closing the last tab closes the window, which triggers FormClosing and the file
            // deletion.
            if (tabPdf.TabPages.Count == 0)
                this.Close();
        }

        private void btClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void PdfViewerFormMT_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Each deletion is tried on its own, so a locked file is logged and the remaining
            // files are still removed.
            foreach (string file in attachXmlFiles)
            {
                try
                {
                    if (File.Exists(file))
                        File.Delete(file);
                }
                catch (Exception ex)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore cancellazione file temporaneo " + file + " : " + ex.Message);
                }
            }
            // Runs on every close, after the deletions.
            MainDll.CloseWindowsForm(this.Handle);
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
        /// Layout for a 1000x720 client area: the tab control fills the top 688 pixels, and the
        /// 32-pixel button panel sits below it with three 90-pixel buttons docked right.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.tabPdf = new DevExpress.XtraTab.XtraTabControl();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.btPrint = new DevExpress.XtraEditors.SimpleButton();
            this.btCloseTab = new DevExpress.XtraEditors.SimpleButton();
            this.btClose = new DevExpress.XtraEditors.SimpleButton();
            ((System.ComponentModel.ISupportInitialize)(this.tabPdf)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabPdf
            // 
            this.tabPdf.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabPdf.Location = new System.Drawing.Point(0, 0);
            this.tabPdf.Name = "tabPdf";
            this.tabPdf.Size = new System.Drawing.Size(1000, 688);
            this.tabPdf.TabIndex = 0;
            // 
            // panelControl1
            // 
            this.panelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl1.Controls.Add(this.btPrint);
            this.panelControl1.Controls.Add(this.btCloseTab);
            this.panelControl1.Controls.Add(this.btClose);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelControl1.Location = new System.Drawing.Point(0, 688);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(1000, 32);
            this.panelControl1.TabIndex = 1;
            // 
            // btPrint
            // 
            this.btPrint.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btPrint.Dock = System.Windows.Forms.DockStyle.Right;
            this.btPrint.Location = new System.Drawing.Point(730, 0);
            this.btPrint.Name = "btPrint";
            this.btPrint.Size = new System.Drawing.Size(90, 32);
            this.btPrint.TabIndex = 0;
            this.btPrint.Text = "Stampa";
            this.btPrint.Click += new System.EventHandler(this.btPrint_Click);
            // 
            // btCloseTab
            // 
            this.btCloseTab.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btCloseTab.Dock = System.Windows.Forms.DockStyle.Right;
            this.btCloseTab.Location = new System.Drawing.Point(820, 0);
            this.btCloseTab.Name = "btCloseTab";
            this.btCloseTab.Size = new System.Drawing.Size(90, 32);
            this.btCloseTab.TabIndex = 1;
            this.btCloseTab.Text = "Chiudi scheda";
            this.btCloseTab.Click += new System.EventHandler(this.btCloseTab_Click);
            // 
            // btClose
            // 
            this.btClose.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btClose.Dock = System.Windows.Forms.DockStyle.Right;
            this.btClose.Location = new System.Drawing.Point(910, 0);
            this.btClose.Name = "btClose";
            this.btClose.Size = new System.Drawing.Size(90, 32);
            this.btClose.TabIndex = 2;
            this.btClose.Text = "Chiudi";
            this.btClose.Click += new System.EventHandler(this.btClose_Click);
            // 
            // PdfViewerFormMT
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1000, 720);
            this.Controls.Add(this.tabPdf);
            this.Controls.Add(this.panelControl1);
            this.Name = "PdfViewerFormMT";
            this.Text = Caption;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.PdfViewerFormMT_FormClosing);
            this.Shown += new System.EventHandler(this.PdfViewerFormMT_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.tabPdf)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
