/*
 * Sends the invoices checked in the tree list of the active tab, either by SMTP mail or by writing
 * the invoice files into a HUB folder, and then shows an HTML report of the outcome. Each checked
 * node is claimed by raising its UPDCOUNT. Its TESTAXML row is then loaded and the signature rules
 * are checked. The file bytes are read from TESTAXML or RIGHEXML and either sent one by one or
 * gathered into a single zip archive. The handler shares MailReport, MailAttachName and
 * mailMessage with the rest of the form, and UpdateSendMailStatus records each outcome. Every call
 * that is handed xTr is followed by dropping it, so the next invoice opens its own transaction.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Nodes;
using Ionic.Zip;
using SolraLix;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.DashBoard.Common;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : RibbonForm
    {
        /// <summary>
        /// Runs end to end on one click. In mail mode it connects to SMTP first and returns at once
        /// on a nonzero result, before any invoice is touched and without a report.
        /// smtpServer.DisConnect is called at the end in both modes, and the grids are refreshed
        /// through btApplyFilter whenever at least one node was checked.
        /// </summary>
        private void btSendEmail_ItemClick(object sender, ItemClickEventArgs e)
        {
            DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Inizio funzione");
            System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - Inizio funzione");

            // Null in mail mode. In HUB mode it holds the transaction of the invoice being
            // processed.
            IDbTransaction       xTr   = null;
            // idTestata and updCount keep the values of the last invoice claimed. The zip branch
            // after the loop relies on this.
            string               idTestata = "";
            int                  updCount  = 0;
            // Optimistic check: updCount is the value the grid showed, and after the increment the
            // row must hold updCount + 1. For example, grid 4, increment to 5, reread 5: 4 == 5 -
            // 1 passes. If another user also incremented it, the reread gives 6 and the invoice is
            // refused.
            int                  newUpdCount = 0;

            if (!dmodule.ConfigData.UseHUB())
            {
                int ret = smtpServer.Connect();

                if (ret != 0)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Smtp non connesso");
                    System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - invio email smtp non connesso");
                    return;
                }
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "SendB2BnoSign: " + (dmodule.ConfigData.SendB2BnoSign ? "S" : "N"));
            DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "SendB2BnoSign: " + (dmodule.ConfigData.VARHUBSign ? "S" : "N"));
            DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "SendB2BnoSign: " + (dmodule.ConfigData.GenericHUBSign ? "S" : "N"));

            System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - SendB2BnoSign: " + (dmodule.ConfigData.SendB2BnoSign ? "S" : "N"));
            // Each hub trace line is written only when that hub is enabled, while the log lines
            // above always record all three signing flags.
            System.Diagnostics.Trace.WriteLineIf(dmodule.ConfigData.UseVARHUB, "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - SendB2BnoSign: " + (dmodule.ConfigData.VARHUBSign ? "S" : "N"));
            System.Diagnostics.Trace.WriteLineIf(dmodule.ConfigData.UseGenericHUB, "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - SendB2BnoSign: " + (dmodule.ConfigData.GenericHUBSign ? "S" : "N"));

            TreeList      invoiceTable = null;

            // If none of the three tabs is active, invoiceTable stays null, selNodes is empty and
            // the user gets the NoNodeSelected message.
            if (tabControlMain.SelectedTabPage == xTabInviaFatt)
            {
                invoiceTable = treeListInvioFE;
            }
            else if (tabControlMain.SelectedTabPage == xtraTabFattInviareB2G)
            { 
                invoiceTable = treeListFattInvioPA;
            }
            else if (tabControlMain.SelectedTabPage == xtraTabAutoFatture)
            {
                invoiceTable = treeListAutoFatture;
            }

            // Created only when ZipMultipleInvoice is on. xInviata becomes true once an invoice
            // reaches the send step (single mode) or the archive passes its size check (zip mode).
            ZipFile xtSaveZip = null;
            bool    xInviata  = false;
          
            // MailReport is cleared per invoice in single mode, while xTmpSendMailReport receives
            // every entry. At the end it replaces MailReport, so the report lists all invoices.
            MailReport.Clear();
            SendMailReport xTmpSendMailReport = new SendMailReport();

            CDataCursor xData         = null;
            MailExtraData xMailExtraData = null;
            string xTipoFirma         = "";
            string xXmlName           = "";
            string xStatoFat          = "00000000";
            string xIsPA              = "";
            // Accumulates HTML table rows for invoices discarded before any database change; they
            // are shown in their own section of the report.
            string xXmlSTR            = "";
            // Holds the invoice bytes of the current invoice. It is reused across loop iterations
            // and set to null when the file of the current invoice cannot be read.
            byte[] xXml               = new byte[1];
            // Counts invoices whose bytes were read, not bytes. The archive is saved only when it
            // is above zero.
            int    fileSize           = 0;

            List<TreeListNode> selNodes = (invoiceTable != null) ? invoiceTable.GetAllCheckedNodes() : new List<TreeListNode>();
            if (selNodes.Count > 0)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Fatture da inviare = " + selNodes.Count.ToString());
                System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - fatture da inviare = " + selNodes.Count.ToString());

                if (dmodule.ConfigData.ZipMultipleInvoice)
                {
                    xtSaveZip = new ZipFile();
                }

                foreach (TreeListNode xNode in selNodes)
                {
                    // Column 2 holds a char status and only '0' is sendable. Any other value adds
                    // a discarded row, and the wording depends on HUB mode. Columns 4 and 3 fill
                    // the first two cells.
                    if ((char)xNode.GetValue(2) != '0')
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "La fattura (idtestata = " + xNode.GetValue(invoiceTable.Columns.Count - 1).ToString() + " non risulta da inviare");
                        System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - la fattura (idtestata = " + xNode.GetValue(invoiceTable.Columns.Count - 1).ToString() + " non risulta da inviare");
                        if (!dmodule.ConfigData.UseHUB())
                        {
                            xXmlSTR += "<tr><td>" + xNode.GetValue(4).ToString() + "</td><td>" + xNode.GetValue(3).ToString() + "</td><td>Fattura già inviata per mail a SdI</td></tr>";
                        }
                        else
                        {
                            xXmlSTR += "<tr><td>" + xNode.GetValue(4).ToString() + "</td><td>" + xNode.GetValue(3).ToString() + "</td><td>Fattura già consegnata ad HUB</td></tr>";
                        }
                    }
                    else
                    {
                        // In single mode MailReport.mailList then holds only the current invoice,
                        // so mailList[Count - 1] below always refers to it. In zip mode the list
                        // keeps growing so the post-loop pass can mark every entry.
                        if (!dmodule.ConfigData.ZipMultipleInvoice)
                        {
                            MailReport.mailList.Clear();
                        }
                        // The last grid column holds IDTESTATA and the one before it holds
                        // UPDCOUNT as loaded into the grid.
                        idTestata = xNode.GetValue(invoiceTable.Columns.Count - 1).ToString().Trim();
                        updCount  = Convert.ToInt32(xNode.GetValue(invoiceTable.Columns.Count - 2));
                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "idTestata = " + idTestata + " / updcount = " + updCount.ToString());
                        System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - idTestata = " + idTestata + " / updcount = " + updCount.ToString());
                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Sql = UPDATE TESTAXML SET UPDCOUNT = " + (Convert.ToInt32(xNode.GetValue(invoiceTable.Columns.Count - 2)) + 1).ToString() + " WHERE IDTESTATA = " + xNode.GetValue(invoiceTable.Columns.Count - 1).ToString());
                        System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - sql = UPDATE TESTAXML SET UPDCOUNT = UPDCOUNT + 1 WHERE IDTESTATA = " + xNode.GetValue(invoiceTable.Columns.Count - 1).ToString());

                        // The increment claims the invoice before any check. A nonzero result
                        // skips it with only a log line, without a report entry or a discarded
                        // row.
                        if (dmodule.dbTableTestaXml.ExecuteNoQuery("UPDATE TESTAXML SET UPDCOUNT = (UPDCOUNT + 1) WHERE IDTESTATA = " + xNode.GetValue(invoiceTable.Columns.Count - 1).ToString(), true) != 0)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Sql = UPDATE TESTAXML SET UPDCOUNT = UPDCOUNT + 1 WHERE IDTESTATA = " + xNode.GetValue(invoiceTable.Columns.Count - 1).ToString() + " FAILED");
                            continue;
                        }

                        // A transaction is opened only in HUB mode; in mail mode xTr stays null. A
                        // new one is started only when none exists yet (UpdateSendMailStatus ends
                        // the one it is given, which is then dropped) or the previous one was
                        // ended by a rollback.
                        if (xTr == null || (xTr.Connection == null && !dmodule.dbTableTestaXml.dbConnection.IsActiveTransaction))
                        {
                            xTr = dmodule.ConfigData.UseHUB() ? dmodule.dbTableTestaXml.dbConnection.StartTransaction() : null;
                        }

                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "SELECT * FROM TESTAXML WHERE IDTESTATA = " + xNode.GetValue(invoiceTable.Columns.Count - 1).ToString());
                        System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - SELECT * FROM TESTAXML WHERE IDTESTATA = " + xNode.GetValue(invoiceTable.Columns.Count - 1).ToString());

                        // Only rows with STATO = 'S' qualify. If none is found, the else branch
                        // below reports the invoice using grid data.
                        xData = dmodule.dbTableTestaXml.Select2("IDTESTATA = " + xNode.GetValue(invoiceTable.Columns.Count - 1).ToString() + " AND STATO = 'S'", null, false, xTr);

                        if (!xData.Eof)
                        {
                            try
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Record trovati = " + xData.retList.Count.ToString());
                                System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - record trovati = " + xData.retList.Count.ToString());
                                // FIRMA becomes the file extension. It is "p7m" for a signed
                                // envelope and defaults to "xml" when empty.
                                xTipoFirma = xData.GetCurrentItem().GetFieldValue("FIRMA", false).ToString().Trim();

                                if (string.IsNullOrEmpty(xTipoFirma)) 
                                { 
                                    xTipoFirma = "xml"; 
                                }
                                xXmlName = xData.GetCurrentItem().GetFieldValue("NOMEXML", false).ToString().Trim();
                                xStatoFat = xData.GetCurrentItem().GetFieldValue("STATOFAT", false).ToString().Trim();
                                xIsPA     = xData.GetCurrentItem().GetFieldValue("FATPA_SN", false).ToString().Trim();
                                DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Tipo firma = " + xTipoFirma + " / " +
                                                                              "NomeXml = "    + xXmlName   + " / " + 
                                                                              "Statofat = "   + xStatoFat  + " / " + 
                                                                              "isPA = "       + xIsPA);
                                System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - tipo firma = " + xTipoFirma + " / NomeXml = " + xXmlName + " / Statofat = " + xStatoFat + " / isPA = " + xIsPA);

                                // FATPA_SN "S" marks a public-administration invoice, which must
                                // be signed. A signed invoice has the value "3" at the
                                // Query_FiFile_flFirmato position of STATOFAT.
                                if (xIsPA.ToUpper().Trim().Equals("S"))
                                {
                                    if (!dmodule.ConfigData.UseHUB())
                                    { 
                                        if (!InvoiceStatus.GetStatus(xStatoFat, InvoiceStatus.StatoFatturaIndex.Query_FiFile_flFirmato).ToString().Equals("3"))
                                        {
                                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "la fattura PA (idtestata = " + idTestata + ") non è firmata");
                                            System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - la fattura PA (idtestata = " + idTestata + ") non è firmata");
                                            xXmlSTR += "<tr><td>" + xNode.GetValue(4).ToString() + "</td><td>" + xNode.GetValue(3).ToString() + "</td><td>Fattura non firmata (le fatture per P.A. devono essere obbligatoriamente firmate)</td></tr>";
                                            dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref xTr);
                                            continue;
                                        }
                                    }
                                    else
                                    {
                                        // In HUB mode an unsigned PA invoice passes only if every
                                        // enabled hub has its signing option on. For example, with
                                        // UseVARHUB true and VARHUBSign false the inner test is
                                        // false, so the invoice is refused. With only the generic
                                        // hub enabled and GenericHUBSign true it passes.
                                        if (!InvoiceStatus.GetStatus(xStatoFat, InvoiceStatus.StatoFatturaIndex.Query_FiFile_flFirmato).ToString().Equals("3") && 
                                            !((!dmodule.ConfigData.UseVARHUB || dmodule.ConfigData.VARHUBSign) && (!dmodule.ConfigData.UseGenericHUB || dmodule.ConfigData.GenericHUBSign)))
                                        {
                                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "La fattura PA (idtestata = " + idTestata + ") non è firmata e non è impostata l'opzione firma HUB");
                                            System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - la fattura PA (idtestata = " + idTestata + ") non è firmata e non è impostata l'opzione firma HUB");
                                            xXmlSTR += "<tr><td>" + xNode.GetValue(4).ToString() + "</td><td>" + xNode.GetValue(3).ToString() + "</td><td>Fattura non firmata (firma HUB non abilitata) : le fatture per P.A. devono essere obbligatoriamente firmate</td></tr>";
                                            dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref xTr);
                                            continue;
                                        }
                                    }
                                }
                                else
                                {
                                    // A B2B/B2C invoice may go unsigned only when SendB2BnoSign is
                                    // on. Otherwise it needs the same "3" status as above.
                                    if (!dmodule.ConfigData.SendB2BnoSign)
                                    {
                                        if (!InvoiceStatus.GetStatus(xStatoFat, InvoiceStatus.StatoFatturaIndex.Query_FiFile_flFirmato).ToString().Equals("3"))
                                        {
                                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "La fattura B2B/B2C (idtestata = " + idTestata + ") non è firmata e invio ft. non firmate non è attivo");
                                            System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - la fattura B2B/B2C (idtestata = " + idTestata + ") non è firmata e invio ft. non firmate non è attivo");
                                            xXmlSTR += "<tr><td>" + xNode.GetValue(4).ToString() + "</td><td>" + xNode.GetValue(3).ToString() + "</td><td>Fattura non firmata (flag 'Invio fatture non firmate (B2B)' non attivo)</td></tr>";
                                            // Refused invoices are rolled back and listed only as
                                            // discarded rows. They add no MailReport entry and do
                                            // not raise SendMailError.
                                            dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref xTr);
                                            continue;
                                        }
                                    }
                                }
                            }
                            catch (Exception)
                            {
                                xTipoFirma = "xml";
                            }

                            // Unsigned files are stored in TESTAXML.FILEXML, while p7m files are
                            // read from RIGHEXML further down. A read error is logged and leaves
                            // xXml null, so the invoice is not sent.
                            if (!xTipoFirma.ToLower().Equals("p7m"))
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Lettura xml da TESTAXML");
                                System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - lettura xml da TESTAXML");
                                try
                                {
                                    xXml = (byte[])xData.GetCurrentItem().GetFieldValue("FILEXML", false);
                                }
                                catch (Exception exc)
                                {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore lettura file XML : " + exc.Message);
                                    xXml = null;
                                }
                                if (xXml != null) ++fileSize;
                            }
                        }
                        else
                        {
                            // The invoice gets a report entry with false at index 4 and the
                            // message at index 5. SendMailError is not increased, and in HUB mode
                            // the open transaction is kept for the next invoice.
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Nessun record trovato per la fattura selezionata.");
                            // The grid shows the date as dd/MM/yyyy and the report wants yyyyMMdd;
                            // the B2G list has an extra column at 3, so its date and number sit one
                            // place further right.
                            int    xDateCol  = (invoiceTable == treeListFattInvioPA) ? 4 : 3;
                            string xGridDate = xNode.GetValue(xDateCol).ToString();
                            // For example, characters 6–9, 3–4 and 0–1 of a dd/MM/yyyy cell are
                            // joined as yyyyMMdd, which is the format the report later slices back
                            // into dd/MM/yyyy.
                            xMailExtraData = new MailExtraData(new object[] { Convert.ToInt32(xNode.GetValue(invoiceTable.Columns.Count - 1).ToString()),
                                                                                               0,
                                                                                               xNode.GetValue(xDateCol + 1).ToString().Trim(),
                                                                                               xGridDate.Substring(6, 4) + xGridDate.Substring(3, 2) + xGridDate.Substring(0, 2),
                                                                                               false,
                                                                                               "Nessun record trovato per la seleziona immessa",
                                                                                                "",
                                                                                               "" });
                            // Stored on mailMessage as well as in both reports, so all three refer
                            // to the same entry object.
                            mailMessage.mailExtraData = xMailExtraData;
                            MailReport.mailList.Add(xMailExtraData);
                            xTmpSendMailReport.mailList.Add(xMailExtraData);
                            continue;
                        }

                        // Entry positions used in this handler: 0 = IDTESTATA, 2 = number, 3 =
                        // date as yyyyMMdd, 4 = outcome, 5 = error text, 7 = archive path.
                        // Position 4 starts as an empty string, which the zip pass treats as still
                        // pending.
                        xMailExtraData = new MailExtraData(new object[] { Convert.ToInt32(xNode.GetValue(invoiceTable.Columns.Count - 1).ToString()),
                                                                                               0,
                                                                                               xData.GetCurrentItem().GetFieldValue("NUMFAT",  false).ToString().Trim(),
                                                                                               xData.GetCurrentItem().GetFieldValue("DATAFAT", false).ToString().Trim(),
                                                                                               "",
                                                                                               "",
                                                                                               "",
                                                                                               "" });
                        mailMessage.mailExtraData = xMailExtraData;
                        MailReport.mailList.Add(xMailExtraData);
                        xTmpSendMailReport.mailList.Add(xMailExtraData);

                        // A signed file is read from the RIGHEXML row with the lowest IDRIGA for
                        // this header, inside xTr when one is open.
                        if (xTipoFirma.ToLower().Equals("p7m"))
                        {
                            IDataReader xdr = null;
                            // Reset so that bytes left from a previous invoice cannot be sent for
                            // this one.
                            xXml = null;
                            DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Lettura xml da RIGHEXML");
                            DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Sql = SELECT MIN(IDRIGA) AS RIGA FROM RIGHEXML WHERE IDTESTATA = " + xNode.GetValue(invoiceTable.Columns.Count - 1).ToString());
                            System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - lettura xml da RIGHEXML");
                            System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - sql = SELECT MIN(IDRIGA) AS RIGA FROM RIGHEXML WHERE IDTESTATA = " + xNode.GetValue(invoiceTable.Columns.Count - 1).ToString());

                            if (dmodule.dbTableRigheXml.ExecuteQuery("SELECT MIN(IDRIGA) AS RIGA FROM RIGHEXML WHERE IDTESTATA = " + xNode.GetValue(invoiceTable.Columns.Count - 1).ToString(), ref xdr, true, xTr, false) == 0)
                            {
                                // If the query succeeds but returns no row, xXml stays null
                                // and fileSize is not incremented.
                                if (xdr.Read())
                                {
                                    var idRiga = xdr.GetValue(0).ToString();
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "idRiga = " + idRiga);
                                    System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - idRiga = " + idRiga);
                                    xdr.Close();

                                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Sql = SELECT * FROM RIGHEXML WHERE IDRIGA = " + idRiga);
                                    System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - sql = SELECT * FROM RIGHEXML WHERE IDRIGA = " + idRiga);

                                    xData = dmodule.dbTableRigheXml.Select2("IDRIGA = " + idRiga, null, false, xTr);

                                    if (!xData.Eof)
                                    {
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Record trovato, lettura xml");
                                        System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - record trovato, lettura xml");
                                        xXml = (byte[])xData.GetCurrentItem().GetFieldValue("FILEXML", false);
                                        ++fileSize;
                                    }
                                    else
                                    {
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Nessun record trovato");
                                        System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - Nessun record trovato");
                                    }
                                }
                            }
                            else
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Nessuna riga trovata...");
                                System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - nessuna riga trovata...");
                            }
                         
                            // Also closes the reader on the paths where the query failed or
                            // returned no row before Close was reached.
                            if (xdr != null)
                            {
                                if (!xdr.IsClosed) 
                                { 
                                    xdr.Close(); 
                                }
                                xdr.Dispose();
                            }
                        }

                        // Applies to both sources. The entry is marked failed, the error is
                        // counted, and the status is stored through UpdateSendMailStatus.
                        if (xXml == null)
                        {
                            MailReport.SendMailError++;
                            MailReport.mailList[MailReport.mailList.Count - 1].SetValue(5, "Errore lettura file XML");
                            MailReport.mailList[MailReport.mailList.Count - 1].SetValue(4, false);
                            UpdateSendMailStatus(idTestata, false, "Errore lettura file XML", "", xTr);
                            xTr = null;
                            continue;
                        }

                        // In zip mode each file becomes an archive entry named after NOMEXML, with
                        // ".xml.p7m" for signed files. No size check, send or UPDCOUNT recheck
                        // happens per invoice.
                        if (dmodule.ConfigData.ZipMultipleInvoice)
                        {
                            if (xTipoFirma.ToLower().Equals("p7m"))
                            {
                                xtSaveZip.AddEntry(".\\" + xXmlName + ".xml." + xTipoFirma.ToLower(), xXml);
                            }
                            else
                            {
                                xtSaveZip.AddEntry(".\\" + xXmlName + "." + xTipoFirma.ToLower(), xXml);
                            }
                        }
                        else
                        {
                            string fileErr    = "";
                            bool   bErr       = false;
                            // Sizes are compared in whole KB (Length / 1024). The 5120 KB limit
                            // applies whenever VARHUB is off, so with the generic hub both that
                            // limit and GenericHUBMaxXMLSize apply. For example, 5,242,879 bytes
                            // is 5119 KB and passes, while 5,242,880 bytes is 5120 KB and fails.
                            // xFileXmlMax is only the megabyte figure shown in the message.
                            int    xFileXmlMax=5;
                            if (dmodule.ConfigData.UseGenericHUB)
                            {
                                if ((xXml.Length / 1024) >= (dmodule.ConfigData.GenericHUBMaxXMLSize)) bErr=true;
                                xFileXmlMax=(dmodule.ConfigData.GenericHUBMaxXMLSize/1024);
                            }
                            if (dmodule.ConfigData.UseVARHUB)
                            {
                                if ((xXml.Length / 1024) >= 4096) bErr=true;
                                xFileXmlMax=4;
                            }
                            else
                            {
                                if ((xXml.Length / 1024) >= 5120) bErr=true;
                            }
                            if (bErr)
                            {
                                MailReport.SendMailError++;
                                fileErr="Dimensione limite fattura superato (" + xFileXmlMax.ToString() + "mb)";
                                MailReport.mailList[MailReport.mailList.Count - 1].SetValue(5, fileErr);
                                MailReport.mailList[MailReport.mailList.Count - 1].SetValue(4, false);
                                UpdateSendMailStatus(idTestata, false, fileErr, "", xTr);
                                xTr = null;
                                continue;
                            }
                            // Set on the shared field even in HUB mode, where the file is written
                            // straight into the hub folder instead of the temp path.
                            MailAttachName = xTipoFirma.ToLower().Equals("p7m") ? Path.GetTempPath() + "\\" + xXmlName + ".xml." + xTipoFirma.ToLower() : Path.GetTempPath() + "\\" + xXmlName + "." + xTipoFirma.ToLower();
                            if (dmodule.ConfigData.UseHUB())
                            {
                                try
                                {
                                    // Rereads UPDCOUNT inside xTr for the optimistic check. A
                                    // missing row yields 0, which cannot match any non-negative
                                    // updCount.
                                    CDataCursor xTmpData = dmodule.dbTableTestaXml.Select2("IDTESTATA = " + idTestata, null, false, xTr);
                                    newUpdCount = (!xTmpData.Eof) ? Convert.ToInt32(xTmpData.GetCurrentItem().GetFieldValue("UPDCOUNT", false)) : 0;
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "updcount = " + updCount.ToString() + " - newupdcount = " + newUpdCount.ToString());
                                    if (updCount == (newUpdCount - 1))
                                    {
                                        string xSuffix = xTipoFirma.ToLower().Equals("p7m") ? "xml.p7m" : "xml";

                                        // A failed hub write is logged and passed on to the outer
                                        // handler, which marks the invoice as not delivered.
                                        try
                                        {
                                            if (dmodule.ConfigData.UseVARHUB)
                                            {
                                                // The hub file gets NOMEXML plus ".xml" or
                                                // ".xml.p7m" and goes into the folder of whichever
                                                // hub is enabled, VARHUB first.
                                                File.WriteAllBytes(dmodule.ConfigData.VARHUBFePath + "\\" + xXmlName + "." + xSuffix, xXml);
                                            }
                                            else if (dmodule.ConfigData.UseGenericHUB)
                                            {
                                                File.WriteAllBytes(dmodule.ConfigData.GenericHUBFePath + "\\" + xXmlName + "." + xSuffix, xXml);
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore salvataggio file : " + ex.Message);
                                            throw;
                                        }

                                        // Counted as delivered only after the write returned
                                        // without error.
                                        MailReport.mailList[MailReport.mailList.Count - 1].SetValue(4, true);
                                        ++MailReport.SendedMail;
                                        UpdateSendMailStatus(idTestata, true, null, "", xTr);
                                        xTr = null;
                                    }
                                    else
                                    {
                                        // On a mismatch the transaction is rolled back without
                                        // calling UpdateSendMailStatus. xInviata is still set
                                        // below because no continue follows.
                                        MailReport.SendMailError++;
                                        MailReport.mailList[MailReport.mailList.Count - 1].SetValue(5, "Fattura in fase di gestione da altro utente");
                                        MailReport.mailList[MailReport.mailList.Count - 1].SetValue(4, false);
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Fattura in fase di gestione da altro utente");
                                        dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref xTr);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    MailReport.SendMailError++;
                                    MailReport.mailList[MailReport.mailList.Count - 1].SetValue(5, "Errore scrittura file : " + ex.Message);
                                    MailReport.mailList[MailReport.mailList.Count - 1].SetValue(4, false);
                                    UpdateSendMailStatus(idTestata, false, ex.Message, "", xTr);
                                    xTr = null;
                                    continue;
                                }
                            }
                            else
                            {
                                // In mail mode the bytes go to the temp attachment path just
                                // before SendTheMail is called.
                                File.WriteAllBytes(MailAttachName, xXml);
                            }
                            if (!dmodule.ConfigData.UseHUB())
                            {
                                SendTheMail();
                            }
                            xInviata = true;
                        }
                    }
                }

                if (dmodule.ConfigData.ZipMultipleInvoice)
                {
                    if (fileSize > 0)
                    {
                        // The archive name is the last read NOMEXML up to and including its first
                        // '_', followed by dmodule.GetNumber(2, xTr) in base 36, left-padded with
                        // '0' to five characters. If there is no '_', IndexOf gives -1 and the
                        // prefix is empty.
                        MailAttachName = Path.GetTempPath() + "\\" + xXmlName.Substring(0, xXmlName.IndexOf("_") + 1) + Utility.DecimalToArbitrarySystem(dmodule.GetNumber(2, xTr), 36).PadLeft(5, '0') + ".zip";
                        xtSaveZip.Save(MailAttachName);

                        // Every entry gathered in zip mode gets the archive path, including
                        // entries for missing rows or read errors.
                        for (int i = 0; i < MailReport.mailList.Count; i++)
                        {
                            MailReport.mailList[i].SetValue(7, MailAttachName);
                        }

                        FileInfo xFile = new FileInfo(MailAttachName);

                        // The limits are 9216 KB in HUB mode and 29696 KB in mail mode. Above them
                        // the user is told to retry with fewer invoices, nothing is sent or
                        // delivered, no status is stored and xInviata stays false.
                        if (dmodule.ConfigData.UseHUB() && ((xFile.Length / 1024) >= 9216))
                        {
                            WinControls.WinControl.DPErrorMessage("La dimensione dell'allegato supera i 9 Mb consentiti. Operazione terminata, ripetere l'invio con una selezione ridotta di fatture.", WinCaption);
                        }
                        else if (!dmodule.ConfigData.UseHUB() && ((xFile.Length / 1024) >= 29696))
                        {
                            WinControls.WinControl.DPErrorMessage("La dimensione dell'allegato supera i 30 Mb consentiti. Operazione terminata, ripetere l'invio email con una selezione ridotta di fatture.", WinCaption);
                        }
                        else
                        {
                            if (!dmodule.ConfigData.UseHUB())
                            {
                                SendTheMail();
                            }
                            else
                            {
                                try
                                {
                                    // In zip mode the concurrency check uses only the last
                                    // invoice processed: idTestata and updCount still hold its
                                    // values.
                                    CDataCursor xTmpData = dmodule.dbTableTestaXml.Select2("IDTESTATA = " + idTestata, null, false, xTr);
                                    newUpdCount = (!xTmpData.Eof) ? Convert.ToInt32(xTmpData.GetCurrentItem().GetFieldValue("UPDCOUNT", false)) : 0;
                                    if (updCount == (newUpdCount - 1))
                                    {
                                        if (dmodule.ConfigData.UseVARHUB)
                                        {
                                            // The archive is moved from the temp folder into the
                                            // hub folder under the same file name.
                                            File.Move(MailAttachName, dmodule.ConfigData.VARHUBFePath + "\\" + Path.GetFileName(MailAttachName));
                                        }
                                        else if (dmodule.ConfigData.UseGenericHUB)
                                        {
                                            File.Move(MailAttachName, dmodule.ConfigData.GenericHUBFePath + "\\" + Path.GetFileName(MailAttachName));
                                        }
                                        // Only entries with an empty outcome are marked delivered.
                                        // Entries already set false by a read error or a missing
                                        // row show "False" here and are skipped.
                                        for (int j = 0; j < MailReport.mailList.Count; j++)
                                        {
                                            if (string.IsNullOrEmpty(MailReport.mailList[j].GetValueAsString(4)))
                                            {
                                                MailReport.mailList[j].SetValue(4, true);
                                                ++MailReport.SendedMail;
                                                UpdateSendMailStatus(MailReport.mailList[j].GetValueAsString(0), true, null, "", xTr);
                                                // The call ends the transaction it is given; the next
                                                // invoice gets one of its own.
                                                xTr = null;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // On a mismatch only the last entry is marked failed and
                                        // stored. The other entries keep their empty outcome.
                                        MailReport.SendMailError++;
                                        MailReport.mailList[MailReport.mailList.Count - 1].SetValue(5, "Fattura in fase di gestione da altro utente");
                                        MailReport.mailList[MailReport.mailList.Count - 1].SetValue(4, false);
                                        UpdateSendMailStatus(idTestata, false, "Fattura in fase di gestione da altro utente", "", xTr);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    MailReport.SendMailError++;
                                    MailReport.mailList[MailReport.mailList.Count - 1].SetValue(5, "Errore scrittura file : " + ex.Message);
                                    MailReport.mailList[MailReport.mailList.Count - 1].SetValue(4, false);
                                    UpdateSendMailStatus(idTestata, false, ex.Message, "", xTr);
                                }
                            }
                            xInviata = true;
                        }
                    }

                    // Disposed whether or not the archive was saved.
                    xtSaveZip.Dispose();
                    xtSaveZip = null;
                }

                // Copies the counters onto the collecting report and makes it the current
                // MailReport, so the loop below sees every entry of the run.
                xTmpSendMailReport.SendedMail    = MailReport.SendedMail;
                xTmpSendMailReport.SendMailError = MailReport.SendMailError;
                MailReport = xTmpSendMailReport;

                // The report is shown if anything was sent, any entry exists, or any node was
                // discarded.
                if (xInviata || MailReport.mailList.Count > 0 || !string.IsNullOrEmpty(xXmlSTR))
                {
                    string titleTableMail = "<table style=\"height: 49px;\" border=\"0\" width=\"100%\" cellspacing=\"3\" cellpadding=\"3\"><tr><td style=\"text-align: left;\"><strong>Numero fattura</strong></td><td style=\"text-align: left;\"><strong>Data</strong></td><td style=\"text-align: left;\"><strong>Esito</strong></td></tr>";
                    string sendMail  = titleTableMail;
                    string errMail   = titleTableMail;
                    string viewMail;

                    foreach (MailExtraData xMEDTmp in MailReport.mailList)
                    {
                        // Entries are split by the boolean at index 4. The yyyyMMdd date at index
                        // 3 is sliced back into dd/MM/yyyy, which requires at least eight
                        // characters.
                        if (xMEDTmp.GetValueAsBool(4))
                        {
                            if (!dmodule.ConfigData.UseHUB())
                            {
                                sendMail += "<tr style=\"color: #000000\"><td>" + xMEDTmp.GetValueAsString(2) + "</td><td>" + xMEDTmp.GetValueAsString(3).Substring(6, 2) + "/" + xMEDTmp.GetValueAsString(3).Substring(4, 2) + "/" + xMEDTmp.GetValueAsString(3).Substring(0, 4) + "</td><td>Inviata</td></tr>";
                            }
                            else
                            {
                                sendMail += "<tr style=\"color: #000000\"><td>" + xMEDTmp.GetValueAsString(2) + "</td><td>" + xMEDTmp.GetValueAsString(3).Substring(6, 2) + "/" + xMEDTmp.GetValueAsString(3).Substring(4, 2) + "/" + xMEDTmp.GetValueAsString(3).Substring(0, 4) + "</td><td>Consegnata ad HUB</td></tr>";
                            }
                        }
                        else
                        {
                            if (!dmodule.ConfigData.UseHUB())
                            {
                                errMail += "<tr style=\"color: #000000\"><td>" + xMEDTmp.GetValueAsString(2) + "</td><td>" + xMEDTmp.GetValueAsString(3).Substring(6, 2) + "/" + xMEDTmp.GetValueAsString(3).Substring(4, 2) + "/" + xMEDTmp.GetValueAsString(3).Substring(0, 4) + "</td><td>" + xMEDTmp.GetValueAsString(5) + "</td></tr>";
                            }
                            else
                            {
                                // In HUB mode failed rows are highlighted and fall back to a
                                // generic delivery-error text when index 5 is empty.
                                errMail += "<tr style=\"background-color: OrangeRed\"><td>" + xMEDTmp.GetValueAsString(2) + "</td><td>" + xMEDTmp.GetValueAsString(3).Substring(6, 2) + "/" + xMEDTmp.GetValueAsString(3).Substring(4, 2) + "/" + xMEDTmp.GetValueAsString(3).Substring(0, 4);
                                errMail += !string.IsNullOrEmpty(xMEDTmp.GetValueAsString(5)) ? "</td><td>" + xMEDTmp.GetValueAsString(5) + "</td></tr>" : "</td><td>Errore consegna ad HUB</td></tr>";
                            }
                        }
                    }

                    sendMail += "</table>";
                    errMail  += "</table>";

                    viewMail = (!dmodule.ConfigData.UseHUB()) ? 
                                        "<p style = \"text-align: center;\"><strong>Report invio email</strong></p>" : 
                                        "<p style = \"text-align: center;\"><strong>Report consegna fatture ad HUB</strong></p>";
                    // Each table is added only when its counter is above zero, so entries in a
                    // table whose counter is zero are not shown.
                    if (MailReport.SendedMail > 0)
                    {
                        viewMail += (!dmodule.ConfigData.UseHUB()) ?
                                             "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Email inviate : " + MailReport.SendedMail.ToString() + ".<br/></span></p>" :
                                             "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Fatture consegnate : " + MailReport.SendedMail.ToString() + ".<br/></span></p>";
                        viewMail += sendMail;
                    }

                    if (MailReport.SendMailError > 0)
                    {
                        viewMail += (!dmodule.ConfigData.UseHUB()) ? 
                                "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Email non inviate (errori) : " + MailReport.SendMailError.ToString() + ".<br/></span></p>" : 
                                "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Fatture non consegnate : " + MailReport.SendMailError.ToString() + ".<br/></span></p>";
                        viewMail += errMail;
                    }

                    if (!string.IsNullOrEmpty(xXmlSTR))
                    {
                        viewMail += (!dmodule.ConfigData.UseHUB()) ? 
                                "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Email scartate.<br/></span></p>" : 
                                "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Fatture scartate.<br/></span></p>";
                        viewMail += titleTableMail + xXmlSTR + "</table>";
                    }

                    ViewValidateResultForm formValidateResult = new ViewValidateResultForm(viewMail, dmodule, this)
                    {
                        Text = (!dmodule.ConfigData.UseHUB()) ? "Fattura Elettronica Pro - Report invio email" : "Fattura Elettronica Pro - Report consegna fatture ad HUB"
                    };

                    // The dialog is modal. Afterwards, if ParentHandle is set, that window is
                    // brought back to the foreground.
                    formValidateResult.ShowDialog(this);
                    if (ParentHandle > 0)
                    {
                        SetForegroundWindow(Convert.ToInt32(ParentHandle));
                    }

                    formValidateResult.Dispose();
                }

                // MailReport now points to this same object, so this also clears MailReport before
                // the grids are reloaded.
                xTmpSendMailReport.Clear();
                btApplyFilter_ItemClick(btApplyFilter, e);
            }
            else
            {
                // Reached when no node is checked or no known tab is active.
                WinControls.WinControl.DPErrorMessage(NoNodeSelected, WinCaption);
            }

            smtpServer.DisConnect();
            DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Fine funzione");
            System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btSendEmail - fine funzione");
        }
    }
}
