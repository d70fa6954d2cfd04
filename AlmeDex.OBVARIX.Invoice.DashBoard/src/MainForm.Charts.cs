/*
 * Fills the dashboard's doughnut charts with document counts and opens a filtered list window when
 * a chart slice is clicked. InsertDataIntoCharts reads the chart date range, asks
 * dmodule.GetInvoiceCounter to fill a CInvoiceCounter, and rebuilds the points of the FE charts
 * (chartControlFE1/FE2) and FR charts (chartControlFR1/FR2). The config flags SummarySplitFE1Chart
 * and ConfermaDaContabilizzare decide how many points each series gets and in what order. The
 * refresh and filter-off ribbon buttons both call InsertDataIntoCharts. The mouse-click handler
 * turns a clicked point's argument text back into a type code and status label, so those label
 * strings must match the ones used when the points are added.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.Xml.Serialization;
using System.Runtime.InteropServices;

using AlmeDex.OBVARIX.DashBoard.Common;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : DevExpress.XtraBars.Ribbon.RibbonForm
    {

        #region logic for charts

        /// <summary>
        /// Rebuilds every chart series from one counter fetch; each series is cleared before points
        /// are added, so repeated calls do not pile up points. Colors are set by point index after
        /// the adds, so any change to the number or order of Add calls must be matched in the
        /// index-based color lines, or an index past the end will throw.
        /// </summary>
        private void InsertDataIntoCharts()
        {
            // Filled in place by GetInvoiceCounter through the ref parameter.
            CInvoiceCounter ic = new CInvoiceCounter();
            CFilterValueChart filter = new CFilterValueChart();
            // A date becomes an eight-digit yyyyMMdd string; with no date picked the bound is an
            // empty string, as after the filter-off button clears both editors.
            filter.fromDate = edDaDataChart.EditValue != null
                                ? ((DateTime)edDaDataChart.EditValue).ToString("yyyyMMdd")
                                : "";
            filter.toDate = edADataChart.EditValue != null
                                ? ((DateTime)edADataChart.EditValue).ToString("yyyyMMdd")
                                : "";

            // The charts are only touched when GetInvoiceCounter returns 0; any other result
            // leaves every chart as it was.
            if (dmodule.GetInvoiceCounter(ref ic, filter, null, true) == 0)
            {
                // With all FE counts at zero the FE1 rings are emptied and the FE2 series is
                // hidden; the FE1 series visibility flags are left as they were.
                if (ic.CheckIsAllFEZero())
                {
                    //Hide charts
                    chartControlFE1.Series[0].Points.Clear();
                    chartControlFE1.Series[1].Points.Clear();
                    chartControlFE1.Series[2].Points.Clear();

                    chartControlFE2.Series[0].Points.Clear();
                    chartControlFE2.Series[0].Visible = false;
                }
                else
                {
                    // SummarySplitFE1Chart off selects a single FE1 ring; on selects the extra
                    // rings in series 1 and 2.
                    if (!dmodule.ConfigData.SummarySplitFE1Chart)
                    {
                        //SINGLE CHART FOR FE INVOICES
                        //DATA FOR FIRST CHART------------------------------------
                        chartControlFE1.Series[0].Points.Clear();
                        
                        // These argument strings double as keys for chartControlFE1_MouseClick,
                        // which matches them case-insensitively.
                        chartControlFE1.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Documenti emessi", ic.FEricevutaConsegna));
                        chartControlFE1.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Documenti scartati", ic.FEnotificaScarto));
                        chartControlFE1.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Documenti mancata consegna", ic.FEmancataConsegna));
                        chartControlFE1.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Documenti attesa notifica", ic.FEattesaNotifica));
                        chartControlFE1.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Documenti da inviare", ic.FEdaInviare));
                        
                        // Colors follow the add order: index 0 is the first point added above.
                        chartControlFE1.Series[0].Points[0].Color = Color.FromArgb(35, 60, 152);
                        chartControlFE1.Series[0].Points[1].Color = Color.FromArgb(47, 114, 195);
                        chartControlFE1.Series[0].Points[2].Color = Color.FromArgb(113, 148, 232);
                        chartControlFE1.Series[0].Points[3].Color = Color.FromArgb(150, 178, 241);
                        chartControlFE1.Series[0].Points[4].Color = Color.FromArgb(172, 237, 241);
                        
                        // Single-chart mode leaves only series 0 visible in FE1.
                        chartControlFE1.Series[1].Points.Clear();
                        chartControlFE1.Series[2].Points.Clear();
                        chartControlFE1.Series[1].Visible = false;
                        chartControlFE1.Series[2].Visible = false;
                        ((DevExpress.XtraCharts.PieSeriesView)((DevExpress.XtraCharts.NestedDoughnutSeriesView)((DevExpress.XtraCharts.SeriesBase)chartControlFE1.Series[0]).View)).TotalLabel.Visible = true;
                        ((DevExpress.XtraCharts.PieSeriesView)((DevExpress.XtraCharts.NestedDoughnutSeriesView)((DevExpress.XtraCharts.SeriesBase)chartControlFE1.Series[0]).View)).TotalLabel.TextPattern = "Totale doc. " + ic.TotFE.ToString();
                        

                        //DATA FOR SECOND CHART -------------------------------------
                        chartControlFE2.Series[0].Visible = true;
                        // The second FE chart lists the same five counts in reverse order,
                        // followed by TotFE as its sixth point.
                        chartControlFE2.Series[0].Points.Clear();
                        
                        chartControlFE2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Documenti da inviare", ic.FEdaInviare));
                        chartControlFE2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Documenti in attesa notifica", ic.FEattesaNotifica));
                        chartControlFE2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Documenti mancata consegna", ic.FEmancataConsegna));
                        chartControlFE2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Documenti scartate", ic.FEnotificaScarto));
                        chartControlFE2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Documenti emesse", ic.FEricevutaConsegna));
                        // No click case matches this total label, so clicking it leads to inv_tipo
                        // -1 and an empty status in the click handler.
                        chartControlFE2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Totale doc.", ic.TotFE));
                        

                        // Indexes 5 and 4 are the total and the delivered count; 3 to 0 run back
                        // to the first point added.
                        chartControlFE2.Series[0].Points[5].Color = Color.FromArgb(150, 178, 241);
                        chartControlFE2.Series[0].Points[4].Color = Color.FromArgb(172, 237, 241);

                        chartControlFE2.Series[0].Points[3].Color = Color.FromArgb(5, 127, 114);
                        chartControlFE2.Series[0].Points[2].Color = Color.FromArgb(7, 167, 159);
                        chartControlFE2.Series[0].Points[1].Color = Color.FromArgb(87, 200, 194);
                        chartControlFE2.Series[0].Points[0].Color = Color.FromArgb(172, 220, 216);
                    }
                    else
                    {
                        //DOUBLE CHART FOR FE INVOICES
                        //DATA FOR FIRST CHART------------------------------------
                        chartControlFE1.Series[0].Points.Clear();
                        
                        // Same five outer points as the single-chart branch, but with a different
                        // palette.
                        chartControlFE1.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Documenti emessi", ic.FEricevutaConsegna));
                        chartControlFE1.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Documenti scartati", ic.FEnotificaScarto));
                        chartControlFE1.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Documenti mancata consegna", ic.FEmancataConsegna));
                        chartControlFE1.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Documenti attesa notifica", ic.FEattesaNotifica));
                        chartControlFE1.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Documenti da inviare", ic.FEdaInviare));
                        

                        chartControlFE1.Series[0].Points[0].Color = Color.FromArgb(179, 151, 170);
                        chartControlFE1.Series[0].Points[1].Color = Color.FromArgb(220, 140, 140);
                        chartControlFE1.Series[0].Points[2].Color = Color.FromArgb(198, 198, 198);
                        chartControlFE1.Series[0].Points[3].Color = Color.FromArgb(220, 200, 180);
                        chartControlFE1.Series[0].Points[4].Color = Color.FromArgb(214, 214, 212);

                        ((DevExpress.XtraCharts.PieSeriesView)((DevExpress.XtraCharts.NestedDoughnutSeriesView)((DevExpress.XtraCharts.SeriesBase)chartControlFE1.Series[0]).View)).TotalLabel.Visible = true;
                        ((DevExpress.XtraCharts.PieSeriesView)((DevExpress.XtraCharts.NestedDoughnutSeriesView)((DevExpress.XtraCharts.SeriesBase)chartControlFE1.Series[0]).View)).TotalLabel.TextPattern = "Totale doc. " + ic.TotFE.ToString();
                        

                        chartControlFE1.Series[1].Points.Clear();
                        // The second ring subtracts the PA counts from the overall ones; for
                        // example FEricevutaConsegna 10, FE_PAaccettata 3 and
                        // FE_PAdecorrenzaTermini 2 give 10 - (3 + 2) = 5 in this slice.
                        chartControlFE1.Series[1].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture emesse", ic.FEricevutaConsegna - (ic.FE_PAaccettata + ic.FE_PAdecorrenzaTermini)));
                        // Rejections drop FE_PArifiutata; for example FEnotificaScarto 7 with
                        // FE_PArifiutata 2 gives 5.
                        chartControlFE1.Series[1].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture scartate", ic.FEnotificaScarto - ic.FE_PArifiutata));
                        chartControlFE1.Series[1].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture mancata consegna", ic.FEmancataConsegna - ic.FE_PAmancataConsegna));
                        // Waiting and to-send counts are taken whole, with nothing subtracted.
                        chartControlFE1.Series[1].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture in attesa notifica", ic.FEattesaNotifica));
                        chartControlFE1.Series[1].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture da inviare", ic.FEdaInviare));
                        chartControlFE1.Series[1].Points[0].Color = Color.FromArgb(35, 60, 152);
                        chartControlFE1.Series[1].Points[1].Color = Color.FromArgb(47, 114, 195);
                        chartControlFE1.Series[1].Points[2].Color = Color.FromArgb(113, 148, 232);
                        chartControlFE1.Series[1].Points[3].Color = Color.FromArgb(150, 178, 241);
                        chartControlFE1.Series[1].Points[4].Color = Color.FromArgb(172, 237, 241);

                        ((DevExpress.XtraCharts.PieSeriesView)((DevExpress.XtraCharts.NestedDoughnutSeriesView)((DevExpress.XtraCharts.SeriesBase)chartControlFE1.Series[0]).View)).TotalLabel.Visible = true;
                        ((DevExpress.XtraCharts.PieSeriesView)((DevExpress.XtraCharts.NestedDoughnutSeriesView)((DevExpress.XtraCharts.SeriesBase)chartControlFE1.Series[0]).View)).TotalLabel.TextPattern = "Totale doc. " + ic.TotFE.ToString();
                        
                        // Series 2 is cleared first so that it holds no stale points when it is
                        // hidden.
                        chartControlFE1.Series[2].Points.Clear();
                        // The PA ring is shown only when at least one of the four PA counts is
                        // non-zero.
                        if (ic.FE_PAaccettata == 0
                            && ic.FE_PArifiutata == 0
                            && ic.FE_PAmancataConsegna == 0
                            && ic.FE_PAdecorrenzaTermini == 0
                            )
                        {
                            chartControlFE1.Series[2].Visible = false;
                        }
                        else
                        {
                            chartControlFE1.Series[2].Visible = true;
                            // This label carries the "temp./def." suffix, while the FE2 point uses
                            // the shorter form; the click handler accepts both.
                            chartControlFE1.Series[2].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture PA accettate", ic.FE_PAaccettata));
                            chartControlFE1.Series[2].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture PA rifiutate", ic.FE_PArifiutata));
                            chartControlFE1.Series[2].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture PA mancata consegna temp./def.", ic.FE_PAmancataConsegna));
                            chartControlFE1.Series[2].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture PA decorrenza termini", ic.FE_PAdecorrenzaTermini));
                            chartControlFE1.Series[2].Points[0].Color = Color.FromArgb(5, 127, 114);
                            chartControlFE1.Series[2].Points[1].Color = Color.FromArgb(7, 167, 159);
                            chartControlFE1.Series[2].Points[2].Color = Color.FromArgb(87, 200, 194);
                            chartControlFE1.Series[2].Points[3].Color = Color.FromArgb(172, 220, 216); 
                        }



                        //DATA FOR SECOND CHART -------------------------------------
                        chartControlFE2.Series[0].Visible = true;
                        // Ten points: the four PA counts, then the five overall counts in reverse
                        // ring order, then TotFE last at index 9.
                        chartControlFE2.Series[0].Points.Clear();
                        
                        chartControlFE2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture PA decorrenza termini", ic.FE_PAdecorrenzaTermini));
                        chartControlFE2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture PA mancata consegna", ic.FE_PAmancataConsegna));
                        chartControlFE2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture PA rifiutate", ic.FE_PArifiutata));
                        chartControlFE2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture PA accettate", ic.FE_PAaccettata));
                        chartControlFE2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture da inviare", ic.FEdaInviare));
                        chartControlFE2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture in attesa notifica", ic.FEattesaNotifica));
                        chartControlFE2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture mancata consegna", ic.FEmancataConsegna));
                        chartControlFE2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture scartate", ic.FEnotificaScarto));
                        chartControlFE2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture emesse", ic.FEricevutaConsegna));
                        chartControlFE2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Totale doc.", ic.TotFE));
                        
                        // Colors go from index 9 (the total) down to 0 (the first PA point added).
                        chartControlFE2.Series[0].Points[9].Color = Color.FromArgb(10, 30, 119);
                        chartControlFE2.Series[0].Points[8].Color = Color.FromArgb(35, 60, 152);
                        chartControlFE2.Series[0].Points[7].Color = Color.FromArgb(47, 114, 195);
                        chartControlFE2.Series[0].Points[6].Color = Color.FromArgb(113, 148, 232);
                        chartControlFE2.Series[0].Points[5].Color = Color.FromArgb(150, 178, 241);
                        chartControlFE2.Series[0].Points[4].Color = Color.FromArgb(172, 237, 241);

                        chartControlFE2.Series[0].Points[3].Color = Color.FromArgb(5, 127, 114);
                        chartControlFE2.Series[0].Points[2].Color = Color.FromArgb(7, 167, 159);
                        chartControlFE2.Series[0].Points[1].Color = Color.FromArgb(87, 200, 194);
                        chartControlFE2.Series[0].Points[0].Color = Color.FromArgb(172, 220, 216);

                    }

                }//close IS_ALL_FE_ZERO

                // FR handling is independent of the FE branch above and runs after it on every
                // successful fetch.
                if (ic.CheckIsAllFRZero())
                {
                    //Hide charts
                    chartControlFR1.Series[0].Points.Clear();
                    chartControlFR1.Series[1].Points.Clear();

                    chartControlFR2.Series[0].Points.Clear();
                    chartControlFR2.Series[0].Visible = false;
                }
                else
                {
                    // Three points always; a fourth waiting point is added only when
                    // ConfermaDaContabilizzare is on.
                    chartControlFR1.Series[0].Points.Clear();
                    chartControlFR1.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture contabilizzate", ic.FRcontabilizzate));
                    chartControlFR1.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture da contabilizzare", ic.FRdaContab));
                    chartControlFR1.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture da non contabilizzare", ic.FRdaNonContab));
                    if (dmodule.ConfigData.ConfermaDaContabilizzare)
                    {
                        chartControlFR1.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture in attesa di gestione", ic.FRdaGestire));
                    }
                    // Indexes 0 to 2 always exist; index 3 exists only with the flag on, hence the
                    // matching guard below.
                    chartControlFR1.Series[0].Points[0].Color = Color.FromArgb(246, 158, 196);
                    chartControlFR1.Series[0].Points[1].Color = Color.FromArgb(218, 113, 172);
                    chartControlFR1.Series[0].Points[2].Color = Color.FromArgb(160, 48, 148);
                    if (dmodule.ConfigData.ConfermaDaContabilizzare)
                    {
                        chartControlFR1.Series[0].Points[3].Color = Color.FromArgb(85, 35, 68);
                    }

                    ((DevExpress.XtraCharts.PieSeriesView)((DevExpress.XtraCharts.NestedDoughnutSeriesView)((DevExpress.XtraCharts.SeriesBase)chartControlFR1.Series[0]).View)).TotalLabel.Visible = true;
                    ((DevExpress.XtraCharts.PieSeriesView)((DevExpress.XtraCharts.NestedDoughnutSeriesView)((DevExpress.XtraCharts.SeriesBase)chartControlFR1.Series[0]).View)).TotalLabel.TextPattern = "Totale doc. " + ic.TotFR.ToString(); ;



                    //Hide doubles charts
                    chartControlFR1.Series[1].Visible = false;

                    //Second chart
                    chartControlFR2.Series[0].Visible = true;
                    // The FR2 order depends on the flag: with it on, the waiting point comes first
                    // and the list has five points; with it off, there are four points and the
                    // total sits at index 3.
                    chartControlFR2.Series[0].Points.Clear();
                    if (dmodule.ConfigData.ConfermaDaContabilizzare)
                    {
                        chartControlFR2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture in attesa di gestione", ic.FRdaGestire));
                    }
                    chartControlFR2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture da non contabilizzare", ic.FRdaNonContab));
                    chartControlFR2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture da contabilizzare", ic.FRdaContab));
                    chartControlFR2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Fatture contabilizzate", ic.FRcontabilizzate));
                    // The trailing space in this total label still fails to match any click case
                    // after Trim, so it opens with inv_tipo -1.
                    chartControlFR2.Series[0].Points.Add(new DevExpress.XtraCharts.SeriesPoint("Totale doc. ", ic.TotFR));

                    // The two color sets keep the same color per meaning even though the indexes
                    // shift by one between the cases.
                    if (dmodule.ConfigData.ConfermaDaContabilizzare)
                    {
                        chartControlFR2.Series[0].Points[0].Color = Color.FromArgb(85, 35, 68);
                        chartControlFR2.Series[0].Points[1].Color = Color.FromArgb(160, 48, 148);
                        chartControlFR2.Series[0].Points[2].Color = Color.FromArgb(218, 113, 172);
                        chartControlFR2.Series[0].Points[3].Color = Color.FromArgb(246, 158, 196);
                        chartControlFR2.Series[0].Points[4].Color = Color.FromArgb(143, 28, 87);
                    }
                    else
                    {
                        chartControlFR2.Series[0].Points[0].Color = Color.FromArgb(160, 48, 148);
                        chartControlFR2.Series[0].Points[1].Color = Color.FromArgb(218, 113, 172);
                        chartControlFR2.Series[0].Points[2].Color = Color.FromArgb(246, 158, 196);
                        chartControlFR2.Series[0].Points[3].Color = Color.FromArgb(143, 28, 87);
                    }
                }//close IS_ALL_FR_ZERO
            }
       }

        #endregion logic for charts


        /// <summary>
        /// Sets the given tree list column's Visible flag to the passed value.
        /// </summary>
        private static void UpdateNonPrintableColumns(DevExpress.XtraTreeList.Columns.TreeListColumn col, bool visible)
        {
            col.Visible = visible;
        }


        /// <summary>
        /// Forwards the export's percentage straight to progressForm's progress bar.
        /// </summary>
        void XlsxExportOptionsEx_ExportProgress(System.ComponentModel.ProgressChangedEventArgs e)
        {
            progressForm.SetProgressBarValue(e.ProgressPercentage);
        }

        /// <summary>
        /// Runs on a start-date change and rejects a start later than the end: it shows the message
        /// and clears the end date rather than the start. Equal dates pass, and nothing is checked
        /// while either editor is empty.
        /// </summary>
        private void edDaDataRicez_EditValueChanged(object sender, EventArgs e)
        {
            if (edAData.EditValue != null && edDaData.EditValue != null && (DateTime)edDaData.EditValue > (DateTime)edAData.EditValue)
            {
                AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Valore non valido : la data inserita è successiva alla data di fine del periodo voluto.", WinCaption);
                edAData.EditValue = null;
            }
        }



    
        /// <summary>
        /// Clearing both chart date editors makes InsertDataIntoCharts send empty date bounds.
        /// </summary>
        private void btFilterOffChart_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            edDaDataChart.EditValue = null;
            edADataChart.EditValue = null;
            InsertDataIntoCharts();
        }

        /// <summary>
        /// Re-fetches the counters with the current chart date range.
        /// </summary>
        private void btRefreshChart_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            InsertDataIntoCharts();
        }

        private void chartControlFE2_CustomPaint(object sender, DevExpress.XtraCharts.CustomPaintEventArgs e)
        {

        }

        /// <summary>
        /// Prints the layout control with 25-pixel margins on every side and fit-to-page turned
        /// off, through the ribbon print preview.
        /// </summary>
        private void btPrintChart_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            this.layoutControl1.Margin = new Padding(25, 25, 25, 25);
            this.layoutControl1.OptionsPrint.AllowFitToPage = false;
            this.layoutControl1.ShowRibbonPrintPreview();
        }

        /// <summary>
        /// Stores a status label and marks it as coming from the summary; the click handler calls
        /// this on a new form right after constructing it and before showing it.
        /// </summary>
        public void SetStatusFilter(string value)
        {
            this.StatusValueBySummary = value;
            this.IsStatusSetBySummary = true;
        }

        /// <summary>
        /// Uses sender rather than a fixed field, so it works for whichever ChartControl raised the
        /// click. A click that hits no point does nothing.
        /// </summary>
        private void chartControlFE1_MouseClick(object sender, MouseEventArgs e)
        {
            DevExpress.XtraCharts.ChartControl cc = (DevExpress.XtraCharts.ChartControl)sender;
            DevExpress.XtraCharts.ChartHitInfo hi = cc.CalcHitInfo(e.Location.X, e.Location.Y);
            DevExpress.XtraCharts.SeriesPoint sp = hi.SeriesPoint;

            if (sp != null)
            {
                // Stays -1 when the argument matches no case below.
                int inv_tipo = -1;
                // The point's argument is the label string given when the point was added in
                // InsertDataIntoCharts.
                string chosen_status = sp.Argument.ToString();

                // A point tagged -99 is excluded from drilling down; the tag must convert to an
                // int, or Convert.ToInt32 throws.
                if (sp.Tag != null && System.Convert.ToInt32(sp.Tag)==-99) return;

                // Stays empty for unmatched labels such as the total points.
                string value_status="";
                
                // Lower-casing and trimming lets labels that differ only in case or surrounding
                // spaces share one case.
                switch (chosen_status.ToLower().Trim())
                {
                    // Type 1 groups the overall FE statuses; both the Fatture and the Documenti
                    // wordings from either FE layout land here.
                    case "fatture emesse":
                    case "documenti emessi":
                    case "documenti emesse":
                        inv_tipo = 1; // Solo emesse
                        value_status = "Solo emesse";
                        break;
                    case "fatture scartate":
                    case "documenti scartati":
                    case "documenti scartate":
                        inv_tipo = 1; // Solo scartate
                        value_status = "Solo scartate";
                        break;
                    case "fatture mancata consegna":
                    case "documenti mancata consegna":
                        inv_tipo = 1; // Impossibilità recapito
                        value_status = "Impossibilità recapito";
                        break;
                    case "fatture in attesa notifica":
                    case "documenti attesa notifica":
                    case "documenti in attesa notifica":
                        inv_tipo = 1; // In attesa di notifica
                        value_status = "In attesa di notifica";
                        break;
                    case "fatture da inviare":
                    case "documenti da inviare":
                        inv_tipo = 1; //Solo da inviare
                        value_status = "Solo da inviare";
                        break;

                    // Type 2 groups the PA-only statuses from the split layout.
                    case "fatture pa accettate": //Solo accettate PA
                        inv_tipo = 2;
                        value_status = "Solo accettate PA";
                        break;
                    case "fatture pa rifiutate":
                        inv_tipo = 2; //Solo rifiutate PA
                        value_status = "Solo rifiutate PA";
                        break;
                    // Both PA undelivered wordings map here: the short one from FE2 and the
                    // suffixed one from FE1 series 2.
                    case "fatture pa mancata consegna":
                    case "fatture pa mancata consegna temp./def.":
                        inv_tipo = 2; //Solo mancata consegna PA
                        value_status = "Solo mancata consegna PA";
                        break;
                    case "fatture pa decorrenza termini":
                        inv_tipo = 2; //Solo decorrenza termini PA
                        value_status = "Solo decorrenza termini PA";
                        break;

                    // Type 4 groups the FR accounting statuses from chartControlFR1 and
                    // chartControlFR2.
                    case "fatture contabilizzate":
                        inv_tipo = 4; //Contabilizzate
                        value_status = "Contabilizzate";
                        break;
                    case "fatture da contabilizzare":
                        inv_tipo = 4; //Da contabilizzare
                        value_status = "Da contabilizzare";
                        break;
                    case "fatture da non contabilizzare":
                        inv_tipo = 4; //Da non contabilizzare
                        value_status = "Da non contabilizzare";
                        break;
                    case "fatture in attesa di gestione":
                        inv_tipo = 4; //In attesa di gestione
                        value_status = "In attesa di gestione";
                        break;

                }

                // A new MainForm is built for each click, sharing this form's config, data module
                // and parent handle; it is constructed even when no case matched.
                MainForm listForm = new MainForm(this.dmodule.ConfigData, this.dmodule, inv_tipo, this.ParentHandle);
                // Passes the status label to the new form before it is shown.
                listForm.SetStatusFilter(value_status);

                
                // Only a positive ParentHandle leads to SetParent with the new form's handle;
                // otherwise the form stays top-level.
                if (this.ParentHandle > 0)
                    SetParent(listForm.Handle, new IntPtr(this.ParentHandle));
                
                // Reading Handle makes WinForms create the window if needed; the handle is
                // recorded in MainDll.openForm before the form is shown.
                MainDll.openForm.Add(listForm.Handle);
                listForm.Show();
            }

        }

    }
}
