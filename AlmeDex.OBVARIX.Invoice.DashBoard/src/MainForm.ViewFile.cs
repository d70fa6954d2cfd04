/*
 * Handles the ribbon button that shows stored documents as PDF, working on the nodes ticked in the
 * tree of the active tab. For each node it loads the record and its stored XML: an invoice, an NSO
 * order, or, for a notification, the invoice or order the notification points to. It then opens an
 * XSL stylesheet chosen from configuration or by the user, turns XML plus XSL into HTML with
 * XmlReaderClass.Xml2Html, and turns the HTML into a temporary PDF with WkHtmlWrapper. With one
 * ticked node the PDF opens in a viewer straight away. With several, the PDF paths are collected
 * and PdfSharp merges them into one file at the end, followed by pages that list the documents
 * that could not be printed. The stylesheet choice is kept across nodes, and every ticked node is
 * unticked when the method finishes.
 */
using DevExpress.XtraBars.Ribbon;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Windows.Forms;

using DevExpress.XtraBars;
using DevExpress.XtraTreeList.Nodes;
using DevExpress.XtraTreeList;

using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : RibbonForm
    {
        #region Eventi Barre          
        
        /// <summary>
        /// Click handler for the view button. Each node is handled in its own loop pass, and a
        /// failing node ends its pass with continue. In merged mode that failure adds a row to
        /// ReportInfo; in single mode it usually shows a message box. The only early exits are an
        /// empty selection and a cancelled stylesheet dialog.
        /// </summary>
        private void barButtonViewFIle_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Holds the user's stylesheet choice (0 to 3) when AskTypeXsl is 0. The value -1 means
            // nobody has been asked yet. When several nodes are ticked, the dialog appears only
            // for the first node that reaches stylesheet selection, and later nodes reuse its
            // answer.
            int tipo_documento_da_visualizzare = -1;

            // Every step is written twice, once to DPSLogger and once to System.Diagnostics.Trace
            // with a millisecond timestamp. The Trace.Indent below is meant to be matched by the
            // Trace.Unindent near the end of the method.
            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Inizio funzione");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : inizio funzione");
            Trace.Indent();

            // selezione del tree di riferimento
            TreeList curTree = null;

            // Maps each supported tab page to its tree. Any other page leaves curTree null, which
            // yields the empty-list case below.
            if (tabControlMain.SelectedTabPage == xTabFirmaFatt)
                curTree = treeListFirmaFatt;
            else if (tabControlMain.SelectedTabPage == xTabInviaFatt)
                curTree = treeListInvioFE;
            else if (tabControlMain.SelectedTabPage == xtraTabFattInviareB2G)
                curTree = treeListFattInvioPA;
            else if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
                curTree = treeListFattRicevute;
            else if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
                curTree = treeListNotifiche;
            else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                curTree = treeListOrdNSO;
            else if (tabControlMain.SelectedTabPage == xtraTabAutoFatture)
                curTree = treeListAutoFatture;

            // curTree is chosen only by the tabs listed above (the summary page has none), and the
            // whole method then works on the nodes ticked in that tree.
            List<TreeListNode> allCheckedNodes = curTree != null ? curTree.GetAllCheckedNodes() : new List<TreeListNode>();

            // caso di nessun documento selezionato
            if (allCheckedNodes.Count == 0)
            {
                // With nothing ticked the method stops here, before any database access, and
                // nothing has been unticked.
                WinControl.DPErrorMessage(NoNodeSelected, WinCaption);
                return;
            }

            // A single reader variable is reused for every node. It is reopened for each document
            // and closed once its text has been read.
            TextReader XslReader = null;

            // la stampa può riguardare più documenti, verrà assemblato un unico pdf
            bool PrintReport = allCheckedNodes.Count > 1;

            // Temporary PDF paths, filled only in merged mode. They are merged and then deleted
            // after the combined file has been shown.
            List<string> PrintReportsList = new List<string>();
            // Rows for the "not printed" page. Entries 0 and 1 are always the title and the column
            // header, so a count above 2 means at least one document failed.
            List<string> ReportInfo = new List<string>();
            ReportInfo.Add("Elenco documenti non stampati");
            
            // Notifications get a 34-character first column for the TIPONOTIF text; other tabs get
            // 15. For example, String.Format("{0,-15}", "Documento") left-aligns the word and pads
            // it with spaces to 15 characters.
            if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
                ReportInfo.Add(String.Format("{0,-34} {1,-15} {2}", "Documento", "Data", "Note"));
            else
                ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", "Documento", "Data", "Note"));

            // ciclo su tutti i nodi selezionati
            foreach (TreeListNode curNode in allCheckedNodes)
            {
                // Filled by a lookup keyed on the value in the tree's last column, which these
                // trees use as the record id.
                List<DBTableObj> foundData = null;

                // On the NSO orders tab the id is an IDTESTATA in the NSO header table
                // (dbTableTestaNso). The logged SQL text repeats the filter string passed to
                // Select.
                if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Sql = SELECT * FROM FEPTESTANSO WHERE IDTESTATA = " + curNode.GetValue(curTree.Columns.Count - 1).ToString().Trim());
                    // The filter is built by string concatenation of the trimmed node value, for
                    // example "IDTESTATA = 123".
                    foundData = dmodule.dbTableTestaNso.Select("IDTESTATA = " + curNode.GetValue(curTree.Columns.Count - 1).ToString().Trim(), true);
                }
                else
                {
                    // On the notifications tab the id is an IDNOTIF looked up in dbTableNoteXml.
                    // On every other tab it is an IDTESTATA looked up in dbTableTestaXml.
                    foundData = tabControlMain.SelectedTabPage == xtraTabNotifiche ? dmodule.dbTableNoteXml.Select("IDNOTIF = " + curNode.GetValue(curTree.Columns.Count - 1).ToString().Trim(), true) : dmodule.dbTableTestaXml.Select("IDTESTATA = " + curNode.GetValue(curTree.Columns.Count - 1).ToString().Trim(), true);
                    if (tabControlMain.SelectedTabPage != xtraTabNotifiche)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Sql = SELECT * FROM TESTAXML WHERE IDTESTATA = " + curNode.GetValue(curTree.Columns.Count - 1).ToString().Trim());
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : sql = SELECT * FROM TESTAXML WHERE IDTESTATA = " + curNode.GetValue(curTree.Columns.Count - 1).ToString().Trim());
                    }
                    else
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Sql = SELECT * FROM NOTEXML WHERE IDNOTIF = " + curNode.GetValue(curTree.Columns.Count - 1).ToString().Trim());
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : sql = SELECT * FROM NOTEXML WHERE IDNOTIF = " + curNode.GetValue(curTree.Columns.Count - 1).ToString().Trim());
                    }
                }

                // Set only in the notification branch, to the notification's CODNOTIF. The value
                // "OT" later sends the document to the NSO order stylesheet instead of an invoice
                // stylesheet.
                string xmlType = "";

                // caso di trovato un dato
                if (foundData != null)
                {
                    // caso di dato unico
                    if (foundData.Count == 1)
                    {
                        // Only an exact single match goes through loading, stylesheet, HTML and
                        // PDF. Larger results fall to the else branch near the end of the loop.
                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "1 record trovato");
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : 1 record trovato");

                        // XmlSource is the decoded text. It is used only for the emptiness check
                        // and the logged length; the converter receives the raw FileXmlBinary
                        // bytes.
                        string XmlSource = "";
                        byte[] FileXmlBinary = new byte[0];
                        string NomeXml = "";
                        // Selects between the two tax-agency stylesheets (XslAdEPA and XslAdE)
                        // when style 1 is in use. It stays false for NSO orders.
                        bool PA = false;

                        // nel caso della notifica serve recuperare prima l'idtestata della fattura a cui è riferita la notifica
                        if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
                        {
                            // A notification carries no XML to render itself. The document it
                            // refers to is located through the notification's IDTESTATA and
                            // rendered instead.
                            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Tab notifiche");
                            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : tab notifiche");

                            // controllo che sia correttamente avvalorato il campo id testata
                            bool controlloIdTestata = false;

                            // The link counts as missing when IDTESTATA is null, blank after
                            // trimming, or exactly "0". All three cases are treated as a
                            // notification not yet handled.
                            if (foundData[0].GetFieldValue("IDTESTATA", false) == null)
                                controlloIdTestata = true;
                            else if (string.IsNullOrEmpty(foundData[0].GetFieldValue("IDTESTATA", false).ToString().Trim()))
                                controlloIdTestata = true;
                            else if (foundData[0].GetFieldValue("IDTESTATA", false).ToString().Equals("0"))
                                controlloIdTestata = true;
                                                        
                            // A notification with no linked document is skipped. In merged mode it
                            // is listed in the report; in single mode the user sees the error box.
                            if (controlloIdTestata)
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "La notifica selezionata non è stata ancora gestita. Impossibile identificare la fattura da visualizzare.");
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Fine funzione");
                                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : La notifica selezionata non è stata ancora gestita. Impossibile identificare la fattura da visualizzare.");

                                // DATANOTIF is laid out as yyyyMMdd. Substring(6,2),
                                // Substring(4,2) and Substring(0,4) rearrange it into dd/MM/yyyy
                                // for the report row.
                                if (PrintReport)
                                    ReportInfo.Add(String.Format("{0,-34} {1,-15} {2}", foundData[0].GetFieldValue("TIPONOTIF", false).ToString().Trim(), foundData[0].GetFieldValue("DATANOTIF", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATANOTIF", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATANOTIF", false).ToString().Trim().Substring(0, 4), "Notifica non ancora gestita."));
                                else
                                {
                                    WinControl.DPErrorMessage("La notifica selezionata non è stata ancora gestita. Impossibile identificare la fattura da visualizzare.", WinCaption);
                                    Trace.Unindent();
                                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : fine funzione");
                                }

                                // Skips the stylesheet, HTML and PDF steps for this node.
                                continue;
                            }                           

                            // Receives the linked document's record, from the NSO or invoice table
                            // depending on the notification code.
                            List<DBTableObj> testoAllegatoList = null;

                            // A CODNOTIF of "OT" means the IDTESTATA is looked up among NSO order
                            // headers. Any other code means it is looked up among invoice headers.
                            if (foundData[0].GetFieldValue("CODNOTIF", false).ToString().Trim().Equals("OT"))
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Sql = SELECT * FROM FEPTESTANSO WHERE IDTESTATA = " + foundData[0].GetFieldValue("IDTESTATA", false).ToString().Trim());
                                testoAllegatoList = dmodule.dbTableTestaNso.Select("IDTESTATA = " + foundData[0].GetFieldValue("IDTESTATA", false).ToString().Trim(), true);
                            }
                            else
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Sql = SELECT * FROM TESTAXML WHERE IDTESTATA = " + foundData[0].GetFieldValue("IDTESTATA", false).ToString().Trim());
                                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : sql = SELECT * FROM TESTAXML WHERE IDTESTATA = " + foundData[0].GetFieldValue("IDTESTATA", false).ToString().Trim());
                                testoAllegatoList = dmodule.dbTableTestaXml.Select("IDTESTATA = " + foundData[0].GetFieldValue("IDTESTATA", false).ToString().Trim(), true);
                            }         

                            // caso di notifica con documento associato
                            if (testoAllegatoList != null)
                            {
                                // The linked document must match exactly one row.
                                if (testoAllegatoList.Count == 1)
                                {
                                    // Keeps the notification code so the stylesheet step below can
                                    // tell an order ("OT") from an invoice.
                                    xmlType = foundData[0].GetFieldValue("CODNOTIF", false).ToString().Trim();
                                    // Unlike the invoice/order branch further down, this path
                                    // always decodes FILEXML as UTF-8 and does not consult an
                                    // ENCODING column.
                                    XmlSource = Encoding.UTF8.GetString((byte[])testoAllegatoList[0].GetFieldValue("FILEXML", false));
                                    FileXmlBinary = (byte[])testoAllegatoList[0].GetFieldValue("FILEXML", false);
                                    NomeXml = testoAllegatoList[0].GetFieldValue("NOMEXML", false).ToString().Trim();
                                    // The PA flag comes from FATPA_SN being "S" on the linked
                                    // invoice. For an "OT" link it is forced to false.
                                    PA = !foundData[0].GetFieldValue("CODNOTIF", false).ToString().Trim().Equals("OT") ? testoAllegatoList[0].GetFieldValue("FATPA_SN", false).ToString().Trim().Equals("S") : false;

                                    DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Letto xml " + NomeXml + "(" + XmlSource.Length + " byte) / PA = " + PA);

                                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : letto xml " + NomeXml + "(" + XmlSource.Length + " byte) / PA = " + PA);
                                    
                                }
                                else
                                {
                                    // Reached for any count other than one.
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Record fattura/ordine NSO multipli per IDtestata=" + foundData[0].GetFieldValue("IDTESTATA", false).ToString().Trim());
                                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : record fattura multipli per IDtestata=" + foundData[0].GetFieldValue("IDTESTATA", false).ToString().Trim());

                                    if (PrintReport)
                                        ReportInfo.Add(String.Format("{0,-34} {1,-15} {2}", foundData[0].GetFieldValue("TIPONOTIF", false).ToString().Trim(), foundData[0].GetFieldValue("DATANOTIF", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATANOTIF", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATANOTIF", false).ToString().Trim().Substring(0, 4), "Record fattura multipli."));

                                    // The node is skipped in both modes. Only merged mode records
                                    // a report row.
                                    continue;
                                }
                            }
                            else
                            {
                                // The lookup returned no list at all.
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Record fattura/ordine NSO non trovato");
                                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : record fattura non trovato");

                                if (PrintReport)
                                    ReportInfo.Add(String.Format("{0,-34} {1,-15} {2}", foundData[0].GetFieldValue("TIPONOTIF", false).ToString().Trim(), foundData[0].GetFieldValue("DATANOTIF", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATANOTIF", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATANOTIF", false).ToString().Trim().Substring(0, 4), "Record fattura non trovato."));

                                continue;
                            }
                        }
                        else
                        {
                            // Invoices and NSO orders are read again through a Select2 cursor, to
                            // get the ENCODING column together with the FILEXML bytes.
                            try
                            {
                                // lettura dell'xml da database, comprensivo dell'eventuale encoding
                                DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Lettura file xml da db");
                                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : lettura file xml da db");

                                // Cursor over the header row whose IDTESTATA matches the record
                                // already found.
                                CDataCursor ccRecord = null;

                                // The NSO tab reads from the order header table; all other tabs
                                // read from the invoice table.
                                if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                                {                                                                       
                                    ccRecord = dmodule.dbTableTestaNso.Select2("IDTESTATA = " + foundData[0].GetFieldValue("IDTESTATA", false).ToString().Trim(), null, false);
                                }
                                else
                                {
                                    ccRecord = dmodule.dbTableTestaXml.Select2("IDTESTATA = " + foundData[0].GetFieldValue("IDTESTATA", false).ToString().Trim(), null, false);                                    
                                }

                                // With no row (Eof), the XML stays empty. It then fails the
                                // non-empty check further down and is reported as an XML/XSL read
                                // error.
                                if (!ccRecord.Eof)
                                {
                                    // lettura encoding
                                    string xmlEncoding = ccRecord.GetCurrentItem().GetFieldValue("ENCODING", false) != null ? ccRecord.GetCurrentItem().GetFieldValue("ENCODING", false).ToString().Trim() : "";

                                    // A blank ENCODING or the exact text "UTF-8" decodes as UTF-8.
                                    // Any other name, for example "ISO-8859-1", goes through
                                    // Encoding.GetEncoding. An unknown name throws and is handled
                                    // by the catch below.
                                    if (!String.IsNullOrEmpty(xmlEncoding) && !xmlEncoding.Equals("UTF-8"))
                                        XmlSource = Encoding.GetEncoding(xmlEncoding).GetString((byte[])ccRecord.GetCurrentItem().GetFieldValue("FILEXML", false));
                                    else
                                        XmlSource = Encoding.UTF8.GetString((byte[])ccRecord.GetCurrentItem().GetFieldValue("FILEXML", false));

                                    // The raw bytes are passed on unchanged whatever the encoding,
                                    // because Xml2Html receives bytes rather than the decoded
                                    // text.
                                    FileXmlBinary = (byte[])ccRecord.GetCurrentItem().GetFieldValue("FILEXML", false);
                                }
                                else
                                {
                                    // No row found: empty text and zero-length bytes, handled
                                    // later by the emptiness check.
                                    XmlSource = "";
                                    FileXmlBinary = new byte[0];
                                }
                            }
                            catch (Exception ex)
                            {
                                // Any failure while reading or decoding skips this node.
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in lettura xml: " + ex.Message);
                                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : eccezione in lettura xml: " + ex.Message);

                                XmlSource = "";
                                FileXmlBinary = new byte[0];

                                if (PrintReport)
                                {
                                    // Order rows use NUMORD/DATAORD and invoice rows use
                                    // NUMFAT/DATAFAT. The exception text is cut with Math.Min to
                                    // at most 35 characters, so a 50-character message keeps its
                                    // first 35 and a 20-character one stays whole.
                                    if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                                        ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", foundData[0].GetFieldValue("NUMORD", false).ToString().Trim(), foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(0, 4), ex.Message.Substring(0, Math.Min(35, ex.Message.Length)) + " (lettura xml)"));
                                    else
                                        ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", foundData[0].GetFieldValue("NUMFAT", false).ToString().Trim(), foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(0, 4), ex.Message.Substring(0, Math.Min(35, ex.Message.Length)) + " (lettura xml)"));
                                }

                                // Skips the stylesheet and conversion steps for this node.
                                continue;
                            }

                            // NOMEXML becomes part of the viewer window title in single mode.
                            NomeXml = foundData[0].GetFieldValue("NOMEXML", false).ToString().Trim();
                            // PA is read from FATPA_SN only for invoices. NSO orders keep false.
                            PA = tabControlMain.SelectedTabPage != xtraTabOrdNSO ? foundData[0].GetFieldValue("FATPA_SN", false).ToString().Trim().Equals("S") : false;

                            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Letto xml " + NomeXml + "(" + XmlSource.Length + " byte) / PA = " + PA);

                            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : letto xml " + NomeXml + "(" + XmlSource.Length + " byte) / PA = " + PA);
                        }

                        // apertura foglio di stile
                        // caso fattura passiva in verifica o ordine nso
                        if ((tabControlMain.SelectedTabPage == xtraTabOrdNSO) || (xmlType.Equals("OT")))
                        {
                            // NSO orders, and notifications linked to an order, always use the
                            // stylesheet at ConfigData.XslOrdNSO. The user is not asked.
                            try
                            {
                                XslReader = File.OpenText(dmodule.ConfigData.XslOrdNSO.Trim());
                            }
                            catch (Exception ex)
                            {
                                // A missing or unreadable stylesheet file skips the node. The
                                // report row uses the order number and date fields.
                                XslReader = null;
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in apertura foglio di stile: " + ex.Message);

                                if (PrintReport)
                                    ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", foundData[0].GetFieldValue("NUMORD", false).ToString().Trim(), foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(0, 4), ex.Message.Substring(0, Math.Min(35, ex.Message.Length)) + " (lettura xls)"));

                                // Skips reading and conversion for this node.
                                continue;
                            }
                        }
                        else
                        {
                            try
                            {
                                // AskTypeXsl 1 uses the configured DefaultXsl without asking. The
                                // cases 0, 1, 2 and 3 open the AssoSoftware, tax-agency (PA or
                                // non-PA), VarHub and custom stylesheets respectively. Values
                                // outside 0 to 3 match no case.
                                if (dmodule.ConfigData.AskTypeXsl == 1)
                                {
                                    switch (dmodule.ConfigData.DefaultXsl)
                                    {
                                        case 0:
                                            XslReader = File.OpenText(dmodule.ConfigData.XslAssoSoftware.Trim());
                                            break;
                                        case 1:
                                            // Style 1 has two files: XslAdEPA when the invoice is
                                            // flagged PA, XslAdE otherwise.
                                            XslReader = PA ? File.OpenText(dmodule.ConfigData.XslAdEPA.Trim()) : File.OpenText(dmodule.ConfigData.XslAdE.Trim());
                                            break;
                                        case 2:
                                            XslReader = File.OpenText(dmodule.ConfigData.XslVarHub.Trim());
                                            break;
                                        case 3:
                                            XslReader = File.OpenText(dmodule.ConfigData.XslCustom.Trim());
                                            break;
                                    }
                                }

                                // AskTypeXsl 0 lets the user pick the style through
                                // SelectStyleSheetForm, using the same 0 to 3 numbering as
                                // DefaultXsl.
                                if (dmodule.ConfigData.AskTypeXsl == 0)
                                {
                                    SelectStyleSheetForm ssf = null;

                                    // caso di un solo nodo selezionato, oppure di più nodi ma della prima volta
                                    if ((allCheckedNodes.Count == 1) || (tipo_documento_da_visualizzare == -1))
                                    {
                                        ssf = new SelectStyleSheetForm(cul);

                                        // Modal, so the loop waits here until the user closes the
                                        // dialog.
                                        ssf.ShowDialog();
                                        // A Retval of -1 ends the whole method at once. Remaining
                                        // nodes are not processed, no merged PDF is built, and the
                                        // ticked nodes are not unticked.
                                        if (ssf.Retval == -1)
                                            return;

                                        // Stored so later nodes in the same run skip the dialog.
                                        tipo_documento_da_visualizzare = ssf.Retval;
                                    }

                                    // Same mapping as the DefaultXsl switch above, driven by the
                                    // user's choice.
                                    switch (tipo_documento_da_visualizzare)
                                    {
                                        case 0:
                                            XslReader = File.OpenText(dmodule.ConfigData.XslAssoSoftware.Trim());
                                            break;
                                        case 1:
                                            XslReader = PA ? File.OpenText(dmodule.ConfigData.XslAdEPA.Trim()) : File.OpenText(dmodule.ConfigData.XslAdE.Trim());
                                            break;
                                        case 2:
                                            XslReader = File.OpenText(dmodule.ConfigData.XslVarHub.Trim());
                                            break;
                                        case 3:
                                            XslReader = File.OpenText(dmodule.ConfigData.XslCustom.Trim());
                                            break;
                                    }

                                    // ssf is non-null only when the dialog was shown for this
                                    // node.
                                    if (ssf != null)
                                    {
                                        ssf.Dispose();
                                        ssf = null;
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // A failure while opening the stylesheet skips the node. The
                                // report row uses the invoice number and date fields.
                                XslReader = null;
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in apertura foglio di stile: " + ex.Message);
                                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : eccezione in apertura foglio di stile: " + ex.Message);

                                // The exception text is cut to 35 characters, the same way as for
                                // XML read errors.
                                if (PrintReport)
                                    ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", foundData[0].GetFieldValue("NUMFAT", false).ToString().Trim(), foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(0, 4), ex.Message.Substring(0, Math.Min(35, ex.Message.Length)) + " (lettura xls)"));

                                continue;
                            }
                        }
                        
                        // lettura foglio di stile
                        string XslSource = "";

                        // Reads the whole stylesheet. A null reader gives empty text, which then
                        // fails the check below.
                        try
                        {
                            XslSource = XslReader != null ? XslReader.ReadToEnd() : "";
                        }
                        catch (Exception ex)
                        {
                            // A read failure skips this node in the same way as an open failure.
                            XslSource = "";
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in lettura foglio di stile: " + ex.Message);
                            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : eccezione in lettura foglio di stile: " + ex.Message);

                            if (PrintReport)
                            {
                                if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                                    ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", foundData[0].GetFieldValue("NUMORD", false).ToString().Trim(), foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(0, 4), ex.Message.Substring(0, Math.Min(35, ex.Message.Length)) + " (lettura xls)"));
                                else
                                    ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", foundData[0].GetFieldValue("NUMFAT", false).ToString().Trim(), foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(0, 4), ex.Message.Substring(0, Math.Min(35, ex.Message.Length)) + " (lettura xls)"));
                            }

                            continue;
                        }

                        // The reader is released only after a successful read, and before
                        // conversion starts.
                        if (XslReader != null)
                        {
                            XslReader.Close();
                            XslReader.Dispose();
                        }

                        // Conversion needs both the XML and the stylesheet to be non-empty.
                        // Otherwise the node goes to the "Errore lettura xml/xsl" branch.
                        if (!String.IsNullOrEmpty(XmlSource) && !String.IsNullOrEmpty(XslSource))
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "xsl e xml validi");
                            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : xsl e xml validi");

                            string strErrMsg = "";
                            // Xml2Html receives the stylesheet text and the raw XML bytes, and
                            // reports problems through strErrMsg rather than by throwing to this
                            // code.
                            string HTMLsource = XmlReaderClass.Xml2Html(XslSource, FileXmlBinary, ref strErrMsg);

                            // A non-empty error message from Xml2Html is logged and no PDF is
                            // produced. In merged mode the document is listed in ReportInfo,
                            // otherwise an error message is shown.
                            if (!String.IsNullOrEmpty(strErrMsg))
                            {
                                // The converter's own message is logged as given.
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, strErrMsg);

                                if (PrintReport)
                                {
                                    if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                                        ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", foundData[0].GetFieldValue("NUMORD", false).ToString().Trim(), foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(0, 4), "Errore conversione documento Xml."));
                                    else if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
                                        ReportInfo.Add(String.Format("{0,-34} {1,-15} {2}", foundData[0].GetFieldValue("TIPONOTIF", false).ToString().Trim(), foundData[0].GetFieldValue("DATANOTIF", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATANOTIF", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATANOTIF", false).ToString().Trim().Substring(0, 4), "Errore conversione documento Xml."));
                                    else
                                        ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", foundData[0].GetFieldValue("NUMFAT", false).ToString().Trim(), foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(0, 4), "Errore conversione documento Xml."));
                                }
                                else
                                {
                                    // Single mode only. Merged mode reports the problem through
                                    // the report row instead.
                                    WinControl.DPErrorMessage("Errore in fase di conversione fatture xml.", WinCaption);
                                }
                            }
                            else
                            {
                                // A null result with no error message counts as a failure. Its
                                // report row uses the 34-wide first column.
                                if (HTMLsource != null)
                                {                                    
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "html done (" + HTMLsource.Length + ")");
                                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : html done (" + HTMLsource.Length + ")");
                                }
                                else
                                {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "html is null");
                                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : html is null");

                                    if (PrintReport)
                                        ReportInfo.Add(String.Format("{0,-34} {1,-15} {2}", foundData[0].GetFieldValue("NUMFAT", false).ToString().Trim(), foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(0, 4), "Conversione in Html fallita"));

                                    continue;
                                }

                                // An empty but non-null HTML string falls to the generic
                                // conversion-error branch below.
                                if (!String.IsNullOrEmpty(HTMLsource))
                                {
                                    // Path.GetTempFileName creates an empty .tmp file and returns
                                    // its name. Replacing ".tmp" gives sibling names, for example
                                    // "tmp1A2B.tmp" becomes "tmp1A2B.html" and "tmp3C4D.pdf".
                                    string sourcePath = Path.GetTempFileName().Replace(".tmp", ".html");
                                    string destPath = Path.GetTempFileName().Replace(".tmp", ".pdf");
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "source = " + sourcePath + " destination = " + destPath);

                                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : source = " + sourcePath + " destination = " + destPath);

                                    try
                                    {
                                        // Reverses the replacement to delete the two empty .tmp
                                        // files that GetTempFileName created. A failure here is
                                        // only logged.
                                        File.Delete(sourcePath.Replace(".html", ".tmp"));
                                        File.Delete(destPath.Replace(".pdf", ".tmp"));
                                    }
                                    catch (Exception ex)
                                    {
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore cancellazione file temporanei = " + ex.Message);
                                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : Errore cancellazione file temporanei = " + ex.Message);
                                    }

                                    try
                                    {
                                        // Writes the HTML to the .html path that the converter
                                        // reads.
                                        File.WriteAllText(sourcePath, HTMLsource);
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "file html salvato");
                                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : file html salvato");
                                    }
                                    catch (Exception ex)
                                    {
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore salvataggio file html = " + ex.Message);
                                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : Errore salvataggio file html = " + ex.Message);

                                        // If the HTML cannot be written, no conversion is
                                        // attempted and the node is skipped.
                                        if (PrintReport)
                                            ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", foundData[0].GetFieldValue("NUMFAT", false).ToString().Trim(), foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(0, 4), "Scrittura html fallita"));

                                        continue;
                                    }

                                    // Return code of the PDF converter. Zero is treated as
                                    // success; any other value is logged and placed in the report
                                    // row.
                                    int nret = 0;
                                    
                                    // prima conversione da Unicode a Utf-8
                                    byte[] nsourcePathBytes = Encoding.Unicode.GetBytes(sourcePath);
                                    byte[] nsourcePathUtfBytes = Encoding.Convert(Encoding.Unicode, Encoding.UTF8, nsourcePathBytes);                                    
                                    byte[] ndestPathBytes = Encoding.Unicode.GetBytes(destPath);
                                    byte[] ndestPathUtfBytes = Encoding.Convert(Encoding.Unicode, Encoding.UTF8, ndestPathBytes);

                                    // caso di pdf generato correttamente
                                    if ((nret = WkHtmlWrapper.WkHtmlDoConversion(Encoding.UTF8.GetString(nsourcePathUtfBytes), Encoding.UTF8.GetString(ndestPathUtfBytes))) == 0)
                                    {
                                        // The PDF now exists at destPath.
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "file pdf creato");
                                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : file pdf creato ");

                                        try
                                        {
                                            // Only the HTML is removed here. The PDF is still
                                            // needed by the viewer or by the final merge.
                                            File.Delete(sourcePath);  // cancellazione file temporaneo
                                        }
                                        catch (Exception ex)
                                        {
                                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore cancellazione file html temporaneo = " + ex.Message);
                                            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : Errore cancellazione file html temporaneo = " + ex.Message);
                                        }

                                        // Single mode opens the PDF at once, with a viewer type
                                        // chosen by UseWindowsPDFViewer and a title of NOMEXML
                                        // plus the record id.
                                        if (!PrintReport)
                                        {
                                            // visualizzazione pdf
                                            ShowPdfClass.ViewPdf(dmodule.ConfigData.LocalConfigData.UseWindowsPDFViewer ? ShowPdfClass.ViewerTypeEnum.WINDOWS : ShowPdfClass.ViewerTypeEnum.DEVEXPRESS, destPath, NomeXml + " [Id=" + foundData[0].GetFieldValue("IDTESTATA", false).ToString().Trim() + "]", (IntPtr)ParentHandle, true, OpenOnSecondaryScreen, defaultLookAndFeel1.LookAndFeel.SkinName);
                                            // Cleared after the first opening, so later viewers in
                                            // this session do not use the secondary-screen option.
                                            OpenOnSecondaryScreen = false;
                                        }
                                        else
                                        {
                                            // memorizzazione path pdf ai fini della stampa unica
                                            PrintReportsList.Add(destPath);
                                        }
                                    }
                                    else
                                    {
                                        // Converter failure: the error box appears in both modes,
                                        // and merged mode also adds a row with the return code.
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "errore generazione pdf = " + nret);
                                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : errore generazione pdf = " + nret);

                                        // caso di errore
                                        WinControl.DPErrorMessage("Errore in fase di conversione fatture xml.", WinCaption);
                                        if (PrintReport)
                                        {
                                            if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                                                ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", foundData[0].GetFieldValue("NUMORD", false).ToString().Trim(), foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(0, 4), "Errore generazione pdf : " + nret));
                                            else
                                                ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", foundData[0].GetFieldValue("NUMFAT", false).ToString().Trim(), foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(0, 4), "Errore generazione pdf : " + nret));
                                        }
                                    }
                                }
                                else
                                {
                                    // caso di errore
                                    WinControl.DPErrorMessage("Errore in fase di conversione fatture xml.", WinCaption);
                                    // Reached when the HTML is empty. Merged mode adds a
                                    // conversion-error row as well as showing the message.
                                    if (PrintReport)
                                    {
                                        if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                                            ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", foundData[0].GetFieldValue("NUMORD", false).ToString().Trim(), foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(0, 4), "Errore conversione documento Xml."));
                                        else
                                            ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", foundData[0].GetFieldValue("NUMFAT", false).ToString().Trim(), foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(0, 4), "Errore conversione documento Xml."));
                                    }
                                }
                            }
                        }
                        else
                        {
                            // Reached when the XML or the stylesheet text is empty, for example
                            // because no FILEXML row was found or the stylesheet file was empty.
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore in fase di lettura fattura da database o foglio di stile non trovato");
                            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : Errore in fase di lettura fattura da database o foglio di stile non trovato");

                            if (PrintReport)
                            {
                                if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                                    ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", foundData[0].GetFieldValue("NUMORD", false).ToString().Trim(), foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(0, 4), "Errore lettura xml/xsl."));
                                else if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
                                    ReportInfo.Add(String.Format("{0,-34} {1,-15} {2}", foundData[0].GetFieldValue("TIPONOTIF", false).ToString().Trim(), foundData[0].GetFieldValue("DATANOTIF", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATANOTIF", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATANOTIF", false).ToString().Trim().Substring(0, 4), "Errore lettura xml/xsl."));
                                else
                                    ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", foundData[0].GetFieldValue("NUMFAT", false).ToString().Trim(), foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(0, 4), "Errore lettura xml/xsl."));
                            }
                            else
                            {
                                WinControl.DPErrorMessage("Errore in fase di lettura fattura da database o foglio di stile non trovato.", WinCaption);
                            }
                        }
                    }
                    else
                    {
                        // caso di più record selezionati
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, MultipleInvoiceFound);
                        // The lookup matched more than one record, so the document cannot be
                        // identified; the first record supplies the number and date for the
                        // report.
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : " + MultipleInvoiceFound);

                        if (PrintReport)
                        {
                            if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                                ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", foundData[0].GetFieldValue("NUMORD", false).ToString().Trim(), foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATAORD", false).ToString().Trim().Substring(0, 4), MultipleInvoiceFound));
                            else if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
                                ReportInfo.Add(String.Format("{0,-34} {1,-15} {2}", foundData[0].GetFieldValue("TIPONOTIF", false).ToString().Trim(), foundData[0].GetFieldValue("DATANOTIF", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATANOTIF", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATANOTIF", false).ToString().Trim().Substring(0, 4), MultipleInvoiceFound));
                            else
                                ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", foundData[0].GetFieldValue("NUMFAT", false).ToString().Trim(), foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(6, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(4, 2) + "/" + foundData[0].GetFieldValue("DATAFAT", false).ToString().Trim().Substring(0, 4), MultipleInvoiceFound));
                        }
                        else
                        {
                            // caso di errore
                            WinControl.DPErrorMessage(MultipleInvoiceFound, WinCaption);
                        }
                    }
                }
                else
                {
                    // caso di dato non trovato
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, InvoiceNotFound);
                    // The lookup returned no list, so only the tree's id is known for this node.
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : " + InvoiceNotFound);

                    if (PrintReport)
                    {
                        // The id is taken from the tree's last column, and the date column is left
                        // blank.
                        string idNodo = curNode.GetValue(curTree.Columns.Count - 1).ToString().Trim();

                        if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
                            ReportInfo.Add(String.Format("{0,-34} {1,-15} {2}", idNodo, "", InvoiceNotFound));
                        else
                            ReportInfo.Add(String.Format("{0,-15} {1,-15} {2}", idNodo, "", InvoiceNotFound));
                    }
                    else
                    {
                        // caso di errore
                        WinControl.DPErrorMessage(InvoiceNotFound, WinCaption);
                    }
                }
            }

            // memorizzazione su unico file della stampa pdf
            if (PrintReport)
            {
                // Name for the merged output, derived from a temporary file name in the same way
                // as the per-document files.
                string resultReport = Path.GetTempFileName().Replace(".tmp", ".pdf");

                // The merged document is built in memory and written to disk by Save. The using
                // block disposes it afterwards.
                using (PdfSharp.Pdf.PdfDocument outputDocument = new PdfSharp.Pdf.PdfDocument())
                {                 
                    foreach (string pdfFilePath in PrintReportsList)
                    {
                        // Import mode is what lets pages from each source PDF be added to
                        // outputDocument.
                        using (PdfSharp.Pdf.PdfDocument nsourcePathPdfDoc = PdfSharp.Pdf.IO.PdfReader.Open(pdfFilePath, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import))
                        {
                            // Copies every page of each converted document, in the order the nodes
                            // were processed.
                            for (int t = 0; t < nsourcePathPdfDoc.PageCount; t++)
                            {
                                outputDocument.AddPage(nsourcePathPdfDoc.Pages[t]);
                            }
                        }
                    }

                    // creazione pagina aggiuntiva in caso di documenti non stampati
                    if (ReportInfo.Count > 2)
                    {
                        // The failure list goes on pages added after all merged document pages.
                        PdfSharp.Drawing.XGraphics gfx = PdfSharp.Drawing.XGraphics.FromPdfPage(outputDocument.AddPage());
                        // Courier New is monospaced, so the space-padded columns built with
                        // String.Format stay aligned.
                        PdfSharp.Drawing.XFont font = new PdfSharp.Drawing.XFont("Courier New", 12, PdfSharp.Drawing.XFontStyle.Bold);

                        // The title is drawn at y=20 with a rule under it at y=22, from x=10 to
                        // x=586.
                        gfx.DrawString(ReportInfo[0], font, PdfSharp.Drawing.XBrushes.Black, new PdfSharp.Drawing.XPoint(10, 20));
                        gfx.DrawLine(PdfSharp.Drawing.XPens.Black, new PdfSharp.Drawing.XPoint(10, 22), new PdfSharp.Drawing.XPoint(586, 22));

                        font = new PdfSharp.Drawing.XFont("Courier New", 10, PdfSharp.Drawing.XFontStyle.Regular);

                        // The column header goes at y=38 with a gray rule at y=39.
                        gfx.DrawString(ReportInfo[1], font, PdfSharp.Drawing.XBrushes.Black, new PdfSharp.Drawing.XPoint(10, 38));
                        gfx.DrawLine(PdfSharp.Drawing.XPens.DarkGray, new PdfSharp.Drawing.XPoint(10, 39), new PdfSharp.Drawing.XPoint(586, 39));

                        // h is the line slot on the current page, and each row goes at y = 40 +
                        // h*15. The first page starts at h=2 (y=70) and runs to h=54 (y=850), so
                        // it holds 53 rows. Each further page restarts at h=1 (y=55) and holds 54
                        // rows, with no title or header.
                        int h = 2;
                        for (int s = 2; s < ReportInfo.Count; s++)
                        {
                            // When h reaches 55, a fresh page is added and drawing moves to it.
                            if (h >= 55)
                            {
                                gfx = PdfSharp.Drawing.XGraphics.FromPdfPage(outputDocument.AddPage());
                                h = 1;
                            }

                            gfx.DrawString(ReportInfo[s], font, PdfSharp.Drawing.XBrushes.Black, new PdfSharp.Drawing.XPoint(10, 40 + (h * 15)));
                            h++;
                        }
                    }

                    // Written only after the failure pages, so the summary ends up in the same
                    // file as the documents.
                    outputDocument.Save(resultReport);
                }

                // visualizzazione pdf
                ShowPdfClass.ViewPdf(dmodule.ConfigData.LocalConfigData.UseWindowsPDFViewer ? ShowPdfClass.ViewerTypeEnum.WINDOWS : ShowPdfClass.ViewerTypeEnum.DEVEXPRESS, resultReport, "Stampa documenti selezionati", (IntPtr)ParentHandle, true, OpenOnSecondaryScreen, defaultLookAndFeel1.LookAndFeel.SkinName);
                // The combined file gets the same viewer choice as single mode, and it also clears
                // the secondary-screen flag.
                OpenOnSecondaryScreen = false;

                // eliminazione file temporanei stampa
                foreach (string pdfFilePath in PrintReportsList)
                    File.Delete(pdfFilePath);
                // Leaves the list empty.
                PrintReportsList.Clear();
            }
        
            // Shared end for both modes. After this closing log the loop below unticks every node
            // that was ticked, failed ones included, so the next click starts from an empty
            // selection.
            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Fine funzione");
            Trace.Unindent();
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - barButtonViewFIle : fine funzione");

            // deselezione nodi checkati
            foreach (TreeListNode curNode in allCheckedNodes)
                curNode.Checked = false;
        }
        #endregion
    }
}
