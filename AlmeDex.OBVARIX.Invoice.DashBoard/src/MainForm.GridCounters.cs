/*
 * Sets up and maintains the main form's grids, status bar and ribbon. A custom sort for the
 * invoice-sending tree list puts empty cells together, then compares either numeric totals or
 * dd/MM/yyyy dates. Status bar captions are filled from the counters that
 * dmodule.GetInvoiceCounter returns, and from the row count of whichever tree list belongs to the
 * selected tab. When the form is first shown it fills the year selectors and sets skin, language,
 * hub button captions and ribbon page visibility. It then either loads the charts for the current
 * month or runs the apply-filter handler, depending on tabControlMain.SelectedTabPage.
 */
#region MyRegion
using System;
using System.Drawing;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.DashBoard.Common;
using DevExpress.Spreadsheet;
using DevExpress.XtraTreeList;
using DevExpress.XtraRichEdit;
using DevExpress.XtraEditors;
using DevExpress.XtraPdfViewer;
using DevExpress.XtraReports.UI;
using DevExpress.XtraRichEdit.API.Native;
using Ionic.Zip;

using DevExpress.XtraCharts;
#endregion

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : DevExpress.XtraBars.Ribbon.RibbonForm
    {
        private void treeListInvioFE_CustomColumnSort(object sender, CustomColumnSortEventArgs e)
        {
            // When either cell is empty, the result depends on which cell is empty and on the sort
            // direction, and the two values are not compared. Two empty cells are equal.
            bool empty1 = String.IsNullOrEmpty(e.Node1.GetDisplayText(e.Column.AbsoluteIndex));
            bool empty2 = String.IsNullOrEmpty(e.Node2.GetDisplayText(e.Column.AbsoluteIndex));
            if (empty1 || empty2)
            {
                // Gives -1, 0 or 1 by which side is empty: an empty Node1 against a filled Node2
                // gives -1. The sign is flipped for descending order, and for any other SortOrder
                // e.Result is left untouched.
                int emptyCmp = empty1 == empty2 ? 0 : (empty1 ? -1 : 1);
                if (e.SortOrder==SortOrder.Ascending)
                    e.Result = emptyCmp;
                else if (e.SortOrder==SortOrder.Descending)
                    e.Result = -emptyCmp;

                return;
            }

            if (e.Column.Caption.ToLower().Contains("totale"))
                e.Result = (int)Math.Truncate(Convert.ToDouble(e.Node1.GetDisplayText(e.Column.AbsoluteIndex).Substring(0, e.Node1.GetDisplayText(e.Column.AbsoluteIndex).Length - 2))*100 -
                                 Convert.ToDouble(e.Node2.GetDisplayText(e.Column.AbsoluteIndex).Substring(0, e.Node2.GetDisplayText(e.Column.AbsoluteIndex).Length - 2))*100);
            else
                e.Result = DateTime.Compare(DateTime.ParseExact(e.Node1.GetDisplayText(e.Column.AbsoluteIndex), "dd/MM/yyyy", null), DateTime.ParseExact(e.Node2.GetDisplayText(e.Column.AbsoluteIndex), "dd/MM/yyyy", null));
        }

        private void btRefreshGrid_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Refreshing reloads through the same path as applying the filter, with btApplyFilter
            // passed as the sender.
            btApplyFilter_ItemClick(btApplyFilter, e);
        }

        private void btShowLogImportFE_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            ShowFEImportSvcForm ctlSvcForm = new ShowFEImportSvcForm(dmodule);
            // Reading Handle creates the window handle, so the form is registered in
            // MainDll.openForm before it is shown.
            MainDll.openForm.Add(ctlSvcForm.Handle);

            // With a positive ParentHandle the form is moved under that external window by
            // SetParent and shown without an owner. Otherwise it is shown owned by this form.
            if (ParentHandle > 0)
            {
                SetParent(ctlSvcForm.Handle, (IntPtr)ParentHandle);
                ctlSvcForm.Show();
            }
            else
                ctlSvcForm.Show(this);
        }

        private void UpdateInvoiceCounter(string year = "")
        {
            CInvoiceCounter filter = new CInvoiceCounter();

            // A return of 0 means success, and the counters are then read from the filter passed
            // by ref. The year defaults to an empty string.
            if (dmodule.GetInvoiceCounter(ref filter, null, year, false) == 0)
            {
                lStatusBarTOTFE.Caption = "Totale fatture attive : " + filter.TotFE.ToString();
                lStatusBarFETOSEND.Caption = "Totale fatture da inviare : " + filter.FEdaInviare.ToString();
                lStatusBarTOTFR.Caption = "Totale fatture passive : " + filter.TotFR.ToString();
                lStatusBarFRdaContab.Caption = "Totale fatture da contabilizzare : " + filter.FRdaContab.ToString();
                lbarStaticItemTotNSO.Caption = "Totale ordini NSO : " + filter.TotNSO.ToString();
            }
            else
            {
                // Any non-zero result shows n.d. for every counter, so stale numbers are not left
                // on the status bar.
                lStatusBarTOTFE.Caption = "Totale fatture attive : n.d.";
                lStatusBarFETOSEND.Caption = "Totale fatture da inviare : n.d.";
                lStatusBarTOTFR.Caption = "Totale fatture passive : n.d.";
                lStatusBarFRdaContab.Caption = "Totale fatture da contabilizzare : n.d.";
                lbarStaticItemTotNSO.Caption = "Totale ordini NSO : n.d.";
            }
        }

        private void UpdateGridElementCount()
        {
            TreeList grid = null;

            // Maps the selected tab to its tree list. A tab with no grid, such as the summary
            // page, falls to the else branch and shows n.d.
            if (tabControlMain.SelectedTabPage == xTabFirmaFatt)
                grid = treeListFirmaFatt;
            else if (tabControlMain.SelectedTabPage == xTabInviaFatt)
                grid = treeListInvioFE;
            else if (tabControlMain.SelectedTabPage == xtraTabFattInviareB2G)
                grid = treeListFattInvioPA;
            else if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
                grid = treeListFattRicevute;
            else if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
                grid = treeListNotifiche;
            else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                grid = treeListOrdNSO;
            else if (tabControlMain.SelectedTabPage == xtraTabAutoFatture)
                grid = treeListAutoFatture;
            else
            {
                lStatusBarFattInGriglia.Caption = "Fatture elencate in tabella : n.d.";
                return;
            }

            // Only the wording follows the tab: notifications, NSO orders, or invoices for every
            // other grid. The count is grid.Nodes.Count, the root-level node collection.
            if (tabControlMain.SelectedTabPage==xtraTabNotifiche)
                lStatusBarFattInGriglia.Caption = "Notifiche elencate in tabella : " + (grid.Nodes.Count).ToString();
            else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                lStatusBarFattInGriglia.Caption = "Ordini elencati in tabella : " + (grid.Nodes.Count).ToString();
            else
                lStatusBarFattInGriglia.Caption = "Fatture elencate in tabella : " + (grid.Nodes.Count).ToString();
        }


        private void MainForm_Shown(object sender, EventArgs e)
        {
            CheckItemVoidControlChart.Caption = "";

            // Collects the available years. The first entry becomes the default selection in both
            // selectors.
            List<string> ytmp = new List<string>();
           
            DPSLogger.WriteLog(DPSLogger.LogLevel.DBG, "Reperimento anni disponibili per filtro ");
            cbEditChartYear.Items.Clear();
            // "Tutti" always stays first in the chart year list, ahead of the fetched years.
            cbEditChartYear.Items.Add("Tutti");
            // Stand-alone configurations fetch years through GetYearListStandAlone. When the call
            // does not return 0 or the list is empty, the current year alone is used.
            if (((dmodule.ConfigData.IsStandAlone?dmodule.GetYearListStandAlone(ref ytmp) : dmodule.GetYearList(ref ytmp)) == 0) && ytmp.Count > 0)
            {
                foreach (string s in ytmp)
                {
                    mYear.Strings.Add(s);
                    cbEditChartYear.Items.Add(s);
                }
                mYear.Caption = "Anno rif. " + ytmp[0];
                cbChartYear.EditValue = ytmp[0];
            }
            else
            {
                mYear.Strings.Add(DateTime.Now.ToString("yyyy"));
                cbEditChartYear.Items.Add(DateTime.Now.ToString("yyyy"));
                mYear.Caption = "Anno rif. " + DateTime.Now.ToString("yyyy");
                cbChartYear.EditValue = DateTime.Now.ToString("yyyy");
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.DBG, "Set default skin");
            defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
            // The wait cursor covers the language switch and the initial data load until it is
            // reset at the end of the method.
            this.Cursor = Cursors.WaitCursor;

            DPSLogger.WriteLog(DPSLogger.LogLevel.DBG, "Prima di cambio lingua");
            switch_language();

            // On the NSO tab with either NSO hub option, only the receive button changes. Its
            // caption follows UseGenericHUB rather than the NSO-specific setting. Otherwise, when
            // UseHUB() holds, both the send and the receive buttons get hub icons and captions.
            bool isNSOGridTabPageShowing = (tabControlMain.SelectedTabPage == xtraTabOrdNSO);
            if (isNSOGridTabPageShowing && 
                (dmodule.ConfigData.NSOUseVarHub || dmodule.ConfigData.NSOUseGenericHUB))
            {
                btRiceviEmail.ImageOptions.Image = Properties.Resources.import;
                btRiceviEmail.Caption = dmodule.ConfigData.UseGenericHUB ? "Ricevi da HUB" : "Ricevi da Var Hub";
            }
            else if(dmodule.ConfigData.UseHUB())
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DBG, "Cambio icona bottone ricevi pec/hub");
                btSendEmail.ImageOptions.Image = Properties.Resources.export;
                btSendEmail.Caption = dmodule.ConfigData.UseGenericHUB ? "Invia ad HUB" : "Invia a Var Hub";

                btRiceviEmail.ImageOptions.Image = Properties.Resources.import;
                btRiceviEmail.Caption = dmodule.ConfigData.UseGenericHUB ? "Ricevi da HUB" : "Ricevi da Var Hub";
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.DBG, "Controllo visibilità bottone firma");
            // When the configured hub signs invoices itself, the local sign button is both hidden
            // and disabled.
            if (((dmodule.ConfigData.UseGenericHUB && dmodule.ConfigData.GenericHUBSign) ||
                 (dmodule.ConfigData.UseVARHUB && dmodule.ConfigData.VARHUBSign)))
            {
                barButtonFirma.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                barButtonFirma.Enabled = false;
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.DBG, "Settaggio visibilità filtri");
            // The summary tab shows only the chart ribbon page and hides the function and filter
            // pages and the status bar. Every other tab gets the reverse.
            bool isSummaryTabPageShowing = (tabControlMain.SelectedTabPage == xtraTabPageDashBoardSummary);
            ribbonPageFncSelect.Visible = !isSummaryTabPageShowing;
            ribbonPageSelectionFilter.Visible = !isSummaryTabPageShowing;
            ribbonPageChart.Visible = isSummaryTabPageShowing;
            ribbonStatusBar.Visible = !isSummaryTabPageShowing;

            if (isSummaryTabPageShowing)
            {
                DateTime now = DateTime.Now;
                DateTime firstDayOfMonth = new DateTime(now.Year, now.Month, 1);
                edDaDataChart.EditValue = firstDayOfMonth;
                // Adding one month to the 1st and stepping back one day gives the month's last
                // day, so a 30-day month ends on the 30th.
                edADataChart.EditValue = firstDayOfMonth.AddMonths(1).AddDays(-1);
                InsertDataIntoCharts();
            }
            else
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DBG, "Prima di chiamare la btApplyFilter_ItemClick");
                // Builds click arguments from the first link of btApplyFilter, so that button must
                // have at least one link when the form is shown.
                btApplyFilter_ItemClick(tabControlMain, new DevExpress.XtraBars.ItemClickEventArgs(btApplyFilter, btApplyFilter.Links[0]));
                DPSLogger.WriteLog(DPSLogger.LogLevel.DBG, "Dopo aver chiamato la btApplyFilter_ItemClick");
            }

            this.Cursor = Cursors.Default;
            DPSLogger.WriteLog(DPSLogger.LogLevel.DBG, "Termine visualizzazione pagina");
        }
    }
}
