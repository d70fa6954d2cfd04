/*
 * Handles a ribbon button that passes one checked invoice's NUMMOVCO value to MainDll.CanFire as
 * event 10. The active tab decides which of five tree lists is read, exactly one node must be
 * checked there, and the value in that node's last column is used as IDTESTATA to find its row in
 * dmodule.dbTableTestaXml. Each problem is logged to DPSLogger and Trace and shown in a message
 * box rather than thrown. An unknown tab, a wrong checked count, a lookup that does not return
 * exactly one row, or an empty NUMMOVCO all stop before the event is fired.
 */
#region Namespaces

using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.Diagnostics;
using System.Linq;

using AlmeDex.OBVARIX.Invoice;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.Database;

using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors;
using DevExpress.Utils;
using DevExpress.XtraCharts;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraTab;
using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Nodes;

#endregion

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : DevExpress.XtraBars.Ribbon.RibbonForm
    {
        private void btRevisionePNIVA_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Inizio funzione");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btRevisionePNIVA - Inizio funzione");
            
            // Stays null only on the else branch, which returns, so every later use has a tree
            // list.
            TreeList tmpTreeList = null;
            if (tabControlMain.SelectedTabPage == xTabFirmaFatt)
            {
                tmpTreeList = treeListFirmaFatt;
            }
            else if (tabControlMain.SelectedTabPage == xTabInviaFatt)
            {
                tmpTreeList = treeListInvioFE;
            }
            else if (tabControlMain.SelectedTabPage == xtraTabFattInviareB2G)
            {
                tmpTreeList = treeListFattInvioPA;
            }
            else if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
            {
                tmpTreeList = treeListFattRicevute;
            }
            else if (tabControlMain.SelectedTabPage == xtraTabAutoFatture)
            {
                tmpTreeList = treeListAutoFatture;
            }
            else
            {
                // Any other tab has no invoice list, so it is reported with the same message as an
                // empty selection.
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, NoNodeSelected);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btRevisionePNIVA - " + NoNodeSelected);
                WinControl.DPErrorMessage(NoNodeSelected, "Fattura Elettronica Pro");
                return;
            }
            // Only checked nodes count; a focused or highlighted node that is not checked is
            // ignored.
            List<TreeListNode> tmpSelectedNodes = tmpTreeList.GetAllCheckedNodes();
            // More than one checked node is refused rather than sending only the first.
            if (tmpSelectedNodes.Count > 1)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Selezionare un'unica fattura!");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btRevisionePNIVA - Selezionare un'unica fattura!");
                WinControl.DPErrorMessage("Selezionare un'unica fattura!", "Fattura Elettronica Pro");
                return;
            }
            else if (tmpSelectedNodes.Count == 0)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, NoNodeSelected);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btRevisionePNIVA - " + NoNodeSelected);
                WinControl.DPErrorMessage(NoNodeSelected, "Fattura Elettronica Pro");
                return;
            }
            // The record key is taken from the last column of the node, so the tree's column
            // layout must keep the key column at the end. For example, a cell holding " 123 " is
            // trimmed and gives the filter "IDTESTATA = 123".
            List<DBTableObj> tmpEleTestaXml = dmodule.dbTableTestaXml.Select("IDTESTATA = " + tmpSelectedNodes[0].GetValue(tmpTreeList.Columns.Count - 1).ToString().Trim());
            string tmpNUMMOVCO = "";
            // Requires exactly one match: zero rows, several rows or a null list all go to the
            // else branch below.
            if (tmpEleTestaXml != null && tmpEleTestaXml.Count == 1)
            {
                tmpNUMMOVCO = tmpEleTestaXml[0].GetFieldValue("NUMMOVCO").ToString().Trim();
                // The value is trimmed before the check, so a blank-only value is treated as
                // missing and only an informational message is shown.
                if (string.IsNullOrEmpty(tmpNUMMOVCO))
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Registrazione non revisionabile per assenza dell'informazione di collegamento alla contabilità!");
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btRevisionePNIVA - Registrazione non revisionabile per assenza dell'informazione di collegamento alla contabilità!");
                    WinControl.DPMessage("Registrazione non revisionabile per assenza dell'informazione di collegamento alla contabilità!", "Fattura Elettronica Pro");
                }
                else
                {
                    // Exceptions from the host call are caught and shown to the user; the debug
                    // line after FireEvent runs only when the call returns normally.
                    try
                    {
                        MainDll.CanFire.FireEvent(10, tmpNUMMOVCO, 0);
                        DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "FireEvent 10 - params : " + tmpNUMMOVCO);
                    }
                    catch (Exception ex)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Collegamento a OBVARIX, rilevata eccezione: " + ex.Message);
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btRevisionePNIVA - Collegamento a OBVARIX, rilevata eccezione: " + ex.Message);
                        WinControl.DPErrorMessage("Collegamento a OBVARIX, rilevata eccezione: " + ex.Message, "Fattura Elettronica Pro");
                    }
                }
            }
            else
            {
                // Reached when the header lookup does not yield exactly one row.
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Impossibile reperire i dati del documento, operazione interrotta!");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btRevisionePNIVA - Impossibile reperire i dati del documento, operazione interrotta!");
                WinControl.DPErrorMessage("Impossibile reperire i dati del documento, operazione interrotta!", "Fattura Elettronica Pro");
            }
            // The closing log runs after the success path and after the handled failures inside
            // the lookup branch, but not after the early returns above.
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Fine funzione");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btRevisionePNIVA - Fine funzione");
        }
    }
}
