/*
 * Shows one NSO protocol's customer endpoint and protocol data, lists the header records in the
 * NSO header table that can be linked to it, and on confirmation writes the link in one
 * transaction. The Shown handler first fills the read-only fields, then checks the data module and
 * endpoint, queries matching headers and loads them as checkable tree rows. The OK handler takes
 * the single checked row's IDTESTATA, updates that header, bumps its UPDCOUNT, inserts a history
 * row and commits, rolling back if any step fails. RetVal tells the caller how the dialog ended: 0
 * success, -4 write failure, -5 no database, -6 missing endpoint, -7 row load error, -8 user
 * abandoned.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.Database;
using DevExpress.XtraTreeList.Columns;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class FormAssociaOrdineNSO : XtraForm
    {
        private const int CP_NOCLOSE_BUTTON =0x200;

        #region variabili di classe
        /// <summary>
        /// Set to 0 by both constructors and again at the start of each confirmation, so a form
        /// closed after a successful commit reports 0; every error path overwrites it with a
        /// negative code.
        /// </summary>
        public int RetVal;

        private DataModule dataModule;
        private COrderNSOAssociation orderAssociation;
        #endregion


        /// <summary>
        /// ORs CP_NOCLOSE_BUTTON into the window class style, which removes the close command from
        /// the title bar, so the dialog is left through the Conferma or Annulla buttons and RetVal
        /// is always set by a handler.
        /// </summary>
        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams myCp = base.CreateParams;
                myCp.ClassStyle = myCp.ClassStyle | CP_NOCLOSE_BUTTON;
                return myCp;
            }
        }

        /// <summary>
        /// Sets no data module or association; the Shown handler reads both, so callers showing the
        /// dialog use the two-argument constructor.
        /// </summary>
        public FormAssociaOrdineNSO()
        {
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new Font("Tahoma", 8.25f);
            InitializeComponent();
            this.RetVal = 0;
            DPSLogger.AttachToLogger();
        }

        /// <summary>
        /// The data module is shared with the caller: its header and history table objects are
        /// reset and filled by this form, and the connection it holds must already be open when the
        /// form is shown.
        /// </summary>
        public FormAssociaOrdineNSO(DataModule dmodule, COrderNSOAssociation OrderAssociation)
        {
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new Font("Tahoma", 8.25f);
            InitializeComponent();
            this.dataModule = dmodule;
            this.RetVal = 0;
            DPSLogger.AttachToLogger();
            orderAssociation = OrderAssociation;
        }

        private void FormAssociaOrdineNSO_Shown(object sender, EventArgs e)
        {
            // With a schema the field shows "schema:IPA"; without one it shows only the IPA part.
            edEndPoint.Text = !String.IsNullOrEmpty(orderAssociation.endpointSchema) ? orderAssociation.endpointSchema + ":" + orderAssociation.endpointIPA : orderAssociation.endpointIPA;
            edProtTypeNum.Text = orderAssociation.tipoprotoc + " " + orderAssociation.numprotoc;

            try
            {
                // dataprotoc is read as yyyyMMdd: characters 6-7, 4-5 and 0-3 give day, month and
                // year, so an eight-digit value YYYYMMDD is shown as DD/MM/YYYY. A value shorter
                // than eight characters makes Substring throw, and the catch leaves the field
                // empty.
                edDataProtoc.Text = !String.IsNullOrEmpty(orderAssociation.dataprotoc) ? orderAssociation.dataprotoc.Substring(6, 2) + "/"+ orderAssociation.dataprotoc.Substring(4, 2) + "/" + orderAssociation.dataprotoc.Substring(0, 4) : "";
            } catch (Exception)
            {
                edDataProtoc.Text = "";
                
            }

            // Checked after the text fields are filled; both failures close the form before any
            // query runs, leaving RetVal at -5 or -6.
            if ((dataModule == null) || (!dataModule.dbConnection1.IsConnected))
            {
                WinControl.DPErrorMessage("Base dati non impostata o non connessa correttamente.", "Fattura Elettronica Pro");
                this.RetVal = -5;
                this.Close();
                return;
            }
            else if (String.IsNullOrEmpty(orderAssociation.endpointIPA) || String.IsNullOrEmpty(orderAssociation.endpointSchema))
            {
                WinControl.DPErrorMessage("Identificativo cliente non impostato.", "Fattura Elettronica Pro");
                this.RetVal = -6;
                this.Close();
                return;
            }

            // The header table object is shared through the data module, so its field values are
            // cleared before the select runs.
            dataModule.dbTableTestaNso.ClearAllFieldsValue();

            // Keeps the FILEXML column out of the selected fields, so the rows read here do not
            // carry that column.
            dataModule.dbTableTestaNso.SetSelectExcludedFields("FILEXML", true);

            // Doubling each single quote keeps the value inside the quoted literal of the
            // concatenated filter.
            string endpointSchema = orderAssociation.endpointSchema.Replace("'", "''");
            string endpointIPA = orderAssociation.endpointIPA.Replace("'", "''");
            CDataCursor tmpCursor = null;
            // SQL Server spells the substring function SUBSTRING, other databases here use SUBSTR;
            // both filters keep headers for this endpoint whose STATOORD has '3' as its eighth
            // character and whose STATO is 'S'.
            if (dataModule.dbTableTestaNso.dbConnection.DBMS.ToLower().Contains("sql server"))
            {
                tmpCursor = dataModule.dbTableTestaNso.Select2("ENDPTYPE = '" + endpointSchema + "' AND ENDPOINT = '" + endpointIPA + "' AND SUBSTRING(STATOORD, 8, 1) = '3' AND STATO = 'S'");
            } else
            {
                tmpCursor = dataModule.dbTableTestaNso.Select2("ENDPTYPE = '" + endpointSchema + "' AND ENDPOINT = '" + endpointIPA + "' AND SUBSTR(STATOORD, 8, 1) = '3' AND STATO = 'S'");
            }
            if (!tmpCursor.Eof)
            {
                Object val = null;
                DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Record trovati = " + tmpCursor.retList.Count.ToString());
                foreach (DBTableObj entry in tmpCursor.retList)
                {
                    try
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "IDTestata record = " + entry.GetFieldValue("IDTESTATA", false).ToString());
                        // The row array is sized to all five columns and filled by looking up each
                        // column's AbsoluteIndex by name, so the values land correctly even if the
                        // column order changes.
                        Object[] newRow = new Object[treeListOrder.Columns.Count];
                        newRow[treeListOrder.Columns["colNumOrd"].AbsoluteIndex] = (entry.GetFieldValue("NUMORD", false).ToString().Trim());
                        if ((val = entry.GetFieldValue("DATAORD", false)) != null)
                        {
                            // Same yyyyMMdd to DD/MM/YYYY conversion as the protocol date; a null
                            // or blank value gives an empty cell.
                            newRow[treeListOrder.Columns["colDataOrd"].AbsoluteIndex] = !String.IsNullOrEmpty(val.ToString().Trim()) ? val.ToString().Substring(6, 2) + "/" + val.ToString().Substring(4, 2) + "/" + val.ToString().Substring(0, 4) : "";
                        }
                        else
                        {
                            newRow[treeListOrder.Columns["colDataOrd"].AbsoluteIndex] = "";
                        }
                        if ((val = entry.GetFieldValue("DTRICORD", false)) != null)
                        {
                            newRow[treeListOrder.Columns["colDtRicOrd"].AbsoluteIndex] = !String.IsNullOrEmpty(val.ToString().Trim()) ? val.ToString().Substring(6, 2) + "/" + val.ToString().Substring(4, 2) + "/" + val.ToString().Substring(0, 4) : "";
                        }
                        else
                        {
                            newRow[treeListOrder.Columns["colDtRicOrd"].AbsoluteIndex] = "";
                        }
                        // The last two columns are not made visible in the designer, but they hold
                        // the status and the header ID that the OK handler reads back.
                        newRow[treeListOrder.Columns["colStatoOrdNSO"].AbsoluteIndex] = (entry.GetFieldValue("STATOORD", false));
                        newRow[treeListOrder.Columns["colIDTestata"].AbsoluteIndex] = (entry.GetFieldValue("IDTESTATA", false));
                        treeListOrder.Nodes.Add(newRow);
                    }
                    catch (Exception ex)
                    {
                        // A failing record is logged and skipped without adding a node; the loop
                        // goes on with the next record and RetVal becomes -7 while the form stays
                        // open.
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione : " + ex.Message);
                        this.RetVal = -7;
                    }
                }
            }
            else
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Nessun ordine associabile trovato per il cliente selezionato.");
                // With no matches the tree becomes a one-line message: the first column spans the
                // whole width, the two date columns are hidden, checkboxes and headers are turned
                // off and Conferma is disabled, so only Annulla can close the form.
                treeListOrder.Columns[0].Width = treeListOrder.Width;
                treeListOrder.Columns[1].Visible = false;
                treeListOrder.Columns[2].Visible = false;
                Object[] newRow = new Object[3];
                newRow[0] = "Nessun ordine associabile trovato per il cliente indicato.";
                newRow[1] = "";
                newRow[2] = "";
                treeListOrder.Nodes.Add(newRow);
                treeListOrder.OptionsBehavior.Editable = false;
                treeListOrder.OptionsView.ShowColumns = false;
                treeListOrder.OptionsView.ShowCheckBoxes = false;
                btOK.Enabled = false;
            }

        }

        private void btAnnulla_Click(object sender, EventArgs e)
        {
            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Operazione annullata dall'utente.");
            this.RetVal = -8;
            this.Close();
        }

        private void btOK_Click(object sender, EventArgs e)
        {
            this.RetVal = 0;
            // Exactly one checked node is required; zero or several lead to the question in the
            // else branch.
            List<DevExpress.XtraTreeList.Nodes.TreeListNode> selectedOrders = treeListOrder.GetAllCheckedNodes();
            if (selectedOrders.Count == 1)
            {
                // Reads the last column, which by the designer's column order is colIDTestata
                // (index 4 of 5). A blank ID skips all work and leaves the form open.
                string vIDTestata = selectedOrders[0].GetValue(treeListOrder.Columns.Count - 1).ToString().Trim();
                if (!String.IsNullOrEmpty(vIDTestata))
                {
                    dataModule.dbTableTestaNso.ClearAllFieldsValue();
                    // Fields set on the cleared table object are the only ones written by the
                    // Update below, scoped to the chosen IDTESTATA.
                    dataModule.dbTableTestaNso.SetFieldValue("STATOORD", "00000006");
                    dataModule.dbTableTestaNso.SetFieldValue("NUMTEDOC", orderAssociation.tdocnum);
                    dataModule.dbTableTestaNso.SetFieldValue("TIPOPROT", orderAssociation.tipoprotoc);
                    dataModule.dbTableTestaNso.SetFieldValue("NUMPROT", orderAssociation.numprotoc);
                    dataModule.dbTableTestaNso.SetFieldValue("DATAPROT", orderAssociation.dataprotoc);
                    IDbTransaction transaction = dataModule.dbTableTestaNso.dbConnection.StartTransaction();
                    // Update returns 0 on success, while ExecuteNoQuery signals success with 0 as
                    // well, so both checks treat a non-zero result as failure.
                    if (dataModule.dbTableTestaNso.Update("IDTESTATA = " + vIDTestata, transaction) == 0)
                    {
                        double retNum;
                        // UPDCOUNT is incremented in the same transaction, so a later rollback
                        // also undoes the counter change.
                        if (dataModule.dbTableTestaNso.ExecuteNoQuery("UPDATE " + dataModule.dbTableTestaNso.TableName.ToUpper() + " SET UPDCOUNT = UPDCOUNT + 1 WHERE IDTESTATA = " + vIDTestata, true, transaction) != 0)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento dei dati fallito: " + dataModule.lastSqlError + " (RetVal = -4)");
                            // On each failure the transaction is rolled back and the form stays
                            // open with RetVal -4, so the user can retry or cancel.
                            dataModule.dbTableTestaNso.dbConnection.DoRollBack(ref transaction);
                            this.RetVal = -4;
                            return;
                        }
                        // The new history row's IDRIGA is obtained through the same transaction,
                        // so it is taken under the same commit or rollback as the row it keys.
                        retNum = dataModule.GetNumber(1, transaction);
                        dataModule.dbTableRigheXml.ClearAllFieldsValue();
                        dataModule.dbTableRigheXml.SetFieldValue("IDTESTATA", vIDTestata);
                        dataModule.dbTableRigheXml.SetFieldValue("IDRIGA", retNum);
                        dataModule.dbTableRigheXml.SetFieldValue("STATOFAT","" );
                        dataModule.dbTableRigheXml.SetFieldValue("STATOFAT2", "00000006");
                        // The operation code is written as two uppercase hex digits, so an enum
                        // value of 10 is stored as "0A".
                        dataModule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.AssociazioneNSO).ToString("X2"));
                        dataModule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                        // DATA and ORA are two separate DateTime.Now reads; a call just around
                        // midnight can pair the time of one day with the date of the other.
                        dataModule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                        dataModule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                        dataModule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                        dataModule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);
                        dataModule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                        dataModule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Ordine registrato correttamente");
                        dataModule.dbTableRigheXml.SetFieldValue("UTENTEOP", dataModule.ConfigData.User);
                        dataModule.dbTableRigheXml.SetFieldValue("UTENTE", dataModule.ConfigData.User);
                        dataModule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                        if (dataModule.dbTableRigheXml.Insert(transaction) == 0)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Aggiornamento dati eseguito.");
                            // Commit happens only after the header update, the counter bump and
                            // the history insert all succeed; RetVal is still 0 from the start of
                            // the handler.
                            dataModule.dbTableTestaNso.dbConnection.DoCommit(ref transaction);
                            this.Close();
                        }
                        else
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento dei dati fallito: " + dataModule.lastSqlError + " (RetVal = -4)");
                            dataModule.dbTableTestaNso.dbConnection.DoRollBack(ref transaction);
                            this.RetVal = -4;
                            return;
                        }

                    }
                    else
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento dei dati fallito: " + dataModule.lastSqlError + " (RetVal = -4)");
                        dataModule.dbTableTestaNso.dbConnection.DoRollBack(ref transaction);
                        this.RetVal = -4;
                        return;
                    }
                }
            }
            else
            {
                // Answering Yes closes with RetVal -8, the same code as Annulla; answering No
                // keeps the dialog open for a new selection.
                if (WinControl.DPAskMessage("Nessun, o più di uno, ordine selezionato. Impossibile procedere. Abbandonare l'operazione?", "Fattura Elettronica Pro") == System.Windows.Forms.DialogResult.Yes)
                {
                    this.RetVal = -8;
                    this.Close();
                }
            }
        }
    }
}
