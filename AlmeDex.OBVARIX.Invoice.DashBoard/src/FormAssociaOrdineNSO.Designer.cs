namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    partial class FormAssociaOrdineNSO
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

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormAssociaOrdineNSO));
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.btOK = new DevExpress.XtraEditors.SimpleButton();
            this.btAnnulla = new DevExpress.XtraEditors.SimpleButton();
            this.labelControl4 = new DevExpress.XtraEditors.LabelControl();
            this.treeListOrder = new DevExpress.XtraTreeList.TreeList();
            this.colNumOrd = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colDataOrd = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colDtRicOrd = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colStatoOrdNSO = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colIDTestata = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.groupControl1 = new DevExpress.XtraEditors.GroupControl();
            this.edDataProtoc = new DevExpress.XtraEditors.TextEdit();
            this.labelControl3 = new DevExpress.XtraEditors.LabelControl();
            this.edProtTypeNum = new DevExpress.XtraEditors.TextEdit();
            this.labelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.edEndPoint = new DevExpress.XtraEditors.TextEdit();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.treeListOrder)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).BeginInit();
            this.groupControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edDataProtoc.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edProtTypeNum.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edEndPoint.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // panelControl1
            // 
            this.panelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl1.Controls.Add(this.btOK);
            this.panelControl1.Controls.Add(this.btAnnulla);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelControl1.Location = new System.Drawing.Point(0, 306);
            this.panelControl1.Margin = new System.Windows.Forms.Padding(0);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(402, 32);
            this.panelControl1.TabIndex = 18;
            // 
            // btOK
            // 
            this.btOK.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btOK.Dock = System.Windows.Forms.DockStyle.Right;
            this.btOK.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.checkmark_24;
            this.btOK.Location = new System.Drawing.Point(232, 0);
            this.btOK.Name = "btOK";
            this.btOK.Size = new System.Drawing.Size(85, 32);
            this.btOK.TabIndex = 1;
            this.btOK.Text = "Conferma";
            this.btOK.Click += new System.EventHandler(this.btOK_Click);
            // 
            // btAnnulla
            // 
            this.btAnnulla.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btAnnulla.Dock = System.Windows.Forms.DockStyle.Right;
            this.btAnnulla.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.undo24x24;
            this.btAnnulla.Location = new System.Drawing.Point(317, 0);
            this.btAnnulla.Name = "btAnnulla";
            this.btAnnulla.Size = new System.Drawing.Size(85, 32);
            this.btAnnulla.TabIndex = 0;
            this.btAnnulla.Text = "Annulla";
            this.btAnnulla.Click += new System.EventHandler(this.btAnnulla_Click);
            // 
            // labelControl4
            // 
            this.labelControl4.Location = new System.Drawing.Point(15, 138);
            this.labelControl4.Name = "labelControl4";
            this.labelControl4.Size = new System.Drawing.Size(78, 13);
            this.labelControl4.TabIndex = 22;
            this.labelControl4.Text = "Ordini associabili";
            // 
            // treeListOrder
            // 
            this.treeListOrder.Columns.AddRange(new DevExpress.XtraTreeList.Columns.TreeListColumn[] {
            this.colNumOrd,
            this.colDataOrd,
            this.colDtRicOrd,
            this.colStatoOrdNSO,
            this.colIDTestata});
            this.treeListOrder.Cursor = System.Windows.Forms.Cursors.Default;
            this.treeListOrder.Location = new System.Drawing.Point(12, 155);
            this.treeListOrder.Name = "treeListOrder";
            this.treeListOrder.OptionsLayout.AddNewColumns = false;
            this.treeListOrder.OptionsView.ShowButtons = false;
            this.treeListOrder.OptionsView.ShowCheckBoxes = true;
            this.treeListOrder.OptionsView.ShowIndicator = false;
            this.treeListOrder.Size = new System.Drawing.Size(378, 141);
            this.treeListOrder.TabIndex = 21;
            // 
            // colNumOrd
            // 
            this.colNumOrd.Caption = "Numero ordine";
            this.colNumOrd.FieldName = "colNumOrd";
            this.colNumOrd.Name = "colNumOrd";
            this.colNumOrd.OptionsColumn.AllowEdit = false;
            this.colNumOrd.OptionsColumn.AllowMove = false;
            this.colNumOrd.OptionsColumn.ReadOnly = true;
            this.colNumOrd.Visible = true;
            this.colNumOrd.VisibleIndex = 0;
            this.colNumOrd.Width = 129;
            // 
            // colDataOrd
            // 
            this.colDataOrd.Caption = "Data ordine";
            this.colDataOrd.FieldName = "colDataOrd";
            this.colDataOrd.Name = "colDataOrd";
            this.colDataOrd.OptionsColumn.AllowEdit = false;
            this.colDataOrd.OptionsColumn.AllowMove = false;
            this.colDataOrd.OptionsColumn.ReadOnly = true;
            this.colDataOrd.Visible = true;
            this.colDataOrd.VisibleIndex = 1;
            this.colDataOrd.Width = 88;
            // 
            // colDtRicOrd
            // 
            this.colDtRicOrd.Caption = "Data ricezione ordine";
            this.colDtRicOrd.FieldName = "colDtRicOrd";
            this.colDtRicOrd.Name = "colDtRicOrd";
            this.colDtRicOrd.OptionsColumn.AllowEdit = false;
            this.colDtRicOrd.OptionsColumn.AllowMove = false;
            this.colDtRicOrd.OptionsColumn.ReadOnly = true;
            this.colDtRicOrd.Visible = true;
            this.colDtRicOrd.VisibleIndex = 2;
            this.colDtRicOrd.Width = 119;
            // 
            // colStatoOrdNSO
            // 
            this.colStatoOrdNSO.Caption = "StatoFat";
            this.colStatoOrdNSO.FieldName = "colStatoOrdNSO";
            this.colStatoOrdNSO.Name = "colStatoOrdNSO";
            // 
            // colIDTestata
            // 
            this.colIDTestata.Caption = "IDTestata";
            this.colIDTestata.FieldName = "colIDTestata";
            this.colIDTestata.Name = "colIDTestata";
            // 
            // groupControl1
            // 
            this.groupControl1.Controls.Add(this.edDataProtoc);
            this.groupControl1.Controls.Add(this.labelControl3);
            this.groupControl1.Controls.Add(this.edProtTypeNum);
            this.groupControl1.Controls.Add(this.labelControl2);
            this.groupControl1.Controls.Add(this.edEndPoint);
            this.groupControl1.Controls.Add(this.labelControl1);
            this.groupControl1.Location = new System.Drawing.Point(13, 12);
            this.groupControl1.Name = "groupControl1";
            this.groupControl1.Size = new System.Drawing.Size(377, 111);
            this.groupControl1.TabIndex = 23;
            this.groupControl1.Text = "Dati ordine";
            // 
            // edDataProtoc
            // 
            this.edDataProtoc.Location = new System.Drawing.Point(142, 76);
            this.edDataProtoc.Name = "edDataProtoc";
            this.edDataProtoc.Properties.ReadOnly = true;
            this.edDataProtoc.Size = new System.Drawing.Size(230, 20);
            this.edDataProtoc.TabIndex = 26;
            // 
            // labelControl3
            // 
            this.labelControl3.Location = new System.Drawing.Point(5, 79);
            this.labelControl3.Name = "labelControl3";
            this.labelControl3.Size = new System.Drawing.Size(79, 13);
            this.labelControl3.TabIndex = 25;
            this.labelControl3.Text = "Data  protocollo ";
            // 
            // edProtTypeNum
            // 
            this.edProtTypeNum.Location = new System.Drawing.Point(142, 50);
            this.edProtTypeNum.Name = "edProtTypeNum";
            this.edProtTypeNum.Properties.ReadOnly = true;
            this.edProtTypeNum.Size = new System.Drawing.Size(230, 20);
            this.edProtTypeNum.TabIndex = 24;
            // 
            // labelControl2
            // 
            this.labelControl2.Location = new System.Drawing.Point(5, 53);
            this.labelControl2.Name = "labelControl2";
            this.labelControl2.Size = new System.Drawing.Size(124, 13);
            this.labelControl2.TabIndex = 23;
            this.labelControl2.Text = "Tipo e numero  protocollo ";
            // 
            // edEndPoint
            // 
            this.edEndPoint.Location = new System.Drawing.Point(142, 24);
            this.edEndPoint.Name = "edEndPoint";
            this.edEndPoint.Properties.ReadOnly = true;
            this.edEndPoint.Size = new System.Drawing.Size(230, 20);
            this.edEndPoint.TabIndex = 22;
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(5, 27);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(97, 13);
            this.labelControl1.TabIndex = 21;
            this.labelControl1.Text = "Identificativo cliente";
            // 
            // FormAssociaOrdineNSO
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(402, 338);
            this.Controls.Add(this.groupControl1);
            this.Controls.Add(this.labelControl4);
            this.Controls.Add(this.treeListOrder);
            this.Controls.Add(this.panelControl1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormAssociaOrdineNSO";
            this.Text = "Fattura Elettronica PRO";
            this.Shown += new System.EventHandler(this.FormAssociaOrdineNSO_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.treeListOrder)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).EndInit();
            this.groupControl1.ResumeLayout(false);
            this.groupControl1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edDataProtoc.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edProtTypeNum.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edEndPoint.Properties)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraEditors.PanelControl panelControl1;
        private DevExpress.XtraEditors.SimpleButton btOK;
        private DevExpress.XtraEditors.SimpleButton btAnnulla;
        private DevExpress.XtraEditors.LabelControl labelControl4;
        private DevExpress.XtraTreeList.TreeList treeListOrder;
        private DevExpress.XtraTreeList.Columns.TreeListColumn colNumOrd;
        private DevExpress.XtraTreeList.Columns.TreeListColumn colDataOrd;
        private DevExpress.XtraTreeList.Columns.TreeListColumn colDtRicOrd;
        private DevExpress.XtraTreeList.Columns.TreeListColumn colStatoOrdNSO;
        private DevExpress.XtraTreeList.Columns.TreeListColumn colIDTestata;
        private DevExpress.XtraEditors.GroupControl groupControl1;
        private DevExpress.XtraEditors.TextEdit edProtTypeNum;
        private DevExpress.XtraEditors.LabelControl labelControl2;
        private DevExpress.XtraEditors.TextEdit edEndPoint;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraEditors.TextEdit edDataProtoc;
        private DevExpress.XtraEditors.LabelControl labelControl3;
    }
}
