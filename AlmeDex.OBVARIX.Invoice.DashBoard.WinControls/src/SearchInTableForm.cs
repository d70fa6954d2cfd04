/*
 * Runs a modal search dialog over a database table described by a DBTableObj. When the form is
 * first shown, the table's field list is turned into a radio list of searchable fields and a set
 * of tree-list columns. When the search box loses focus or Enter is pressed, a SELECT with a
 * database-specific row limit is built and run through the table's connection, with the typed text
 * as a parameter, and the rows fill the tree list. Double-clicking a row copies its values into
 * ReturnObject by field name, sets DialogResult to OK and closes the form.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace AlmeDex.OBVARIX.Invoice.DashBoard.WinControls
{
	public class SearchInTableForm : DevExpress.XtraEditors.XtraForm
	{
		/// <summary>
		/// The default font is set process-wide before InitializeComponent so the controls created
		/// there use it. The skin passed in then replaces the skin name set by the designer.
		/// </summary>
		public SearchInTableForm(string skinName, AlmeDex.OBVARIX.Database.DBTableObj dBTable)
		{
			DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new Font("Tahoma", 8.25f);
			InitializeComponent();
			this.defaultLookAndFeel1.LookAndFeel.SkinName = skinName;
			this.table = dBTable;
			this.ReturnObject = new Dictionary<string, object>();
		}

		private void SearchInTableForm_Shown(object sender, EventArgs e)
		{
			// With no table, nothing is built; the other handlers read the table without checking
			// it.
			if (this.table == null)
				return;
			this.rgSearchFor.Properties.Items.Clear();
			int cnt = 0;
			int maxTextLen = 0;
			// Only fields that are neither auto-increment nor unsearchable become radio items, in
			// field order. A radio index therefore counts only those fields and is not an index
			// into Fields.
			for (int i = 0; i < this.table.Fields.Count; i++)
			{
				if (!this.table.Fields[i].IsAutoIncrementable && this.table.Fields[i].IsSearchable)
				{
					DevExpress.XtraEditors.Controls.RadioGroupItem radioGroupItem = new DevExpress.XtraEditors.Controls.RadioGroupItem();
					radioGroupItem.Description = this.table.Fields[i].DisplayName;
					this.rgSearchFor.Properties.Items.Add(radioGroupItem);
					maxTextLen = (this.table.Fields[i].DisplayName.Length > maxTextLen ? this.table.Fields[i].DisplayName.Length : maxTextLen);
					cnt++;
				}
			}
			// Height is the item count times a default RadioButton height. Width is half the
			// longest display name times the width of "W", using integer division: a 21-character
			// name and a 10 px "W" give 21/2*10 = 100 px.
			this.rgSearchFor.Height = cnt * new RadioButton().Height;
			this.rgSearchFor.Width = (maxTextLen / 2 * TextRenderer.MeasureText("W", new Font("Tahoma", 7.8f, FontStyle.Regular)).Width);
			this.edSearchStr.Left = this.rgSearchFor.Left + this.rgSearchFor.Width + 5;
			// Until a field is chosen, the box's width and MaxLength come from the first field's
			// StringSize.
			this.edSearchStr.Width = this.table.Fields[0].StringSize / 2 * TextRenderer.MeasureText("W", new Font("Tahoma", this.Font.Size, FontStyle.Regular)).Width;
			this.edSearchStr.Refresh();
			this.edSearchStr.Properties.MaxLength = this.table.Fields[0].StringSize;
			// The criterion combo is placed after the box's maximum width, 300 px, so later
			// resizes of the box never overlap it.
			this.cbCriterio.Left = this.edSearchStr.Left + this.edSearchStr.MaximumSize.Width + 5;
			this.cbSoloAttivi.Left = this.rgSearchFor.Left + this.rgSearchFor.Width + 5;
			// Replaces the designer's start value of 10. Index 0 selects the ">=" criterion.
			this.edMaxRec.Value = 100M;
			this.cbCriterio.SelectedIndex = 0;
			this.Text = this.table.TableDescription;
			int treeListWidth = 0;
			int i2 = 0;
			// Every non-auto-increment field gets a column in field order, the same order the
			// SELECT lists them, so node value positions line up with columns. IsSearchViewable
			// only hides a column.
			while (i2 < this.table.Fields.Count)
			{
				if (!this.table.Fields[i2].IsAutoIncrementable)
				{
					DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn = this.treeList1.Columns.Add();
					treeListColumn.Caption = this.table.Fields[i2].DisplayName;
					treeListColumn.Width = this.table.Fields[i2].StringSize / 2 * TextRenderer.MeasureText("W", new Font("Tahoma", 7.8f, FontStyle.Regular)).Width;
					treeListWidth += treeListColumn.Width;
					treeListColumn.Visible = this.table.Fields[i2].IsSearchViewable;
				}
				i2++;
			}
			// Total column width 1000 gives a form width of 1010, which is over 600 and so is
			// halved to 505.
			base.Width = treeListWidth + 10;
			if (Width > 600)
				this.Width = this.Width / 2;
			for (int i3 = 0; i3 < this.treeList1.Columns.Count; i3++)
			{
				int colWidth = this.treeList1.Columns[i3].Width;
				// Each column becomes its width times its share of the total: 200 px out of 1000
				// becomes 200*0.2 = 40 px.
				this.treeList1.Columns[i3].Width = Convert.ToInt32(Math.Round(colWidth * (colWidth * 1f / treeListWidth)));
			}
		}

		/// <summary>
		/// Resizes and re-limits the search box for the field whose DisplayName matches the chosen
		/// item; with duplicate names the last match wins.
		/// </summary>
		private void rgSearchFor_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (this.rgSearchFor.SelectedIndex < 0)
				return;
			for (int i = 0; i < this.table.Fields.Count; i++)
			{
				if (!this.table.Fields[i].IsAutoIncrementable && this.table.Fields[i].IsSearchable)
				{
					if (this.rgSearchFor.Properties.Items[this.rgSearchFor.SelectedIndex].Description.Equals(this.table.Fields[i].DisplayName))
					{
						this.edSearchStr.Width = (this.table.Fields[i].StringSize / 2 * TextRenderer.MeasureText("W", new Font("Tahoma", 7.8f, FontStyle.Regular)).Width);
						this.edSearchStr.Properties.MaxLength = this.table.Fields[i].StringSize;
					}
				}
			}
		}

		private void edSearchStr_Leave(object sender, EventArgs e)
		{
			string sqlQuery = "SELECT ";
			// SQL Server takes its row limit as TOP n right after SELECT; the other databases get
			// theirs at the end.
			if (this.table.dbConnection.DBMS.ToLower().Contains("sql server"))
				sqlQuery = sqlQuery + "TOP " + this.edMaxRec.Value.ToString() + " ";
			int searchFieldIndex = -1;
			List<object> searchValues = new List<object>();
			// searchFieldIndex is an index into Fields, found by matching DisplayName, and stays
			// -1 when no radio item is selected.
			for (int i = 0; i < this.table.Fields.Count; i++)
			{
				if (this.table.Fields[i].IsAutoIncrementable == false)
					sqlQuery += this.table.Fields[i].Name + ", ";
				if (this.table.Fields[i].IsAutoIncrementable == false && this.table.Fields[i].IsSearchable)
				{
					if (this.rgSearchFor.SelectedIndex >= 0)
					{
						if (this.rgSearchFor.Properties.Items[this.rgSearchFor.SelectedIndex].Description.Equals(this.table.Fields[i].DisplayName))
						{
							searchFieldIndex = i;
						}
					}
				}
			}
			// Drops the trailing ", " left by the loop.
			sqlQuery = sqlQuery.Substring(0, sqlQuery.Length - 2);
			if (searchFieldIndex >= 0)
			{
				sqlQuery = sqlQuery + " FROM ";
				sqlQuery = sqlQuery + this.table.TableName.ToUpper() + " WHERE ";
				// FurtherSearchField is inserted as written, joined to the search condition with
				// AND.
				if (string.IsNullOrEmpty(this.table.FurtherSearchField))
					sqlQuery = sqlQuery + "UPPER(" + this.table.Fields[searchFieldIndex].Name + ") ";
				else
					sqlQuery = sqlQuery + this.table.FurtherSearchField + " AND UPPER(" + this.table.Fields[searchFieldIndex].Name + ") ";
				// the typed text goes to the query as a parameter
				string searchText = this.edSearchStr.Text.ToUpper().Replace("'", "`");
				// The text is upper-cased to match UPPER(column). "Inizia per" turns "AB" into
				// "AB%", and "Contiene" turns it into "%AB%". Any other index adds no operator.
				switch (this.cbCriterio.SelectedIndex)
				{
					case 0:
						sqlQuery = sqlQuery + ">= ? ";
						searchValues.Add(searchText);
						break;
					case 1:
						sqlQuery = sqlQuery + "<= ? ";
						searchValues.Add(searchText);
						break;
					case 2:
						sqlQuery = sqlQuery + "LIKE ? ";
						searchValues.Add(searchText + "%");
						break;
					case 3:
						sqlQuery = sqlQuery + "LIKE ? ";
						searchValues.Add("%" + searchText + "%");
						break;
				}
				if (this.cbSoloAttivi.Checked)
					sqlQuery += " AND STATO ='S' ";
			}
			else
			{
				sqlQuery += " FROM ";
				if (this.cbSoloAttivi.Checked)
					sqlQuery = sqlQuery + this.table.TableName.ToUpper() + " WHERE STATO = 'S' ";
				else
					sqlQuery = sqlQuery + this.table.TableName.ToUpper() + " ";
			}
			// grouped and ordered by the chosen field; with none chosen the rows come as the table holds them
			if (searchFieldIndex >= 0)
			{
				// Grouping by every listed column merges identical rows; the result is ordered by
				// the chosen field.
				sqlQuery += "GROUP BY ";
				for (int j = 0; j < this.table.Fields.Count; j++)
				{
					if (this.table.Fields[j].IsAutoIncrementable == false && this.rgSearchFor.SelectedIndex >= 0)
						sqlQuery = sqlQuery + this.table.Fields[j].Name + ", ";
				}
				sqlQuery = sqlQuery.Substring(0, sqlQuery.Length - 2) + " ";
				sqlQuery = sqlQuery + "ORDER BY " + this.table.Fields[searchFieldIndex].Name + " ";
			}

			// With 100 records this appends "LIMIT 100" or "FETCH FIRST 100 ROWS ONLY".
			if (this.table.dbConnection.DBMS.ToLower().Contains("mysql") || this.table.dbConnection.DBMS.ToLower().Contains("postgresql")
				|| this.table.dbConnection.DBMS.ToLower().Contains("sqlite") || this.table.dbConnection.DBMS.ToLower().Contains("mariadb"))
				sqlQuery = sqlQuery + "LIMIT " + this.edMaxRec.Value.ToString() + " ";
			else if (this.table.dbConnection.DBMS.ToLower().Contains("db2"))
				sqlQuery = sqlQuery + "FETCH FIRST " + this.edMaxRec.Value.ToString() + " ROWS ONLY ";

			// Oracle wraps the whole query and filters on ROWNUM outside it, so the limit applies
			// after the ORDER BY.
			if (this.table.dbConnection.DBMS.ToLower().Contains("oracle"))
				sqlQuery = "SELECT * FROM (" + sqlQuery + ") " + "WHERE ROWNUM <= " + this.edMaxRec.Value.ToString() + " ";

			IDataReader dataReader = null;
			// A return value of 0 is treated as success. The parameters are bound to the "?"
			// markers in order.
			if (this.table.dbConnection.GetDataFromQuery(sqlQuery, ref dataReader, searchValues.ToArray()) == 0)
			{
				DataSet dataSet = new DataSet();
				DataTable dataTable = new DataTable();
				dataTable.Load(dataReader);
				dataSet.Tables.Add(dataTable);
				this.treeList1.Nodes.Clear();
				if (dataSet.Tables.Count > 0)
				{
					List<object> list = new List<object>();
					foreach (DataRow dataRow in dataSet.Tables[0].Rows)
					{
						list.Clear();
						// Each cell becomes a trimmed string, so the values later copied from the
						// tree list are strings.
						for (int j = 0; j < dataRow.ItemArray.Count<object>(); j++)
						{
							list.Add(dataRow.ItemArray[j].ToString().Trim());
						}
						this.treeList1.Nodes.Add(list.ToArray());
					}
					list.Clear();
				}

				// After each successful search, ReturnObject holds one null entry for each
				// non-auto-increment field, to be filled on selection.
				this.ReturnObject.Clear();
				for (int j2 = 0; j2 < this.table.Fields.Count; j2++)
				{
					if (!this.table.Fields[j2].IsAutoIncrementable)
					{
						this.ReturnObject.Add(this.table.Fields[j2].Name, null);
					}
				}
			}
			else
			{
				WinControl.DPErrorMessage("Impossibile reperire i dati richiesti.", "Fattura Elettronica Pro");
			}
		}

		/// <summary>
		/// Enter runs the same search as leaving the box, then moves focus to the grid.
		/// </summary>
		private void edSearchStr_KeyPress(object sender, KeyPressEventArgs e)
		{
			if (e.KeyChar == '\r')
			{
				this.edSearchStr_Leave(sender, new EventArgs());
				this.dataGridView1.Focus();
			}
		}

		private void dataGridView1_DoubleClick(object sender, EventArgs e)
		{
			// Copies only fields that are viewable in search, looking up grid cells by field name.
			if (dataGridView1.SelectedRows.Count > 0)
			{
				DataGridViewRow dataGridViewRow = this.dataGridView1.SelectedRows[0];
				for (int i = 0; i < this.table.Fields.Count; i++)
				{
					if (!this.table.Fields[i].IsAutoIncrementable && this.table.Fields[i].IsSearchViewable)
						this.ReturnObject[this.table.Fields[i].Name] = dataGridViewRow.Cells[this.table.Fields[i].Name].Value;
				}
				DialogResult = DialogResult.OK;
				Close();
			}
		}

		private void treeList1_DoubleClick(object sender, EventArgs e)
		{
			DevExpress.XtraTreeList.TreeList tl = (sender as DevExpress.XtraTreeList.TreeList);
			// A hit test at the mouse position means double-clicking a header or empty space
			// selects nothing and leaves the form open.
			Point treePoint = (sender as DevExpress.XtraTreeList.TreeList).PointToClient(Control.MousePosition);
			DevExpress.XtraTreeList.TreeListHitInfo info = tl.CalcHitInfo(treePoint);
			if (info.Node != null)
			{
				for (int i = 0; i < this.table.Fields.Count; i++)
				{
					if (!this.table.Fields[i].IsAutoIncrementable)
					{
						for (int col = 0; col < this.treeList1.Columns.Count; col++)
						{
							// A column's position equals its value's position in the node, so
							// matching the caption to DisplayName finds the value.
							if (this.treeList1.Columns[col].GetCaption().Equals(this.table.Fields[i].DisplayName))
							{
								this.ReturnObject[this.table.Fields[i].Name] = info.Node.GetValue(col);
							}
						}
					}
				}
				DialogResult = DialogResult.OK;
				Close();
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SearchInTableForm));
			this.defaultLookAndFeel1 = new DevExpress.LookAndFeel.DefaultLookAndFeel();
			this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
			this.label1 = new System.Windows.Forms.Label();
			this.edMaxRec = new DevExpress.XtraEditors.SpinEdit();
			this.cbSoloAttivi = new DevExpress.XtraEditors.CheckEdit();
			this.edSearchStr = new DevExpress.XtraEditors.TextEdit();
			this.cbCriterio = new DevExpress.XtraEditors.ComboBoxEdit();
			this.rgSearchFor = new DevExpress.XtraEditors.RadioGroup();
			this.panelControl2 = new DevExpress.XtraEditors.PanelControl();
			this.treeList1 = new DevExpress.XtraTreeList.TreeList();
			this.dataGridView1 = new System.Windows.Forms.DataGridView();
			((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
			this.panelControl1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.edMaxRec.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.cbSoloAttivi.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.edSearchStr.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.cbCriterio.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.rgSearchFor.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.panelControl2)).BeginInit();
			this.panelControl2.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.treeList1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
			base.SuspendLayout();
			this.defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
			this.panelControl1.Controls.Add(this.label1);
			this.panelControl1.Controls.Add(this.edMaxRec);
			this.panelControl1.Controls.Add(this.cbSoloAttivi);
			this.panelControl1.Controls.Add(this.edSearchStr);
			this.panelControl1.Controls.Add(this.cbCriterio);
			this.panelControl1.Controls.Add(this.rgSearchFor);
			this.panelControl1.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelControl1.Location = new System.Drawing.Point(0, 0);
			this.panelControl1.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
			this.panelControl1.Name = "panelControl1";
			this.panelControl1.Size = new System.Drawing.Size(576, 105);
			this.panelControl1.TabIndex = 7;
			this.label1.Location = new System.Drawing.Point(313, 63);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(178, 16);
			this.label1.TabIndex = 12;
			this.label1.Text = "Numero massimo record ritornati";
			this.edMaxRec.EditValue = new decimal(new int[]
			{
				10,
				0,
				0,
				0
			});
			this.edMaxRec.Location = new System.Drawing.Point(497, 57);
			this.edMaxRec.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
			this.edMaxRec.Name = "edMaxRec";
			this.edMaxRec.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[]
			{
				new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)
			});
			this.edMaxRec.Properties.IsFloatValue = false;
			this.edMaxRec.Properties.Mask.EditMask = "N00";
			this.edMaxRec.Properties.MaxValue = new decimal(new int[]
			{
				500,
				0,
				0,
				0
			});
			this.edMaxRec.Properties.MinValue = new decimal(new int[]
			{
				10,
				0,
				0,
				0
			});
			this.edMaxRec.Size = new System.Drawing.Size(65, 20);
			this.edMaxRec.TabIndex = 11;
			this.cbSoloAttivi.EditValue = true;
			this.cbSoloAttivi.Location = new System.Drawing.Point(105, 60);
			this.cbSoloAttivi.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
			this.cbSoloAttivi.Name = "cbSoloAttivi";
			this.cbSoloAttivi.Properties.Caption = "Escludi non attivi";
			this.cbSoloAttivi.Size = new System.Drawing.Size(108, 19);
			this.cbSoloAttivi.TabIndex = 10;
			this.edSearchStr.Location = new System.Drawing.Point(105, 28);
			this.edSearchStr.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
			this.edSearchStr.MaximumSize = new System.Drawing.Size(300, 0);
			this.edSearchStr.MinimumSize = new System.Drawing.Size(43, 20);
			this.edSearchStr.Name = "edSearchStr";
			this.edSearchStr.Properties.ValidateOnEnterKey = true;
			this.edSearchStr.Size = new System.Drawing.Size(43, 20);
			this.edSearchStr.TabIndex = 9;
			this.edSearchStr.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.edSearchStr_KeyPress);
			this.edSearchStr.Leave += new System.EventHandler(this.edSearchStr_Leave);
			this.cbCriterio.Location = new System.Drawing.Point(444, 28);
			this.cbCriterio.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
			this.cbCriterio.Name = "cbCriterio";
			this.cbCriterio.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[]
			{
				new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)
			});
			this.cbCriterio.Properties.Items.AddRange(new object[]
			{
				"Maggiore uguale",
				"Minore uguale",
				"Inizia per",
				"Contiene"
			});
			this.cbCriterio.Size = new System.Drawing.Size(118, 20);
			this.cbCriterio.TabIndex = 8;
			this.rgSearchFor.Location = new System.Drawing.Point(16, 28);
			this.rgSearchFor.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
			this.rgSearchFor.Name = "rgSearchFor";
			this.rgSearchFor.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
			this.rgSearchFor.Properties.Appearance.Options.UseBackColor = true;
			this.rgSearchFor.Size = new System.Drawing.Size(60, 41);
			this.rgSearchFor.TabIndex = 7;
			this.rgSearchFor.SelectedIndexChanged += new System.EventHandler(this.rgSearchFor_SelectedIndexChanged);
			this.panelControl2.Controls.Add(this.treeList1);
			this.panelControl2.Controls.Add(this.dataGridView1);
			this.panelControl2.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelControl2.Location = new System.Drawing.Point(0, 105);
			this.panelControl2.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
			this.panelControl2.Name = "panelControl2";
			this.panelControl2.Size = new System.Drawing.Size(576, 377);
			this.panelControl2.TabIndex = 8;
			this.treeList1.Appearance.HeaderPanel.Font = new System.Drawing.Font("Tahoma", 9f);
			this.treeList1.Appearance.HeaderPanel.Options.UseFont = true;
			this.treeList1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.treeList1.Location = new System.Drawing.Point(2, 2);
			this.treeList1.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
			this.treeList1.Name = "treeList1";
			this.treeList1.OptionsBehavior.Editable = false;
			this.treeList1.OptionsBehavior.ReadOnly = true;
			this.treeList1.OptionsCustomization.AllowColumnMoving = false;
			this.treeList1.OptionsSelection.EnableAppearanceFocusedCell = false;
			this.treeList1.OptionsSelection.UseIndicatorForSelection = true;
			this.treeList1.OptionsView.ShowRoot = false;
			this.treeList1.Size = new System.Drawing.Size(572, 373);
			this.treeList1.TabIndex = 4;
			this.treeList1.DoubleClick += new System.EventHandler(this.treeList1_DoubleClick);
			this.dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dataGridView1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.dataGridView1.Location = new System.Drawing.Point(2, 2);
			this.dataGridView1.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
			this.dataGridView1.Name = "dataGridView1";
			this.dataGridView1.ReadOnly = true;
			this.dataGridView1.RowTemplate.Height = 24;
			this.dataGridView1.Size = new System.Drawing.Size(572, 373);
			this.dataGridView1.TabIndex = 3;
			this.dataGridView1.Visible = false;
			this.dataGridView1.DoubleClick += new System.EventHandler(this.dataGridView1_DoubleClick);
			base.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			base.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.AutoSize = true;
			base.ClientSize = new System.Drawing.Size(576, 482);
			base.Controls.Add(this.panelControl2);
			base.Controls.Add(this.panelControl1);
			base.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
			base.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
			base.MaximizeBox = false;
			base.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(592, 521);
			base.Name = "SearchInTableForm";
			base.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "SearchInTableForm";
			this.Shown += new System.EventHandler(this.SearchInTableForm_Shown);
			((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
			this.panelControl1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.edMaxRec.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.cbSoloAttivi.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.edSearchStr.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.cbCriterio.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.rgSearchFor.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.panelControl2)).EndInit();
			this.panelControl2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.treeList1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
			base.ResumeLayout(false);
		}

		[DllImport("user32.dll")]
		private static extern bool SetProcessDPIAware();

		private AlmeDex.OBVARIX.Database.DBTableObj table;

		/// <summary>
		/// Maps field names to the values of the chosen row; callers should read it only after
		/// DialogResult is OK.
		/// </summary>
		public Dictionary<string, object> ReturnObject;

		private IContainer components;

		private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;

		private DevExpress.XtraEditors.PanelControl panelControl1;

		private System.Windows.Forms.Label label1;

		private DevExpress.XtraEditors.SpinEdit edMaxRec;

		private DevExpress.XtraEditors.CheckEdit cbSoloAttivi;

		private DevExpress.XtraEditors.TextEdit edSearchStr;

		private DevExpress.XtraEditors.ComboBoxEdit cbCriterio;

		private DevExpress.XtraEditors.RadioGroup rgSearchFor;

		private DevExpress.XtraEditors.PanelControl panelControl2;

		private DataGridView dataGridView1;

		private DevExpress.XtraTreeList.TreeList treeList1;
	}
}
