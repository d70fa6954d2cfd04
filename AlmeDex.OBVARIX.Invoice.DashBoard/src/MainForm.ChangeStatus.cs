/*
 * Changes stored document status codes for the rows the user has ticked in the main form's tree
 * lists, driven by three ribbon buttons. Each handler gathers the checked nodes of a tab and works
 * out a new status string for each node, either through InvoiceStatus.SetStatus or from fixed
 * values. It then updates a header table through the shared dmodule table objects and inserts a
 * history row into dbTableRigheXml recording the old status, the new status and an operation code.
 * The first two handlers run the whole batch in one transaction and undo all of it if any update
 * or insert returns non-zero. The reset handler uses one transaction per invoice and gathers
 * per-invoice outcomes into an HTML report. After a batch, btApplyFilter_ItemClick reloads the
 * lists, except when the status-inversion handler has rolled back and returned.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.Security;
using System.Security.Principal;

using DevExpress.XtraEditors;
using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Nodes;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;

using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.DashBoard.Common;

using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;


namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : RibbonForm
    {
        #region "Gestione operazioni con fatture attiveda inviare"

        /// <summary>
        /// Sets the SENDER position of the stored status to the INVIO value for every checked node
        /// whose third column equals 1, on the send tab or the self-invoice tab, and logs each
        /// change as a history row. Every node shares one transaction, so a single failed update or
        /// insert undoes the whole batch. Nodes with any other flag are left unchanged and reported
        /// once after the commit.
        /// </summary>
        private void btCheckAsOK_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // nodes stays null when neither tab is selected, and the null test below treats that
            // like an empty selection.
            List<TreeListNode> nodes = null;
            if (tabControlMain.SelectedTabPage == xTabInviaFatt)
            {
                nodes = treeListInvioFE.GetAllCheckedNodes();
            }
            else if (tabControlMain.SelectedTabPage == xtraTabAutoFatture)
            {
                nodes = treeListAutoFatture.GetAllCheckedNodes();
            }

            if (nodes != null && nodes.Count > 0)
            {
                CDataCursor TestaDocumentoCursor = null;
                string initialInvoiceStatus = "";
                string status = "";
                // One transaction, opened on the header table's connection, is passed to every
                // select, update, GetNumber call and insert in the loop. This makes the batch
                // commit or roll back as a unit.
                IDbTransaction trans = dmodule.dbTableTestaXml.dbConnection.StartTransaction();

                // error collects any failure across the loop, and noEnable records that at least
                // one node was skipped by the flag test.
                bool error = false;
                bool noEnable = false;
                foreach (TreeListNode nd in nodes)
                {
                    // Column index 2 holds a numeric flag parsed with Convert.ToInt32. Only rows
                    // where it equals 1 are changed, and every other value just sets noEnable.
                    if (Convert.ToInt32(nd.GetValue(2).ToString()) == 1)
                    {
                        // The header key is the value of the node's last column, taken as index
                        // Columns.Count - 1 of treeListInvioFE. The select runs inside trans so it
                        // sees the batch's own earlier writes.
                        TestaDocumentoCursor = dmodule.dbTableTestaXml.Select2("IDTESTATA = " + nd.GetValue(treeListInvioFE.Columns.Count - 1).ToString(), null, true, trans);
                        // When no header row is found, the previous status defaults to eight '0'
                        // characters, the same width as the fixed statuses used elsewhere in this
                        // file.
                        initialInvoiceStatus = TestaDocumentoCursor.Eof ? "00000000" : TestaDocumentoCursor.GetCurrentItem().GetFieldValue("STATOFAT").ToString();
                        // The new status is derived from the previous one by SetStatus with INVIO
                        // at the SENDER index. Both strings are kept so the history row can record
                        // the before and after values.
                        status = InvoiceStatus.SetStatus(initialInvoiceStatus, InvoiceStatus.ValoreStato.INVIO, InvoiceStatus.StatoFatturaIndex.SENDER);

                        // The same dbTableTestaXml object is reused for every node and by the
                        // other handlers, so its field values are cleared before the three columns
                        // to write are set.
                        dmodule.dbTableTestaXml.ClearAllFieldsValue();
                        dmodule.dbTableTestaXml.SetFieldValue("STATOFAT", status);
                        dmodule.dbTableTestaXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                        // ULT_AGG is stored as eight-digit year-month-day text, built from the
                        // local clock.
                        dmodule.dbTableTestaXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));

                        // The code treats a zero return from Update as success. Any other value
                        // flags the batch as failed and skips the history row for this node.
                        if (dmodule.dbTableTestaXml.Update("IDTESTATA = " + nd.GetValue(treeListInvioFE.Columns.Count - 1).ToString(), trans) == 0)
                        {
                            // The history row repeats the header key so it can be joined back to
                            // the invoice whose status changed.
                            dmodule.dbTableRigheXml.SetFieldValue("IDTESTATA", nd.GetValue(treeListInvioFE.Columns.Count - 1).ToString());
                            // IDRIGA takes a number from dmodule.GetNumber(1, trans), which is
                            // called with the batch transaction.
                            dmodule.dbTableRigheXml.SetFieldValue("IDRIGA", dmodule.GetNumber(1, trans));
                            dmodule.dbTableRigheXml.SetFieldValue("STATOFAT", initialInvoiceStatus);
                            dmodule.dbTableRigheXml.SetFieldValue("STATOFAT2", status);
                            // The operation code is the enum value formatted by "X2" as two
                            // uppercase hex digits, so for example 26 becomes "1A".
                            dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.CambioStatoInvio).ToString("X2"));
                            dmodule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                            // The time keeps milliseconds (HH:mm:ss.fff), so several changes made
                            // in the same second still get distinct times.
                            dmodule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                            dmodule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                            dmodule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                            // Status-only history rows have no XML payload: FILEXML gets a
                            // one-byte array, NOMEZIP a single space, and the name fields empty
                            // strings.
                            dmodule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);
                            dmodule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                            // The fixed Italian note says the status was changed to delivered.
                            dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Modifica dello stato in consegnata");
                            dmodule.dbTableRigheXml.SetFieldValue("UTENTEOP", dmodule.ConfigData.User);
                            dmodule.dbTableRigheXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                            dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                            //if error on insert right table
                            if (dmodule.dbTableRigheXml.Insert(trans) != 0)
                            {
                                // Insert, like Update, is treated as successful only when it
                                // returns 0.
                                error = true;
                            }
                        }
                        else
                        {
                            //if error on update testa table
                            error = true;
                        }
                    }
                    else { noEnable = true; }
                }

                // Rollback or commit happens once for the whole batch, after the loop. Both calls
                // take trans by ref.
                if (error){
                    dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref trans);
                    // se non riesce l'update presento l'errore
                    WinControl.DPErrorMessage("Si sono verificati errori durante il salvataggio dei dati. Operazione fallita.", "Fattura Elettronica Pro");
                }else{
                    dmodule.dbTableTestaXml.dbConnection.DoCommit(ref trans);
                }

                // The skipped-rows warning appears only after a successful commit, so a failed
                // batch shows just the single error message.
                if (noEnable && (!error)){
                    WinControl.DPErrorMessage("Sono stati selezionati record non idonei all'operazione richiesta. Queste fatture non sono state modificate.", "Fattura Elettronica Pro");
                }

                //refresh list
                btApplyFilter_ItemClick(btApplyFilter, e);
               
            }
            else{WinControl.DPErrorMessage(NoNodeSelected, WinCaption);}
                        
        }

    

        /// <summary>
        /// Toggles the to-be-booked state of the checked received invoices, or the state of the
        /// checked NSO orders when the order tab is active. After a Yes confirmation it may ask for
        /// an assignee user. It then updates every eligible node inside one transaction, writes a
        /// history row per update, and reports counts after the commit.
        /// </summary>
        private void btContabChangeStatus_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            /* esco se non ho fatture nel nodo inviate e non contabilizzate */
            List<TreeListNode> nodes = (tabControlMain.SelectedTabPage == xtraTabOrdNSO) ? 
                treeListOrdNSO.GetAllCheckedNodes() : treeListFattRicevute.GetAllCheckedNodes();

            if (nodes.Count > 0)
            {
                // The prompt text depends on the active tab. Only a Yes answer proceeds; any other
                // answer shows a cancellation message and writes nothing.
                if (WinControl.DPAskMessage((tabControlMain.SelectedTabPage == xtraTabOrdNSO) ? 
                    "Questa funzione opererà l'inversione dello stato degli ordini NSO selezionati. " +Environment.NewLine+
                    "Quelle attualmente con stato \"in essere\" saranno contrassegnati come da \"verificare destinatario\" e viceversa. " + Environment.NewLine+
                    "Non saranno gestite i documenti già registrati in OBVARIX."+Environment.NewLine+
                    "Procedere con la funzione richiesta?":
                    "Questa funzione opererà l'inversione dello stato \"Da contabilizzare\" delle fatture selezionate. " + Environment.NewLine + 
                    "Quelle attualmente con stato da contabilizzare saranno contrassegnate come da non contabilizzare e viceversa. " + Environment.NewLine +
                    "Non saranno gestite i documenti già contabilizzati."+Environment.NewLine+
                    "Procedere con la funzione richiesta?", "Fattura Elettronica Pro") == DialogResult.Yes)
                {
                    // count2 and count1 track invoices moved to INVIO and to PREL at the CONTAB
                    // index, and count3 tracks invoices whose UTENTEFR is cleared. count6, count4
                    // and count5 track orders set to "00000003", set to "00000002", and skipped.
                    int count2 = 0; 
                    int count1 = 0; 
                    int count3 = 0; 
                    int count4 = 0; 
                    int count5 = 0; 
                    int count6 = 0;

                    string status = "";
                    string initialInvoiceStatus = "";

                    bool error = false;

                    // showChoose stays true unless exactly one already-booked invoice is checked,
                    // which suppresses the assignee dialog.
                    bool showChoose = true;
                    int updateResult = 0;
                    string idTestata = "";

                    CDataCursor TestaDocumentoCursor = null;
                    // trans is assigned only after the optional dialog, so cancelling the dialog
                    // returns before any transaction exists.
                    IDbTransaction trans;
                    // verifica se sia abilitata la scelta di destinazione da contabilizzare se attivo il peremesso 
                    if ((tabControlMain.SelectedTabPage != xtraTabOrdNSO && dmodule.ConfigData.AbilitaGestioneDirittoCambiaStatoFR
                        && dmodule.ConfigData.AbilitaContabilizPerUtente))
                    {
                        // The rights entry at index 6 must be "S" in any case, and the user must
                        // be active. Otherwise no dialog is shown, and SPPUserForFR and
                        // ActionChangeStatusContabOnRedInvioce keep whatever values the form
                        // fields already held.
                        if (dmodule.ConfigData.Diritti[6].ToString().ToUpper().Equals("S") && dmodule.ConfigData.IsUserActive)
                        {
                            // initial value for default chouise on operazion menu to work
                            SPPUserForFR = "";
                            // Both form fields are reset to an empty user and action 0 before a
                            // choice is taken, because the update loop reads them later.
                            ActionChangeStatusContabOnRedInvioce = 0;

                            // The dialog is seeded with the DaContabilizzare cell of the first
                            // checked node only, even when several nodes are checked.
                            SelectSPPUserForm selUser = new SelectSPPUserForm(dmodule, defaultLookAndFeel1.LookAndFeel.SkinName, true, nodes[0].GetValue(treeListFattRicevute.Columns["DaContabilizzare"].AbsoluteIndex).ToString().Trim());

                            if (nodes.Count == 1)
                            {
                                // For a single node, a trimmed Contabil. value of "3" marks it as
                                // booked. An info message is shown, the dialog is skipped, and
                                // action 1 is stored with the dialog's TheUserCode.
                                showChoose = nodes[0].GetValue(treeListFattRicevute.Columns["Contabil."].AbsoluteIndex).ToString().Trim() != "3";
                                if (!showChoose)
                                {
                                    WinControl.DPMessage("Documento contabilizzato, operazione non disponibile.", "Fattura Elettronica Pro");
                                    SPPUserForFR = selUser.TheUserCode;
                                    ActionChangeStatusContabOnRedInvioce = 1;
                                }
                                else
                                {
                                    // The node's current assignee is preselected in the dialog
                                    // only when its colUserFR cell is not null.
                                    if (nodes[0].GetValue(treeListFattRicevute.Columns["colUserFR"].AbsoluteIndex) != null)
                                    {
                                        selUser.SetDefaultUser(nodes[0].GetValue(treeListFattRicevute.Columns["colUserFR"].AbsoluteIndex).ToString());
                                    }
                                }

                            }

                            //mostro form scelta user assegnatario se necessario
                            if (showChoose)
                            {
                                // Cancelling the dialog ends the handler before any transaction
                                // starts, so nothing is written.
                                if (selUser.ShowDialog() == DialogResult.OK)
                                {
                                    SPPUserForFR = selUser.TheUserCode;
                                    ActionChangeStatusContabOnRedInvioce = selUser.ActionOnRedInvioce;
                                }
                                else
                                {
                                    WinControl.DPErrorMessage("Nessun utente selezionato. Impossibile assegnare documento da contabilizzare ad un utente. Operazione terminata", "Fattura Elettronica Pro");
                                    return;
                                }
                            }
                        }
                    }
                    // The transaction is opened on the connection of the table this tab edits:
                    // dbTableTestaNso for orders, dbTableTestaXml for invoices.
                    if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                    {
                        trans = dmodule.dbTableTestaNso.dbConnection.StartTransaction();
                    }
                    else
                    {
                        trans = dmodule.dbTableTestaXml.dbConnection.StartTransaction();
                    }

                    foreach (TreeListNode nd in nodes)
                    {
                        if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                        {
                            // For orders, column 1 holds the current state as text, and only "0",
                            // "2" and "3" are handled. For example, "2" becomes "00000003" and
                            // adds to count6, "3" becomes "00000002" and adds to count4, and "5"
                            // adds to count5 and is skipped.
                            initialInvoiceStatus = nd.GetValue(1).ToString();
                            if (initialInvoiceStatus != "0" &&
                                initialInvoiceStatus != "2" &&
                                initialInvoiceStatus != "3")
                            {
                                count5++;
                                continue;
                            }
                            else
                            {
                                if (initialInvoiceStatus == "0" ||
                                    initialInvoiceStatus == "2")
                                {
                                    status = "00000003";
                                    count6++;
                                }
                                else if (initialInvoiceStatus == "3")
                                {
                                    status = "00000002";
                                    count4++;
                                }
                            }
                        }

                        if (tabControlMain.SelectedTabPage != xtraTabOrdNSO)
                        {
                            // For invoices, the current status is reread from the header inside
                            // trans. A missing row again defaults to eight '0' characters.
                            TestaDocumentoCursor = dmodule.dbTableTestaXml.Select2("IDTESTATA = " + nd.GetValue(treeListFattRicevute.Columns.Count - 1).ToString(), null, true, trans);
                            initialInvoiceStatus = TestaDocumentoCursor.Eof ? "00000000" : TestaDocumentoCursor.GetCurrentItem().GetFieldValue("STATOFAT").ToString();
                            // Invoices whose CONTABILIZZATA position reads '3' are skipped without
                            // touching any counter.
                            if (InvoiceStatus.GetStatus(initialInvoiceStatus, InvoiceStatus.StatoFatturaIndex.CONTABILIZZATA) == '3')
                            {
                                continue;
                            }

                            // ConfermaDaContabilizzare decides where a column-1 value of 0 goes.
                            // When it is set, 0 and 2 get INVIO at CONTAB (count2) and 3 gets PREL
                            // (count1). When it is not set, 2 gets INVIO while 0 and 3 get PREL.
                            // Any other value skips the node.
                            if (dmodule.ConfigData.ConfermaDaContabilizzare)
                            {
                                if (Convert.ToInt32(nd.GetValue(1).ToString()) == 2 ||
                                    Convert.ToInt32(nd.GetValue(1).ToString()) == 0)
                                {
                                    status = InvoiceStatus.SetStatus(initialInvoiceStatus, InvoiceStatus.ValoreStato.INVIO, InvoiceStatus.StatoFatturaIndex.CONTAB);
                                    count2++;
                                }
                                else if (Convert.ToInt32(nd.GetValue(1).ToString()) == 3)
                                {
                                    status = InvoiceStatus.SetStatus(initialInvoiceStatus, InvoiceStatus.ValoreStato.PREL, InvoiceStatus.StatoFatturaIndex.CONTAB);
                                    count1++;
                                }
                                else
                                {
                                    continue;
                                }
                            }
                            else
                            {
                                if (Convert.ToInt32(nd.GetValue(1).ToString()) == 2)
                                {
                                    status = InvoiceStatus.SetStatus(initialInvoiceStatus, InvoiceStatus.ValoreStato.INVIO, InvoiceStatus.StatoFatturaIndex.CONTAB);
                                    count2++;
                                }
                                else if (Convert.ToInt32(nd.GetValue(1).ToString()) == 3 ||
                                         Convert.ToInt32(nd.GetValue(1).ToString()) == 0)
                                {
                                    status = InvoiceStatus.SetStatus(initialInvoiceStatus, InvoiceStatus.ValoreStato.PREL, InvoiceStatus.StatoFatturaIndex.CONTAB);
                                    count1++;
                                }
                                else
                                {
                                    continue;
                                }
                            }
                           
                            // The shared header object is cleared so only STATOFAT, the optional
                            // UTENTEFR, UTENTE and ULT_AGG are written for this node.
                            dmodule.dbTableTestaXml.ClearAllFieldsValue();
                            dmodule.dbTableTestaXml.SetFieldValue("STATOFAT", status);
                            // With both per-user flags set, UTENTEFR is cleared when action 0 is
                            // chosen and the new CONTAB position reads '2'. Otherwise it gets
                            // SPPUserForFR as set above or as the field already held.
                            if (dmodule.ConfigData.AbilitaGestioneDirittoCambiaStatoFR
                                && dmodule.ConfigData.AbilitaContabilizPerUtente)
                            {
                                if (ActionChangeStatusContabOnRedInvioce == 0 &&
                                    InvoiceStatus.GetStatus(status, InvoiceStatus.StatoFatturaIndex.CONTAB) == '2')
                                {
                                    count3++;
                                    dmodule.dbTableTestaXml.SetFieldValue("UTENTEFR", "");
                                }
                                else
                                {
                                    dmodule.dbTableTestaXml.SetFieldValue("UTENTEFR", SPPUserForFR);
                                }

                            }

                            dmodule.dbTableTestaXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                            dmodule.dbTableTestaXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));

                            // updateResult and idTestata carry the outcome and key out of either
                            // branch to the shared history-row code below.
                            updateResult = dmodule.dbTableTestaXml.Update("IDTESTATA = " + nd.GetValue(treeListFattRicevute.Columns.Count - 1).ToString(), trans);
                            idTestata = nd.GetValue(treeListFattRicevute.Columns.Count - 1).ToString();
                       
                        }
                        else
                        {
                            dmodule.dbTableTestaNso.ClearAllFieldsValue();
                            // Orders store their fixed status in STATOORD of dbTableTestaNso,
                            // keyed by the last column of treeListOrdNSO.
                            dmodule.dbTableTestaNso.SetFieldValue("STATOORD", status);
                            dmodule.dbTableTestaNso.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                            dmodule.dbTableTestaNso.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));

                            updateResult = dmodule.dbTableTestaNso.Update("IDTESTATA = " + nd.GetValue(treeListOrdNSO.Columns.Count - 1).ToString(), trans);
                            idTestata = nd.GetValue(treeListOrdNSO.Columns.Count - 1).ToString();
                        
                        }
                      
                        // History rows for both invoices and orders go to dbTableRigheXml. A
                        // non-zero update result flags the batch as failed and no history row is
                        // written for that node.
                        if (updateResult == 0)
                        {
                            dmodule.dbTableRigheXml.SetFieldValue("IDTESTATA", idTestata);
                            dmodule.dbTableRigheXml.SetFieldValue("IDRIGA", dmodule.GetNumber(1, trans));
                            // The old status is left-padded with '0' to eight characters because
                            // an order's state comes from the tree as a single digit, so "3" is
                            // stored as "00000003".
                            dmodule.dbTableRigheXml.SetFieldValue("STATOFAT", initialInvoiceStatus.PadLeft(8,'0'));
                            dmodule.dbTableRigheXml.SetFieldValue("STATOFAT2", status);
                            if (tabControlMain.SelectedTabPage != xtraTabOrdNSO)
                            {
                                dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.CambioStatoContab).ToString("X2"));
                            }
                            else
                            {
                                // Orders use a literal operation code: 160 formatted with "X2" is
                                // "A0".
                                dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", 160.ToString("X2"));
                            }
                            
                            dmodule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                            dmodule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                            dmodule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                            dmodule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                            dmodule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);
                            dmodule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                            
                            if (tabControlMain.SelectedTabPage != xtraTabOrdNSO)
                            {
                                // The annotation text depends on the tab: one note for invoice
                                // booking changes and another for order status changes.
                                dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Modifica dello stato in da contabilizzare");
                            }
                            else
                            {
                                dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Modifica dello stato ordine NSO");
                            }
                            dmodule.dbTableRigheXml.SetFieldValue("UTENTEOP", dmodule.ConfigData.User);
                            dmodule.dbTableRigheXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                            dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));

                            if (dmodule.dbTableRigheXml.Insert(trans) != 0)
                            {
                                error = true;
                            }
                        }
                        else
                        {
                            error = true;
                        }
                    }

                    // Any failure rolls back the whole batch on the connection it was opened on.
                    // The handler then returns without refreshing the lists.
                    if (error)
                    {
                        if (tabControlMain.SelectedTabPage != xtraTabOrdNSO)
                        {
                            dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref trans);
                        }
                        else
                        {
                            dmodule.dbTableTestaNso.dbConnection.DoRollBack(ref trans);
                        }
                        WinControl.DPErrorMessage("Si sono verificati errori durante il salvataggio dei dati. Operazione fallita.", "Fattura Elettronica Pro");
                        return;
                    }
                    else
                    {
                        if (tabControlMain.SelectedTabPage != xtraTabOrdNSO)
                        {
                            dmodule.dbTableTestaXml.dbConnection.DoCommit(ref trans);
                            if (dmodule.ConfigData.AbilitaGestioneDirittoCambiaStatoFR && dmodule.ConfigData.AbilitaContabilizPerUtente)
                            {
                                // The summary reports count2 + count1 as the changed total, so
                                // count2 = 3 and count1 = 2 shows 5. The count3 line is added only
                                // when per-user booking is enabled.
                                WinControl.DPMessage("E' stato modificato lo stato di " + (count2 + count1) + " fatture : " + Environment.NewLine +
                                               count2 + " da non contabilizzare a da contabilizzare " + Environment.NewLine + count1 + " da contabilizzare a non da contabilizzare " + Environment.NewLine + count3 + " non assegnate, o con assegnazione rimossa, per stato da non contabilizzare",
                                               "Fattura Elettronica Pro");
                            }
                            else
                            {
                                WinControl.DPMessage("E' stato modificato lo stato di " + (count2 + count1) + " fatture : " + Environment.NewLine +
                                               count2 + " da non contabilizzare a da contabilizzare " + Environment.NewLine + count1 + " da contabilizzare a non da contabilizzare.",
                                               "Fattura Elettronica Pro");
                            }

                        }
                        else
                        {
                            dmodule.dbTableTestaNso.dbConnection.DoCommit(ref trans);
                            // The order total is the sum of count6, count4 and count5, so 2 + 1 +
                            // 1 shows 4, with 1 of them listed as not modifiable.
                            WinControl.DPMessage("E' stato modificato lo stato di " + (count6 + count4 + count5) + " ordini : " + Environment.NewLine +
                                               count6 + " da \"verificare destinatario\"/\"non gestito\" ad \"in essere\" " + Environment.NewLine + count4 +
                                               " da \"in essere\" a non da \"verificare destinatario\"" + Environment.NewLine + count5 + " non modificabili."
                                               , "Fattura Elettronica Pro");
                        }
                    }

                    //refresh data
                    btApplyFilter_ItemClick(btApplyFilter, e);
                }
                else
                {
                    WinControl.DPMessage("Operazione annullata dall'utente.", "Fattura Elettronica Pro");
                }
            }
            else
            {
                WinControl.DPErrorMessage(NoNodeSelected, WinCaption);
            }
        }


        /// <summary>
        /// Sets the SENDER position of each checked invoice on the send tab to the NEXT value,
        /// after a confirmation and a required reason. Each invoice gets its own transaction, so a
        /// failure is recorded for that invoice in a CSignOutCome list and does not undo the
        /// others. The list then feeds an HTML report dialog.
        /// </summary>
        private void btResetSendStatus_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            List<TreeListNode> nodes = treeListInvioFE.GetAllCheckedNodes();
            if (nodes.Count > 0)
            {
                if (WinControl.DPAskMessage("Questa funzione opererà l'inversione dello stato da \"in attesa di notifica SdI\" a \"da inviare\" delle fatture selezionate. " + Environment.NewLine +
                "Questa operazione deve essere svolta solo in caso di particolare necessità, per evitare di compromettere il corretto funzionamento del modulo Fattura Elettronica Pro. " + Environment.NewLine +
                "Procedere con la funzione richiesta?", "Fattura Elettronica Pro") == DialogResult.Yes)
                {
                    //chiedo la motivazione
                    string operationReason = DevExpress.XtraEditors.XtraInputBox.Show("Inserire la motivazione per l'operazione richiesta", "Fattura Elettronica Pro", "Errata configurazione indirizzo SdI per invio fatture.");
                    // The input box is prefilled with a default reason. An empty or null result
                    // stops the handler with an error, and nothing is changed.
                    if (!string.IsNullOrEmpty(operationReason))
                    {
                        List<CSignOutCome> res = new List<CSignOutCome>();
                        foreach (TreeListNode nd in nodes)
                        {
                            CSignOutCome result = new CSignOutCome();
                            // Columns 4 and 3 supply the trimmed invoice number and date shown in
                            // the report.
                            result.Numfat = nd.GetValue(4).ToString().Trim();
                            result.DataFat = nd.GetValue(3).ToString().Trim();
                            // This read passes a null transaction. A missing header produces a
                            // failed result with a fixed message instead of an update.
                            CDataCursor TestaDocumentoCursor = dmodule.dbTableTestaXml.Select2("IDTESTATA = " + nd.GetValue(treeListInvioFE.Columns.Count - 1).ToString().Trim(),
                                null, false, null);
                            if (!TestaDocumentoCursor.Eof)
                            {
                                string initialInvoiceStatus = TestaDocumentoCursor.GetCurrentItem().GetFieldValue("STATOFAT").ToString().Trim();
                                string status = InvoiceStatus.SetStatus(initialInvoiceStatus, InvoiceStatus.ValoreStato.NEXT, InvoiceStatus.StatoFatturaIndex.SENDER);

                                // A fresh transaction per invoice means an invoice already
                                // committed stays committed when a later one fails.
                                IDbTransaction trans = dmodule.dbTableTestaXml.dbConnection.StartTransaction();
                                try
                                {
                                    dmodule.dbTableTestaXml.ClearAllFieldsValue();
                                    dmodule.dbTableTestaXml.SetFieldValue("STATOFAT", status);
                                    dmodule.dbTableTestaXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                                    dmodule.dbTableTestaXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));

                                    // As in the other handlers, only a zero return from Update
                                    // leads on to the history insert.
                                    if (dmodule.dbTableTestaXml.Update("IDTESTATA = " + nd.GetValue(treeListInvioFE.Columns.Count - 1).ToString().Trim(), trans) == 0)
                                    {
                                        dmodule.dbTableRigheXml.SetFieldValue("IDTESTATA", nd.GetValue(treeListInvioFE.Columns.Count - 1).ToString().Trim());
                                        dmodule.dbTableRigheXml.SetFieldValue("IDRIGA", dmodule.GetNumber(1, trans));
                                        dmodule.dbTableRigheXml.SetFieldValue("STATOFAT", initialInvoiceStatus);
                                        dmodule.dbTableRigheXml.SetFieldValue("STATOFAT2", status);
                                        // The reset's operation code is the literal 100 formatted
                                        // with "X2", which is "64".
                                        dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", 100.ToString("X2"));
                                        dmodule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                                        dmodule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                                        dmodule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                                        dmodule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                                        dmodule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);
                                        dmodule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                                        // The reason the user typed becomes the history row's
                                        // annotation.
                                        dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", operationReason);
                                        dmodule.dbTableRigheXml.SetFieldValue("UTENTEOP", dmodule.ConfigData.User);
                                        dmodule.dbTableRigheXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                                        dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                                        //if error on insert right table
                                        if (dmodule.dbTableRigheXml.Insert(trans) == 0)
                                        {
                                            // Only a zero Insert result commits this invoice's
                                            // transaction and marks it as processed.
                                            dmodule.dbTableTestaXml.dbConnection.DoCommit(ref trans);
                                            result.Signed = true;
                                        }
                                        else
                                        {
                                            dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref trans);
                                            result.Signed = false;
                                            // The failure text shown in the report comes from
                                            // dmodule.lastSqlError.
                                            result.SignError = dmodule.lastSqlError;
                                        }
                                    }
                                    else
                                    {
                                        //if error on update testa table
                                        dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref trans);
                                        result.Signed = false;
                                        result.SignError = dmodule.lastSqlError;
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Any exception from the field writes, GetNumber, the update
                                    // or the insert rolls back this invoice only and stores the
                                    // exception message as its error.
                                    dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref trans);
                                    result.Signed = false;
                                    result.SignError = ex.Message;
                                }
                            }
                            else
                            {
                                result.Signed = false;
                                result.SignError = "Errore reperimento dati fattura dall'archivio.";
                            }
                            res.Add(result);
                        }

                        #region "Report risultati"
                        // The report is an HTML table whose header row labels the number, date,
                        // outcome and error columns.
                        string message = "<table style=\"height: 49px;\" border=\"0\" width=\"100%\" cellspacing=\"3\" cellpadding=\"3\"><tr><td style=\"text-align: left;\"><strong>"+
                            "Numero fattura"+"</strong></td><td style=\"text-align: left;\"><strong>"+
                            "Data"+"</strong></td><td style=\"text-align: left;\"><strong>"+
                            "Esito"+"</strong></td><td style=\"text-align: left;\"><strong>"+
                            "Errore"+"</strong></td></tr>";

                        foreach (CSignOutCome sr in res)
                        {
                            // Each result adds one row. Successful rows say Processata with an
                            // empty error cell, and failed rows say Errore and carry SignError.
                            message += "<tr><td>" + sr.Numfat + "</td><td>" + sr.DataFat + "</td><td>";
                            message += sr.Signed ? "Processata"+"</td><td>" : "Errore"+"</td><td>";
                            message += sr.Signed ? "</td></tr>" : sr.SignError + "</td></tr>";
                        }
                        message += "</table>";

                        string invioceResultMethod = "<p style = \"text-align: center;\"><strong>Report ripristino fatture come da inviare</strong></p>";
                        // The reason is shown above the table under a centred title.
                        string invioceResultMethod1 = "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Motivazione ripristino : " + operationReason + "<br/></span></p>";

                        ViewValidateResultForm vlf = new ViewValidateResultForm(invioceResultMethod + invioceResultMethod1 + message, dmodule, this);
                        vlf.Text = "Fattura Elettronica Pro - Report ripristino fatture come da inviare";
                        vlf.ShowDialog(this);
                        // When ParentHandle is positive, the parent window is brought back to the
                        // foreground after the modal report closes. The handle is converted to int
                        // for SetForegroundWindow.
                        if (ParentHandle > 0)
                        {
                            SetForegroundWindow(Convert.ToInt32(ParentHandle));
                        }
                        // The report form is disposed once its modal dialog returns.
                        vlf.Dispose();
                        #endregion 
                        res.Clear();

                        //refresh data
                        btApplyFilter_ItemClick(btApplyFilter, e);
                    }
                    else
                    {
                        WinControl.DPErrorMessage("Impossibile procedere : nessuna motivazione indicata.", WinCaption);
                    }

                }
                else
                {
                    WinControl.DPMessage("Operazione annullata dall'utente.", "Fattura Elettronica Pro");
                }
            }
            else
            {
                WinControl.DPErrorMessage(NoNodeSelected, WinCaption);
            }
        }
        #endregion Handlers invio elettronico
    }

}
