/*
 * Handles form resizing and the accounting action for the checked received invoice or NSO order.
 * The active tab page chooses the tree list and the header table, and exactly one node must be
 * checked. The record is then looked up by the id in the node's last column and checked for status
 * and existing protocol data. After the user confirms, its stored XML bytes are written to a temp
 * file and an XML parameter string is built. That string is passed with the caller code to
 * MainDll.CanFire.FireEvent. The active tab is tested again at each step, so every branch relies
 * on the same tab staying selected for the whole call.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using AlmeDex.OBVARIX.Logger;
using DevExpress.Spreadsheet;
using DevExpress.XtraRichEdit;
using DevExpress.XtraEditors;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraRichEdit.Export.Rtf;
using DevExpress.XtraEditors.Mask;
using DevExpress.XtraTab;
using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Nodes;
using DevExpress.XtraSpreadsheet.Import.Csv;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : RibbonForm
    {
        /// <summary>
        /// Evento cambiamento di dimensione form
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MainForm_Resize(object sender, EventArgs e)
        {
            // Columns are re-fitted only when MenuId is 5 or lower; for higher values a resize
            // does nothing here.
            if (MenuId <= 5)
            {
                AdjustColumnsFirmaFatt();
            }
        }

        /// <summary>
        /// contabilizza presa in input la treelist estrae l'xml il numero di posizione all'interno di esso e richiama la FireEvent di obvarix
        /// </summary>
        private void ContabilizzaFR(int callercode)
        {
            // The selected tab decides the tree list and, further down, the table read
            // (dbTableTestaXml for invoices, dbTableTestaNso for orders).
            TreeList tl = null;
            if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
                tl = treeListFattRicevute;
            else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                tl = treeListOrdNSO;
            else
            {
                // Any other tab is treated like having nothing selected, so the invoice "no node
                // selected" message is reused.
                WinControl.DPErrorMessage(NoNodeSelected, "Fattura Elettronica Pro");
                return;
            }

            string RifOrdineEx = "";

            // The target comes from the checked nodes, not from the focused row, so the user must
            // tick exactly one node.
            List<TreeListNode> checkedNodes = tl.GetAllCheckedNodes();
            if (checkedNodes.Count > 1)
            {
                if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
                    WinControl.DPErrorMessage("Selezionare un'unica fattura per la contabilizzazione!", "Fattura Elettronica Pro");
                else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                    WinControl.DPErrorMessage("Selezionare un unico ordine per l'acquisizione!", "Fattura Elettronica Pro");

                return;
            }

            if (checkedNodes.Count == 0)
            {
                if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
                    WinControl.DPErrorMessage(NoNodeSelected, "Fattura Elettronica Pro");
                else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                    WinControl.DPErrorMessage("Nessun ordine NSO selezionato.", "Fattura Elettronica Pro");

                return;
            }

            List<DBTableObj> lstToSis = null;
            // The header id is taken from the node's last column (Columns.Count - 1), trimmed and
            // appended unquoted to the filter, so that column must hold the numeric IDTESTATA.
            if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
                lstToSis = dmodule.dbTableTestaXml.Select("IDTESTATA = " + checkedNodes[0].GetValue(tl.Columns.Count - 1).ToString().Trim());
            else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                lstToSis = dmodule.dbTableTestaNso.Select("IDTESTATA = " + checkedNodes[0].GetValue(tl.Columns.Count - 1).ToString().Trim());

            string pathXml = "";
            string dtric = "";
            string TNUM = "";

            int posizione = 0;

            // A null result from the lookup skips all processing and ends in the error messages of
            // the final else branch.
            if (lstToSis != null)
            {
                if (lstToSis.Count == 1)
                {
                    byte[] contxml;

                    if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
                    {
                        // IsInvoiceAccountable decides from the STATOFAT status string; when it
                        // refuses, the message depends on whether the configuration asks for
                        // confirmation before accounting.
                        string strStatoFatt = lstToSis[0].GetFieldValue("STATOFAT").ToString();
                        if (!InvoiceStatus.IsInvoiceAccountable(strStatoFatt))
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Fattura non contabilizzabile, status: " + strStatoFatt + ".");
                            if (dmodule.ConfigData.ConfermaDaContabilizzare)
                                WinControl.DPErrorMessage("Fattura non contabilizzabile o da confermare!", "Fattura Elettronica Pro");
                            else
                                WinControl.DPErrorMessage("Fattura non contabilizzabile!", "Fattura Elettronica Pro");
                            // Before returning, the node's cells are refreshed from the record:
                            // character 3 of STATOFAT goes to DaContabilizzare and character 2 to
                            // Contabil., so the status must be at least four characters long.
                            checkedNodes[0].SetValue(treeListFattRicevute.Columns["DaContabilizzare"].AbsoluteIndex, lstToSis[0].GetFieldValue("STATOFAT").ToString()[3]);
                            checkedNodes[0].SetValue(treeListFattRicevute.Columns["Contabil."].AbsoluteIndex, lstToSis[0].GetFieldValue("STATOFAT").ToString()[2]);
                            checkedNodes[0].SetValue(treeListFattRicevute.Columns["RegIVA"].AbsoluteIndex, lstToSis[0].GetFieldValue("REGIVA").ToString().Trim());
                            checkedNodes[0].SetValue(treeListFattRicevute.Columns["NumProtocollo"].AbsoluteIndex, lstToSis[0].GetFieldValue("NUMPROT").ToString().Trim());
                            // DATAPROT is read as YYYYMMDD and shown as DD/MM/YYYY by taking
                            // characters 6-7, then 4-5, then 0-3; an empty value clears the cell.
                            if (!string.IsNullOrEmpty(lstToSis[0].GetFieldValue("DATAPROT").ToString()))
                                checkedNodes[0].SetValue(treeListFattRicevute.Columns["DataReg"].AbsoluteIndex, lstToSis[0].GetFieldValue("DATAPROT").ToString().Substring(6, 2) + "/" + lstToSis[0].GetFieldValue("DATAPROT").ToString().Substring(4, 2) + "/" + lstToSis[0].GetFieldValue("DATAPROT").ToString().Substring(0, 4));
                            else
                                checkedNodes[0].SetValue(treeListFattRicevute.Columns["DataReg"].AbsoluteIndex, "");
                            // A trimmed ALLEG_SN of exactly "S" selects state image 1, and
                            // anything else selects image 0.
                            if (lstToSis[0].GetFieldValue("ALLEG_SN").ToString().Trim().Equals("S"))
                                checkedNodes[0].StateImageIndex = 1;
                            else
                                checkedNodes[0].StateImageIndex = 0;
                            return;
                        }
                    }
                    else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                    {
                        // A missing STATOORD is treated as eight zeros, and its eighth character
                        // minus 48 (the code of '0') gives the state digit. For example "00000003"
                        // yields 3 and is accepted, while the default "00000000" yields 0 and is
                        // rejected.
                        string strStatoOrd = lstToSis[0].GetFieldValue("STATOORD") != null ? lstToSis[0].GetFieldValue("STATOORD").ToString() : "00000000";
                        int codStato = strStatoOrd[7] - 48;
                        if (codStato != 3)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Ordine non importabile in OBVARIX, status: " + strStatoOrd + ".");
                            WinControl.DPErrorMessage("Ordine non acquisibile!", "Fattura Elettronica Pro");
                            return;
                        }
                    }

                    try
                    {
                        // Any existing protocol number or date blocks both invoices and orders. If
                        // reading these fields throws, the error is only logged and processing
                        // continues.
                        if (lstToSis[0].GetFieldValue("NUMPROT").ToString().Trim().Length > 0 || lstToSis[0].GetFieldValue("DATAPROT").ToString().Trim().Length > 0)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Dati di protocollatura già presenti, n. " + lstToSis[0].GetFieldValue("NUMPROT").ToString().Trim() + " dt. " + lstToSis[0].GetFieldValue("DATAPROT").ToString().Trim());
                            if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
                                WinControl.DPErrorMessage("Dati di protocollatura già presenti. Fattura non contabilizzabile!", "Fattura Elettronica Pro");
                            else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                                WinControl.DPErrorMessage("Dati di protocollatura già presenti. Ordine non acquisibile!", "Fattura Elettronica Pro");
                            return;
                        }
                    }
                    catch (Exception excp)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Errore imprevisto in lettura numero e data protocollo: " + excp.Message);
                    }

                    if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
                    {
                        // Declining returns before any file is written or any event is fired.
                        if (WinControl.DPAskMessage("Confermi l'acquisizione in contabilità della fattura?", "Fattura Elettronica Pro") == DialogResult.No)
                            return;
                    }
                    else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                    {
                        if (WinControl.DPAskMessage("Confermi l'acquisizione in OBVARIX dell'ordine?", "Fattura Elettronica Pro") == DialogResult.No)
                            return;
                    }
                    //estrae l'xml della fattura ricevuta

                    try
                    {
                        // The temp file is named after NOMEXML in the user's temp folder, so a
                        // record with the same name overwrites an earlier file when the bytes are
                        // written below.
                        pathXml = System.IO.Path.GetTempPath() + lstToSis[0].GetFieldValue("NOMEXML").ToString().Trim() + ".xml";
                    }
                    catch (Exception excp)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Errore imprevisto in lettura nome file XML: " + excp.Message);
                        WinControl.DPErrorMessage("Errore imprevisto in generazione nome file XML: " + excp.Message + Environment.NewLine + "Impossibile procedere!", "Fattura Elettronica Pro");
                        return;
                    }

                    contxml = new byte[0];
                    try
                    {
                        contxml = (byte[])lstToSis[0].GetFieldValue("FILEXML");
                    }
                    catch (Exception excp)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Errore in lettura contenuto file xml: " + excp.Message);
                        Trace.WriteLine("btContabilizza_ItemClick - Errore in lettura contenuto file xml: " + excp.Message);
                    }

                    // Only invoices read their position inside the XML from POSIZXML; a failed
                    // conversion falls back to 1, and orders always use position 1.
                    if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
                    {
                        //legge il numero di posizione della fattura
                        try
                        {
                            posizione = Convert.ToInt32(lstToSis[0].GetFieldValue("POSIZXML"));
                        }
                        catch (Exception excp)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Errore in lettura posizione in xml: " + excp.Message);
                            Trace.WriteLine("btContabilizza_ItemClick - Errore in lettura posizione in xml: " + excp.Message);
                            posizione = 1;
                        }
                    }
                    else
                    {
                        posizione = 1;
                    }

                    try
                    {
                        if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
                        {
                            dtric = lstToSis[0].GetFieldValue("DTRICFAT").ToString().Trim();
                        }
                        else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                        {
                            // For orders the receipt date comes from DTRICORD, and a null
                            // RIFORDINEEX becomes an empty string.
                            dtric = lstToSis[0].GetFieldValue("DTRICORD").ToString().Trim();
                            RifOrdineEx = lstToSis[0].GetFieldValue("RIFORDINEEX") != null ? lstToSis[0].GetFieldValue("RIFORDINEEX").ToString() : "";
                            if (!String.IsNullOrEmpty(RifOrdineEx))
                            {
                                // The reference is split on '#' into number, date, endpoint and
                                // action, as in "NUM#YYYY-MM-DD#ENDPOINT#Revised"; any other part
                                // count is ignored and TNUM stays empty.
                                string[] splittedRef = RifOrdineEx.Trim().Split('#');
                                if (splittedRef.Length == 4)
                                {
                                    string ricNum = splittedRef[0];
                                    string ricData = splittedRef[1];
                                    string ricEndpoint = splittedRef[2];
                                    string ricAzione = splittedRef[3];

                                    // The original order is searched by number, by date with its
                                    // hyphens removed, and by endpoint; single quotes are doubled
                                    // so that each value stays inside its SQL string literal.
                                    CDataCursor curOrdOrig = dmodule.dbTableTestaNso.Select2("NUMORD = '" + ricNum.Replace("'", "''") + "' AND DATAORD = '" + ricData.Replace("-", "").Replace("'", "''") + "' AND ENDPOINT = '" + ricEndpoint.Replace("'", "''") + "'");
                                    if (!curOrdOrig.Eof)
                                    {
                                        // TNUM takes the original order's NUMTEDOC only when the
                                        // match exists and the trimmed action equals "revised" in
                                        // any letter case; it is then sent to OBVARIX as the TNUM
                                        // element.
                                        if (ricAzione.Trim().ToLower().Equals("revised"))
                                        {
                                            TNUM = curOrdOrig.GetCurrentItem().GetFieldValue("NUMTEDOC") != null ? curOrdOrig.GetCurrentItem().GetFieldValue("NUMTEDOC").ToString() : "";
                                        }
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception excp)
                    {
                        // On any failure the date and reference are cleared so that no DTRIC
                        // element is sent, while a TNUM already found is kept.
                        DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Errore in lettura data ricezione: " + excp.Message);
                        Trace.WriteLine("btContabilizza_ItemClick - Errore in lettura data ricezione: " + excp.Message);
                        dtric = "";
                        RifOrdineEx = "";
                    }

                    //crea il file temporaneo
                    try
                    {
                        // A write failure stops the operation before FireEvent, so OBVARIX is
                        // never handed a path to a file that does not exist.
                        File.WriteAllBytes(pathXml, contxml);
                    }
                    catch (Exception excp)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Errore in scrittura del file: " + excp.Message + ".");
                        WinControl.DPErrorMessage("Errore in scrittura su disco del file XML: " + excp.Message + Environment.NewLine + "Operazione interrotta!", "Fattura Elettronica Pro");
                        return;
                    }
                }

                //chiama la dll per contabilizzare la fattura passando il percorso dell'xml e la posizione della fattura
                string param = "<PARAM>" +
                               "<FILE>"
                                    + "<![CDATA[" + pathXml + "]]>"
                                + "</FILE>" +
                               "<POS>" + posizione.ToString() + "</POS>";
                // The parameter string looks like
                // <PARAM><FILE><![CDATA[path]]></FILE><POS>1</POS><DTRIC>date</DTRIC></PARAM>.
                // DTRIC is added only when a receipt date was read, and TNUM only on the order tab
                // when a revised original was found; the date and TNUM are inserted without XML
                // escaping.
                if (!String.IsNullOrEmpty(dtric))
                {
                    param += "<DTRIC>" + dtric + "</DTRIC>";
                }

                if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                {
                    if (!String.IsNullOrEmpty(TNUM))
                    {
                        param += "<TNUM>" + TNUM + "</TNUM>";
                    }
                }

                param += "</PARAM>";

                try
                {
                    // The caller code from the button Tag tells the OBVARIX side which action to
                    // run. Exceptions are logged and shown to the user, and the temp XML file is
                    // left in place afterwards.
                    MainDll.CanFire.FireEvent(callercode, param, 0u);
                }
                catch (Exception excp)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Collegamento a OBVARIX, rilevata eccezione: " + excp.Message);
                    WinControl.DPErrorMessage("Collegamento a OBVARIX, rilevata eccezione: " + excp.Message + Environment.NewLine + "Operazione interrotta!", "Fattura Elettronica Pro");
                }
            }
            else
            {
                // This branch is reached only when the record lookup returned null; the message
                // names an invoice or an order according to the tab.
                if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Impossibile reperire i dati della fattura, operazione interrotta!");
                    WinControl.DPErrorMessage("Impossibile reperire i dati della fattura, operazione interrotta!", "Fattura Elettronica Pro");
                }
                else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Impossibile reperire i dati dell'ordine NSO, operazione interrotta!");
                    WinControl.DPErrorMessage("Impossibile reperire i dati dell'ordine NSO, operazione interrotta!", "Fattura Elettronica Pro");
                }
            }
        }

        /// <summary>
        /// Contabilizza fatture ricevute
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btContabilizza_ItemClick(object sender, ItemClickEventArgs e)
        {
            // The button's Tag must hold a boxed int, because the cast throws for any other type
            // or for null.
            ContabilizzaFR((int)btContabilizza.Tag);
        }
    }
}
