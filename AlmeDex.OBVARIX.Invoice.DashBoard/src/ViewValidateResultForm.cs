/*
 * Shows a validation report, passed in as HTML, in a read-only DevExpress window where the user
 * can print it or save it. When the form is first shown, it reads the skin and language settings
 * from the configuration table, renders the HTML and writes the report's plain text to the trace
 * output. It also registers its window handle with MainDll, and closing the form unregisters that
 * handle.
 */
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Database;
using DevExpress.XtraEditors;
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace AlmeDex.OBVARIX.Invoice.DashBoard {
	public class ViewValidateResultForm : DevExpress.XtraEditors.XtraForm {
		private DataModule dmodule;
		private string language;
		private string repStr = "";

		private System.ComponentModel.IContainer components;
		private DevExpress.XtraEditors.PanelControl panelControl1;
		private DevExpress.XtraEditors.SimpleButton btClose;
		private DevExpress.XtraRichEdit.RichEditControl reResult;
		private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;
		private DevExpress.XtraEditors.SimpleButton btSaveDocAs;
		private DevExpress.XtraEditors.SimpleButton btPrint;

		public XtraForm MainWindow;
		/// <summary>
		/// The HTML is only stored here and rendered in the Shown handler, so the editor stays
		/// empty until the form is displayed.
		/// </summary>
		public ViewValidateResultForm(string htmlText, DataModule dataModule, XtraForm xMainWindow = null) {
			// This is a static DevExpress setting, so it changes the default font for every later
			// form, not only this one.
			DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new System.Drawing.Font("Tahoma", 8.25F);
			InitializeComponent();
			this.repStr = htmlText;
			this.dmodule = dataModule;
			this.MainWindow = xMainWindow;
		}
		private void ViewValidateResultForm_Shown(object sender, EventArgs e) {
			defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
			// These defaults stay in place if the query returns null or no matching rows. A
			// language value other than italiano or english also leaves "it".
			this.language = "it";
			// Both configuration codes are put into one OR filter, so a single query fetches both
			// rows.
			List<DBTableObj> list = dmodule.dbTableCfg.Select("CODICE = " + DataModule.CFGSKINNAME.ToString() + " OR CODICE = " +
					DataModule.CFGLANGUAGE.ToString(), false, null);
			if (list != null) {
				foreach (DBTableObj obj in list) {
					if (Convert.ToInt32(obj.GetFieldValue("CODICE", false)) == DataModule.CFGSKINNAME) {
						defaultLookAndFeel1.LookAndFeel.SkinName = Convert.ToString(obj.GetFieldValue("SDATA", false));
					}
					if (Convert.ToInt32(obj.GetFieldValue("CODICE", false)) == DataModule.CFGLANGUAGE) {
						if (Convert.ToString(obj.GetFieldValue("SDATA", false)).ToLower().Equals("italiano")) {
							this.language = "it";
						} else if (Convert.ToString(obj.GetFieldValue("SDATA", false)).ToLower().Equals("english")) {
							this.language = "en";
						}
					}
				}
			}
			this.reResult.HtmlText = repStr;
			// Trace result to trace file
			System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy") + "] RiceviEmail (ViewValidateResultForm_Shown) ");
			System.Diagnostics.Trace.WriteLine("");
			System.Diagnostics.Trace.Indent();
			// Text is the plain-text form of the HTML just loaded, so the trace holds the report
			// without markup.
			System.Diagnostics.Trace.WriteLine(this.reResult.Text);
			System.Diagnostics.Trace.Unindent();
			MainDll.SetOpenedWindowsForm(Handle);
		}
		private void btClose_Click(object sender, EventArgs e) {
			this.Close();
			if (this.MainWindow != null)
				this.MainWindow.Focus();
		}
		private void btSaveDocAs_Click(object sender, EventArgs e) {
			this.reResult.SaveDocumentAs(this);
		}
		private void btPrint_Click(object sender, EventArgs e) {
			this.reResult.ShowPrintPreview();
		}
		private void ViewValidateResultForm_FormClosing(object sender, FormClosingEventArgs e) {
			// This undoes the registration made in the Shown handler.
			MainDll.CloseWindowsForm(this.Handle);
		}

		protected override void Dispose(bool disposing) {
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent() {
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ViewValidateResultForm));
			this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
			this.btPrint = new DevExpress.XtraEditors.SimpleButton();
			this.btSaveDocAs = new DevExpress.XtraEditors.SimpleButton();
			this.btClose = new DevExpress.XtraEditors.SimpleButton();
			this.reResult = new DevExpress.XtraRichEdit.RichEditControl();
			this.defaultLookAndFeel1 = new DevExpress.LookAndFeel.DefaultLookAndFeel(this.components);
			((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
			this.panelControl1.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelControl1
			// 
			this.panelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
			this.panelControl1.Controls.Add(this.btPrint);
			this.panelControl1.Controls.Add(this.btSaveDocAs);
			this.panelControl1.Controls.Add(this.btClose);
			this.panelControl1.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.panelControl1.Location = new System.Drawing.Point(0, 505);
			this.panelControl1.Name = "panelControl1";
			this.panelControl1.Size = new System.Drawing.Size(892, 32);
			this.panelControl1.TabIndex = 17;
			// 
			// btPrint
			// 
			this.btPrint.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
			this.btPrint.Dock = System.Windows.Forms.DockStyle.Right;
			this.btPrint.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.print_24;
			this.btPrint.Location = new System.Drawing.Point(622, 0);
			this.btPrint.Name = "btPrint";
			this.btPrint.Size = new System.Drawing.Size(90, 32);
			this.btPrint.TabIndex = 0;
			this.btPrint.Text = "Stampa";
			this.btPrint.Click += new System.EventHandler(this.btPrint_Click);
			// 
			// btSaveDocAs
			// 
			this.btSaveDocAs.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
			this.btSaveDocAs.Dock = System.Windows.Forms.DockStyle.Right;
			this.btSaveDocAs.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.save24x24;
			this.btSaveDocAs.Location = new System.Drawing.Point(712, 0);
			this.btSaveDocAs.Name = "btSaveDocAs";
			this.btSaveDocAs.Size = new System.Drawing.Size(90, 32);
			this.btSaveDocAs.TabIndex = 1;
			this.btSaveDocAs.Text = "Salva come";
			this.btSaveDocAs.Click += new System.EventHandler(this.btSaveDocAs_Click);
			// 
			// btClose
			// 
			this.btClose.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
			this.btClose.Dock = System.Windows.Forms.DockStyle.Right;
			this.btClose.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.undo24x24;
			this.btClose.Location = new System.Drawing.Point(802, 0);
			this.btClose.Name = "btClose";
			this.btClose.Size = new System.Drawing.Size(90, 32);
			this.btClose.TabIndex = 2;
			this.btClose.Text = "Chiudi";
			this.btClose.Click += new System.EventHandler(this.btClose_Click);
			// 
			// reResult
			// 
			this.reResult.Dock = System.Windows.Forms.DockStyle.Fill;
			this.reResult.Location = new System.Drawing.Point(0, 0);
			this.reResult.Name = "reResult";
			this.reResult.Options.AutoCorrect.ReplaceTextAsYouType = false;
			this.reResult.Options.ClipboardFormats.AllowHtml = true;
			this.reResult.Options.HorizontalRuler.Visibility = DevExpress.XtraRichEdit.RichEditRulerVisibility.Hidden;
			this.reResult.Options.VerticalRuler.Visibility = DevExpress.XtraRichEdit.RichEditRulerVisibility.Hidden;
			this.reResult.ReadOnly = true;
			this.reResult.Size = new System.Drawing.Size(892, 505);
			this.reResult.TabIndex = 19;
			this.reResult.Text = "richEditControl1";
			// 
			// defaultLookAndFeel1
			// 
			this.defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
			// 
			// ViewValidateResultForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(892, 537);
			this.Controls.Add(this.reResult);
			this.Controls.Add(this.panelControl1);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Name = "ViewValidateResultForm";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Fattura Elettronica Pro - Report validazione";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.ViewValidateResultForm_FormClosing);
			this.Shown += new System.EventHandler(this.ViewValidateResultForm_Shown);
			((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
			this.panelControl1.ResumeLayout(false);
			this.ResumeLayout(false);
		}

	}
}
