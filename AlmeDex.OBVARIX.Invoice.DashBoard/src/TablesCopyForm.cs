/*
 * Copies one table, or all of them, to a target database that is reached through an ODBC data
 * source. The caller passes a DataModule and two lists, one of table names and one of
 * descriptions, matched by index. On load, the descriptions fill the list box below a leading
 * "TUTTE" row. On run, the form checks the connection fields and the selection, then builds an
 * ODBC connection string. It passes that string, the chosen table name and the action index to
 * DataModule.TableCopy and shows the outcome in a message box.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using AlmeDex.OBVARIX.DashBoard.Common;
using DevExpress.XtraEditors;

namespace AlmeDex.OBVARIX.Invoice.DashBoard {
	public class TablesCopyForm :DevExpress.XtraEditors.XtraForm {

		/// <summary>
		/// Holds the names passed to TableCopy; entry n matches entry n of TablesDescription.
		/// </summary>
		private List<string> TablesName;
		private List<string> TablesDescription;
		/// <summary>
		/// Provides the skin name on load and performs the copy itself.
		/// </summary>
		private DataModule idataModule;

		private System.ComponentModel.IContainer components;
		private DevExpress.XtraEditors.ListBoxControl listTables;
		private DevExpress.XtraEditors.RadioGroup rgAction;
		private DevExpress.XtraEditors.LabelControl labelControl2;
		private DevExpress.XtraEditors.PanelControl panelControl1;
		private DevExpress.XtraEditors.SimpleButton btEsegui;
		private DevExpress.XtraEditors.SimpleButton btCancel;
		private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;
		private DevExpress.XtraEditors.GroupControl groupControl1;
		private DevExpress.XtraEditors.ButtonEdit btPwd;
		private DevExpress.XtraEditors.LabelControl labelControl3;
		private DevExpress.XtraEditors.TextEdit edUid;
		private DevExpress.XtraEditors.LabelControl labelControl4;
		private DevExpress.XtraEditors.TextEdit edODBC;
		private DevExpress.XtraEditors.LabelControl labelControl5;

		/// <summary>
		/// The lists are copied, so later changes to the caller's lists do not shift the
		/// row-to-table mapping.
		/// </summary>
		public TablesCopyForm(DataModule dmodule, List<string> tablesName, List<string> tablesDescription) {
			// This is set before InitializeComponent, so the font is already in place when the
			// editors are created.
			DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new System.Drawing.Font("Tahoma", 8.25F);
			InitializeComponent();
			TablesName = new List<string>();
			TablesDescription = new List<string>();

			TablesName.AddRange(tablesName);
			TablesDescription.AddRange(tablesDescription);
			idataModule = dmodule;
		}

		private void TablesCopyForm_Load(object sender, EventArgs e) {
			// The configured skin replaces the fixed skin that InitializeComponent assigns.
			defaultLookAndFeel1.LookAndFeel.SkinName = idataModule.ConfigData.SkinName;
			// Clearing first makes sure "TUTTE" sits at row 0, which the index mapping in
			// btEsegui_Click depends on.
			listTables.Items.Clear();
			listTables.Items.Add("TUTTE");
			foreach (string s in TablesDescription) {
				listTables.Items.Add(s);
			}
		}

		private void TablesCopyForm_FormClosing(object sender, FormClosingEventArgs e) {
			// This runs on every close, both through btCancel_Click and through the window's own
			// close button.
			MainDll.CloseWindowsForm(this.Handle);
		}


		private void btCancel_Click(object sender, EventArgs e) {
			this.Close();
		}

		/// <summary>
		/// Validates the input, resolves the table name, builds the connection string and calls
		/// TableCopy, in that order; any failed check returns before the database is touched.
		/// </summary>
		private void btEsegui_Click(object sender, EventArgs e) {

			// An empty string means every field passed; each failed check puts its message here.
			string str = "";

			// The checks run in order ODBC name, user, password, so only the first missing field
			// is reported.
			if (string.IsNullOrEmpty(edODBC.Text)) {
				str = "Nome ODBC (database di FEP) non impostato.";
			} else if (string.IsNullOrEmpty(edUid.Text)) {
				str = "Nome utente non impostato.";
			} else if (string.IsNullOrEmpty(btPwd.Text)) {
				str = "Password utente non impostata.";
			}
			if (!string.IsNullOrEmpty(str)) {
				Invoice.DashBoard.WinControls.WinControl.DPErrorMessage(str, "Fattura Elettronica Pro");
				return;
			}

			// A negative index means no row is selected, which includes the "TUTTE" row never
			// having been picked.
			if (listTables.SelectedIndex < 0) {
				Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Nessuna tabella selezionata.", "Fattura Elettronica Pro");
				return;
			}

			// The wait cursor stays up while TableCopy runs, and both the failure and success
			// paths set it back to the default.
			this.Cursor = Cursors.WaitCursor;
			// Row 0 is the "TUTTE" entry added on load, so row n maps to TablesName[n - 1] and row
			// 0 sends "*". This holds only while TablesName and TablesDescription stay in the same
			// order and length.
			string tName = (listTables.SelectedIndex == 0) ? "*" : TablesName[listTables.SelectedIndex - 1];
			// The builder quotes and escapes the DSN, user and password, so a value holding ';' or
			// '=' cannot add extra connection keywords.
			System.Data.Odbc.OdbcConnectionStringBuilder csb = new System.Data.Odbc.OdbcConnectionStringBuilder();
			csb.Dsn = edODBC.Text;
			csb["UID"] = edUid.Text;
			csb["PWD"] = btPwd.Text;
			string ConnString = csb.ConnectionString;

			// The action is the radio index: 0 creates the table only, 1 copies data only, 2 does
			// both. A nonzero return from TableCopy counts as failure.
			if (idataModule.TableCopy(ConnString ,tName, rgAction.SelectedIndex) != 0) {
				// The cursor is reset before each message box so the wait cursor does not stay up
				// behind the dialog.
				this.Cursor = Cursors.Default;
				Invoice.DashBoard.WinControls.WinControl.DPErrorMessage(
					"Si sono verificati errori nella copia delle tabelle. " + Environment.NewLine +
					"Maggiori informazioni sono disponibili nel file %ALLUSERSPROFILE%\\AlmeDexOBVARIX\\DPSLogger\\FEPsql.err",
						"Fattura Elettronica Pro");
				return;
			}
			this.Cursor = Cursors.Default;
			// This message is reached only when TableCopy returns 0.
			Invoice.DashBoard.WinControls.WinControl.DPMessage("Operazione completata con successo.", "Fattura Elettronica Pro");
		}

		private void btPwd_Click(object sender, EventArgs e) {
			// The glyph button toggles masking, so each click shows or hides the password in turn.
			btPwd.Properties.UseSystemPasswordChar = !btPwd.Properties.UseSystemPasswordChar;
		}

		/// <summary>
		/// Disposing components also releases defaultLookAndFeel1, the only component
		/// InitializeComponent registers in that container.
		/// </summary>
		protected override void Dispose(bool disposing) {
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// The designer defaults are action 2 (create the table and copy the data) and a masked
		/// password that btPwd_Click toggles.
		/// </summary>
		private void InitializeComponent() {
			this.components = new System.ComponentModel.Container();
			DevExpress.XtraEditors.Controls.EditorButtonImageOptions editorButtonImageOptions1 = new DevExpress.XtraEditors.Controls.EditorButtonImageOptions();
			DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject1 = new DevExpress.Utils.SerializableAppearanceObject();
			DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject2 = new DevExpress.Utils.SerializableAppearanceObject();
			DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject3 = new DevExpress.Utils.SerializableAppearanceObject();
			DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject4 = new DevExpress.Utils.SerializableAppearanceObject();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TablesCopyForm));
			this.listTables = new DevExpress.XtraEditors.ListBoxControl();
			this.rgAction = new DevExpress.XtraEditors.RadioGroup();
			this.labelControl2 = new DevExpress.XtraEditors.LabelControl();
			this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
			this.btEsegui = new DevExpress.XtraEditors.SimpleButton();
			this.btCancel = new DevExpress.XtraEditors.SimpleButton();
			this.defaultLookAndFeel1 = new DevExpress.LookAndFeel.DefaultLookAndFeel(this.components);
			this.groupControl1 = new DevExpress.XtraEditors.GroupControl();
			this.btPwd = new DevExpress.XtraEditors.ButtonEdit();
			this.labelControl3 = new DevExpress.XtraEditors.LabelControl();
			this.edUid = new DevExpress.XtraEditors.TextEdit();
			this.labelControl4 = new DevExpress.XtraEditors.LabelControl();
			this.edODBC = new DevExpress.XtraEditors.TextEdit();
			this.labelControl5 = new DevExpress.XtraEditors.LabelControl();
			((System.ComponentModel.ISupportInitialize)(this.listTables)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.rgAction.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
			this.panelControl1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.groupControl1)).BeginInit();
			this.groupControl1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.btPwd.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.edUid.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.edODBC.Properties)).BeginInit();
			this.SuspendLayout();
			// 
			// listTables
			// 
			this.listTables.Location = new System.Drawing.Point(12, 12);
			this.listTables.Name = "listTables";
			this.listTables.Size = new System.Drawing.Size(328, 231);
			this.listTables.TabIndex = 0;
			// 
			// rgAction
			// 
			this.rgAction.EditValue = 2;
			this.rgAction.Location = new System.Drawing.Point(349, 162);
			this.rgAction.Name = "rgAction";
			this.rgAction.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
			this.rgAction.Properties.Appearance.Options.UseBackColor = true;
			this.rgAction.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
				new DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Solo creazione tabella"),
				new DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Solo copia dati"),
				new DevExpress.XtraEditors.Controls.RadioGroupItem(2, "Creazione tabella e copia dati")});
			this.rgAction.Size = new System.Drawing.Size(259, 81);
			this.rgAction.TabIndex = 3;
			// 
			// labelControl2
			// 
			this.labelControl2.Location = new System.Drawing.Point(349, 143);
			this.labelControl2.Name = "labelControl2";
			this.labelControl2.Size = new System.Drawing.Size(76, 13);
			this.labelControl2.TabIndex = 4;
			this.labelControl2.Text = "Azioni disponibili";
			// 
			// panelControl1
			// 
			this.panelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
			this.panelControl1.Controls.Add(this.btEsegui);
			this.panelControl1.Controls.Add(this.btCancel);
			this.panelControl1.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.panelControl1.Location = new System.Drawing.Point(0, 259);
			this.panelControl1.Margin = new System.Windows.Forms.Padding(0);
			this.panelControl1.Name = "panelControl1";
			this.panelControl1.Size = new System.Drawing.Size(625, 32);
			this.panelControl1.TabIndex = 17;
			// 
			// btEsegui
			// 
			this.btEsegui.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
			this.btEsegui.Dock = System.Windows.Forms.DockStyle.Right;
			this.btEsegui.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.icons8_progredire_24_2;
			this.btEsegui.Location = new System.Drawing.Point(475, 0);
			this.btEsegui.Name = "btEsegui";
			this.btEsegui.Size = new System.Drawing.Size(75, 32);
			this.btEsegui.TabIndex = 1;
			this.btEsegui.Text = "Esegui";
			this.btEsegui.Click += new System.EventHandler(this.btEsegui_Click);
			// 
			// btCancel
			// 
			this.btCancel.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
			this.btCancel.Dock = System.Windows.Forms.DockStyle.Right;
			this.btCancel.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.undo24x24;
			this.btCancel.Location = new System.Drawing.Point(550, 0);
			this.btCancel.Name = "btCancel";
			this.btCancel.Size = new System.Drawing.Size(75, 32);
			this.btCancel.TabIndex = 0;
			this.btCancel.Text = "Annulla";
			this.btCancel.Click += new System.EventHandler(this.btCancel_Click);
			// 
			// defaultLookAndFeel1
			// 
			this.defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
			// 
			// groupControl1
			// 
			this.groupControl1.Controls.Add(this.btPwd);
			this.groupControl1.Controls.Add(this.labelControl3);
			this.groupControl1.Controls.Add(this.edUid);
			this.groupControl1.Controls.Add(this.labelControl4);
			this.groupControl1.Controls.Add(this.edODBC);
			this.groupControl1.Controls.Add(this.labelControl5);
			this.groupControl1.Location = new System.Drawing.Point(346, 12);
			this.groupControl1.Name = "groupControl1";
			this.groupControl1.Size = new System.Drawing.Size(270, 119);
			this.groupControl1.TabIndex = 18;
			this.groupControl1.Text = "Dati connessione database bersaglio";
			// 
			// btPwd
			// 
			this.btPwd.Location = new System.Drawing.Point(97, 84);
			this.btPwd.Name = "btPwd";
			editorButtonImageOptions1.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.eye_16;
			this.btPwd.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
				new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, true, true, false, editorButtonImageOptions1, new DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), serializableAppearanceObject1, serializableAppearanceObject2, serializableAppearanceObject3, serializableAppearanceObject4, "", null, null, DevExpress.Utils.ToolTipAnchor.Default)});
			this.btPwd.Properties.UseSystemPasswordChar = true;
			this.btPwd.Size = new System.Drawing.Size(157, 22);
			this.btPwd.TabIndex = 7;
			this.btPwd.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.btPwd_Click);
			// 
			// labelControl3
			// 
			this.labelControl3.Location = new System.Drawing.Point(13, 87);
			this.labelControl3.Name = "labelControl3";
			this.labelControl3.Size = new System.Drawing.Size(46, 13);
			this.labelControl3.TabIndex = 5;
			this.labelControl3.Text = "Password";
			// 
			// edUid
			// 
			this.edUid.Location = new System.Drawing.Point(97, 58);
			this.edUid.Name = "edUid";
			this.edUid.Size = new System.Drawing.Size(157, 20);
			this.edUid.TabIndex = 4;
			// 
			// labelControl4
			// 
			this.labelControl4.Location = new System.Drawing.Point(13, 61);
			this.labelControl4.Name = "labelControl4";
			this.labelControl4.Size = new System.Drawing.Size(33, 13);
			this.labelControl4.TabIndex = 3;
			this.labelControl4.Text = "Utente";
			// 
			// edODBC
			// 
			this.edODBC.Location = new System.Drawing.Point(97, 32);
			this.edODBC.Name = "edODBC";
			this.edODBC.Size = new System.Drawing.Size(157, 20);
			this.edODBC.TabIndex = 2;
			// 
			// labelControl5
			// 
			this.labelControl5.Location = new System.Drawing.Point(13, 35);
			this.labelControl5.Name = "labelControl5";
			this.labelControl5.Size = new System.Drawing.Size(58, 13);
			this.labelControl5.TabIndex = 1;
			this.labelControl5.Text = "Nome ODBC";
			// 
			// TablesCopyForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(625, 291);
			this.Controls.Add(this.groupControl1);
			this.Controls.Add(this.panelControl1);
			this.Controls.Add(this.labelControl2);
			this.Controls.Add(this.rgAction);
			this.Controls.Add(this.listTables);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Location = new System.Drawing.Point(25, 25);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "TablesCopyForm";
			this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			this.Text = "Duplicazione tabelle FEP";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.TablesCopyForm_FormClosing);
			this.Load += new System.EventHandler(this.TablesCopyForm_Load);
			((System.ComponentModel.ISupportInitialize)(this.listTables)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.rgAction.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
			this.panelControl1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.groupControl1)).EndInit();
			this.groupControl1.ResumeLayout(false);
			this.groupControl1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.btPwd.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.edUid.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.edODBC.Properties)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

	}
}
