/*
 * Handles the ribbon command that receives electronic invoices, NSO orders and notifications. With
 * VAR Hub enabled, it makes two TCP requests to the hub service through the shared
 * MainDll.paramXml object. The first reads the service release and compares it with
 * MainDll.RequestedServiceMinRelease; only a passing check allows the second, which asks the
 * service to deliver files for this serial, company and user. After that request succeeds, or
 * whenever the generic hub is enabled, files are imported from the configured folder and summed up
 * in an HTML report dialog. When no hub import runs and UseHUB() returns false, the NSO or the
 * invoice IMAP mailbox is read instead, chosen by the selected tab.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraTab;
using SolraLix;
using TcpClasses;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : DevExpress.XtraBars.Ribbon.RibbonForm
    {
        /// <summary>
        /// Receives documents from whichever source the configuration enables. The three flags
        /// RetVal, FatNotifDownl and PathToDownload carry results from the VAR Hub and generic hub
        /// blocks into the import block below. Every path except the early return on a folder
        /// conflict ends by calling btApplyFilter_ItemClick to refresh the view.
        /// </summary>
        private void btRiceviEmail_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Start function");

            Trace.WriteLine(string.Format("[{0}] RiceviEmail - Start", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")));
            // Each exit from the method pairs this Indent with an Unindent, both on the early
            // return in the generic hub block and at the end.
            Trace.Indent();

            // Stays empty unless a hub block sets it. If both hubs are enabled, the generic hub
            // block runs second and its folder replaces the VAR Hub one.
            string PathToDownload = "";
            // Set only when the second VAR Hub request answers with resp 0. It is the VAR Hub half
            // of the import condition below.
            bool FatNotifDownl = false;
            // True only when the release check succeeds. It gates the second VAR Hub request.
            bool RetVal = false;

            // Emptied at the start of each run so entries from an earlier click are not carried
            // into this one.
            RenamedFiles.Clear();

            // scarico da VAR Hub
            if (dmodule.ConfigData.UseVARHUB)
            {

                // The wait cursor stays on through a successful exchange. It is reset to default
                // only on an error branch or after the import finishes.
                this.Cursor = Cursors.WaitCursor;

                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Ricezione file tramite Var Hub");
                Trace.WriteLine("Ricezione file tramite Var Hub");

                imapServer.ImapDownlResults.Clear();

                // paramXml is shared: it holds both the request and, after SetElementByXmlString,
                // the reply. So it is cleared before each request is built, and reply values must
                // be read before the next Clear.
                MainDll.paramXml.Clear();

                MainDll.paramXml.SetRoot("params");

                MainDll.paramXml.AddElement("ser", dmodule.ConfigData.Serial);
                // The release query sends "ver" empty. The service's release comes back in the
                // reply's "ver" and "verstr" elements.
                MainDll.paramXml.AddElement("ver", "");

                string ParamToSend = MainDll.paramXml.GetXmlStr();

                // An empty XML string skips the exchange entirely, leaving RetVal false so the
                // second request never runs.
                if (!string.IsNullOrEmpty(ParamToSend))
                {
                    TcpDPSClient TcpCli = new TcpDPSClient();

                    bool ConnOk = false;

                    try
                    {
                        // Connect may throw as well as return false. Both outcomes leave ConnOk
                        // false and lead to the "cannot contact" branch.
                        ConnOk = TcpCli.Connect(dmodule.ConfigData.VARHUBSrvDedicato, dmodule.ConfigData.VARHUBSrvPort);
                    }
                    catch (Exception ex)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Connessione servizio gestione pacchetti Var Hub fallita : " + ex.Message);
                        Trace.WriteLine("Connessione servizio gestione pacchetti Var Hub fallita : " + ex.Message);
                    }

                    if (ConnOk)
                    {
                        int Resp = 0;
                        // If reading the reply throws, any of these three not yet assigned keeps
                        // its default for the checks below. For example, a reply whose "ver" fails
                        // to convert leaves UsedHubSvcMinRelease at 1.
                        int UsedHubSvcMinRelease = 1;
                        string UsedHubSvcMinReleaseStr = "";

                        string MsgRet = TcpCli.SendMessage(ParamToSend);

                        // A non-zero return only logs the decode error. The element reads below
                        // still run against whatever paramXml holds.
                        if (MainDll.paramXml.SetElementByXmlString(MsgRet) != 0)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore in fase di decodifica del messaggio di risposta alla richiesta della release");
                            Trace.WriteLine("Errore in fase di decodifica del messaggio di risposta alla richiesta della release");
                        }

                        try
                        {
                            Resp = Convert.ToInt32(MainDll.paramXml.GetXmlElementValue("resp"));
                            UsedHubSvcMinRelease = Convert.ToInt32(MainDll.paramXml.GetXmlElementValue("ver"));
                            UsedHubSvcMinReleaseStr = MainDll.paramXml.GetXmlElementValue("verstr");
                        }
                        catch (Exception ex)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore in fase di analisi del messaggio di risposta alla richiesta di release: " + ex.Message);
                            Trace.WriteLine("Errore in fase di analisi del messaggio di risposta alla richiesta di release: " + ex.Message);
                        }

                        // resp 0 plus a release at least MainDll.RequestedServiceMinRelease is the
                        // only way to set RetVal. For example, with a required minimum of 3, a
                        // reply of ver 2 shows the "must be updated" error, while ver 3 or 4
                        // passes.
                        if (Resp == 0)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Contatto DPSHubSvc release " + UsedHubSvcMinRelease.ToString() + " " + UsedHubSvcMinReleaseStr);
                            Trace.WriteLine("Contatto DPSHubSvc release " + UsedHubSvcMinRelease.ToString() + " " + UsedHubSvcMinReleaseStr);

                            if (UsedHubSvcMinRelease < MainDll.RequestedServiceMinRelease)
                            {
                                this.Cursor = Cursors.Default;
                                WinControl.DPErrorMessage("Il servizio DPSHubSvc deve essere aggiornato. Scarico fatture/notifiche fallito!", "Fattura Elettronica Pro");

                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Il servizio DPSHubSvc deve essere aggiornato, release: " + UsedHubSvcMinRelease.ToString() + " (" + UsedHubSvcMinReleaseStr + ") release attesa:" + MainDll.RequestedServiceMinRelease.ToString() + ". Scarico fatture/notifiche fallito!");
                                Trace.WriteLine("Il servizio DPSHubSvc deve essere aggiornato, release: " + UsedHubSvcMinRelease.ToString() + " (" + UsedHubSvcMinReleaseStr + ") release attesa:" + MainDll.RequestedServiceMinRelease.ToString() + ". Scarico fatture/notifiche fallito!");
                            }
                            else
                            {
                                RetVal = true;
                            }
                        }
                        else
                        {
                            this.Cursor = Cursors.Default;
                            WinControl.DPErrorMessage("Il servizio DPSHubSvc deve essere aggiornato. Scarico fatture/notifiche fallito!", "Fattura Elettronica Pro");

                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Il servizio DPSHubSvc deve essere aggiornato, release: " + UsedHubSvcMinRelease.ToString() + " release attesa:" + MainDll.RequestedServiceMinRelease.ToString() + ". Scarico fatture/notifiche fallito! Codice: " + Resp.ToString());
                            Trace.WriteLine("Il servizio DPSHubSvc deve essere aggiornato, release: " + UsedHubSvcMinRelease.ToString() + " release attesa:" + MainDll.RequestedServiceMinRelease.ToString() + ". Scarico fatture/notifiche fallito! Codice: " + Resp.ToString());
                        }
                    }
                    else
                    {
                        this.Cursor = Cursors.Default;
                        WinControl.DPErrorMessage("Impossibile contattare il servizio DPSHubSvc. Scarico fatture/notifiche fallito", "Fattura Elettronica Pro");
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Impossibile contattare il servizio DPSHubSvc. Lettura release del servizio fallita e scarico fatture/notifiche fallito");
                        Trace.WriteLine("Impossibile contattare il servizio DPSHubSvc. Lettura release del servizio fallita e scarico fatture/notifiche fallito");
                    }

                    // The client is disposed after either connection outcome, before the second
                    // request opens its own client.
                    TcpCli.Dispose();
                }

                if (RetVal)
                {
                    // The release reply is discarded here. The download request is built fresh
                    // with serial, company code and user.
                    MainDll.paramXml.Clear();

                    MainDll.paramXml.SetRoot("params");

                    MainDll.paramXml.AddElement("ser", dmodule.ConfigData.Serial);
                    MainDll.paramXml.AddElement("dit", dmodule.ConfigData.CodDitta);
                    MainDll.paramXml.AddElement("usr", dmodule.ConfigData.User);

                    // Seconds since 1970-01-01, computed from local time (DateTime.Now), truncated
                    // to a whole number. For example, 1000000000.7 seconds becomes 1000000000,
                    // which gives "fep1000000000.xml" below.
                    long CurDtTm = (long)DateTime.Now.Subtract(new System.DateTime(1970, 1, 1)).TotalSeconds;

                    // "rsi" carries a file name made unique per second by the timestamp.
                    MainDll.paramXml.AddElement("rsi", "fep" + CurDtTm.ToString() + ".xml");

                    ParamToSend = MainDll.paramXml.GetXmlStr();

                    // The path is set before the request, but it is used for import only if
                    // FatNotifDownl becomes true.
                    PathToDownload = dmodule.ConfigData.VARHUBFrNotifSdiPath;

                    if (!string.IsNullOrEmpty(ParamToSend))
                    {
                        TcpDPSClient TcpCli = new TcpDPSClient();

                        bool ConnOk = false;

                        try
                        {
                            ConnOk = TcpCli.Connect(dmodule.ConfigData.VARHUBSrvDedicato, dmodule.ConfigData.VARHUBSrvPort);
                        }
                        catch (Exception ex)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Connessione servizio gestione pacchetti Var Hub fallita : " + ex.Message);
                            Trace.WriteLine("Connessione servizio gestione pacchetti Var Hub fallita : " + ex.Message);
                        }

                        if (ConnOk)
                        {
                            int Resp = 0;

                            string MsgRet = TcpCli.SendMessage(ParamToSend);

                            // 1000 marks an undecodable reply. The read below replaces it whenever
                            // "resp" converts, so it survives only if that read also fails, and in
                            // that case it is set to 1001.
                            if (MainDll.paramXml.SetElementByXmlString(MsgRet) != 0)
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore in fase di decodifica del messaggio di risposta");
                                Trace.WriteLine("Errore in fase di decodifica del messaggio di risposta");

                                Resp = 1000;
                            }

                            try
                            {
                                Resp = Convert.ToInt32(MainDll.paramXml.GetXmlElementValue("resp"));
                            }
                            catch (Exception ex)
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore in fase di analisi del messaggio di risposta: " + ex.Message);
                                Trace.WriteLine("Errore in fase di analisi del messaggio di risposta: " + ex.Message);

                                Resp = 1001;
                            }

                            // Resp decides the outcome. 0 allows the import. 1 is a warning that
                            // another user started the operation. 100 and above, including the
                            // local 1000 and 1001, report a retrieval error. Any other value, for
                            // example 5 or a negative number, reports a decompression error.
                            if (Resp == 0)
                            {
                                FatNotifDownl = true;
                            }
                            else
                            {
                                this.Cursor = Cursors.Default;

                                if (Resp == 1)
                                {
                                    // Shown as an information message, not an error, because the
                                    // view can be refreshed later with "Applica filtro".
                                    WinControl.DPMessage("Operazione richiesta da altro utente. Utilizzare, a breve, il bottone \"Applica filtro\" per aggiornare la vista",  "Fattura Elettronica Pro");
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.WARN, "Operazione richiesta da altro utente (RetVal: " + Resp.ToString() + ")");
                                    Trace.WriteLine("Operazione richiesta da altro utente (RetVal: " + Resp.ToString() + ")");
                                }
                                else if (Resp >= 100)
                                {
                                    WinControl.DPErrorMessage("Errore reperimento file da Var Hub. Codice: " + Resp.ToString(), "Fattura Elettronica Pro");
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore reperimento file da Var Hub. Codice: " + Resp.ToString());
                                    Trace.WriteLine("Errore reperimento file da Var Hub. Codice: " + Resp.ToString());
                                }
                                else
                                {
                                    WinControl.DPErrorMessage("Errore in fase di decompressione file da Var Hub. Codice: " + Resp.ToString(), "Fattura Elettronica Pro");
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore in fase di decompressione file da Var Hub. Codice: " + Resp.ToString());
                                    Trace.WriteLine("Errore in fase di decompressione file da Var Hub. Codice: " + Resp.ToString());
                                }
                            }
                        }
                        else
                        {
                            this.Cursor = Cursors.Default;
                            WinControl.DPErrorMessage("Impossibile contattare il servizio DPSHubSvc. Scarico fatture/notifiche fallito", "Fattura Elettronica Pro");
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Impossibile contattare il servizio DPSHubSvc. Scarico fatture/notifiche fallito");
                            Trace.WriteLine("Impossibile contattare il servizio DPSHubSvc. Scarico fatture/notifiche fallito");
                        }

                        TcpCli.Dispose();
                    }
                    else
                    {
                        this.Cursor = Cursors.Default;

                        WinControl.DPErrorMessage("Configurazione scarico fatture/notifiche non reperita. Operazione fallita.", "Fattura Elettronica Pro");
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Configurazione scarico fatture/notifiche non reperita. Operazione fallita.");
                        Trace.WriteLine("Configurazione scarico fatture/notifiche non reperita. Operazione fallita.");
                    }
                }
            }

            // scarico da HUB generico
            if (dmodule.ConfigData.UseGenericHUB)
            {
                this.Cursor = Cursors.WaitCursor;

                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Ricezione file tramite HUB generico");
                Trace.WriteLine("Ricezione file tramite HUB generico");

                imapServer.ImapDownlResults.Clear();

                // The outgoing and incoming hub folders must differ; the comparison ignores case.
                // If they match, the method returns at once, so no import runs and
                // btApplyFilter_ItemClick is not called.
                if (string.Compare(dmodule.ConfigData.GenericHUBFePath, dmodule.ConfigData.GenericHUBFrNotifPath, true) == 0)
                {
                    WinControl.DPErrorMessage("Errore di configurazione: le cartelle per l'invio delle fatture emesse e per la ricezione delle fatture passive/ricevute devono essere diverse, impossibile procedere!", "Fattura Elettronica Pro");

                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "ERRORE: cartella per l'upload delle fatture emesse e per il download delle fatture ricevute/notifiche devono essere diverse, impossibile procedere!");
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Dati configurazione: upload dir= " + dmodule.ConfigData.GenericHUBFePath + " - download dir= " + dmodule.ConfigData.GenericHUBFrNotifPath);

                    Trace.WriteLine("ERRORE: cartella per l'upload delle fatture emesse e per il download delle fatture ricevute/notifiche devono essere diverse, impossibile procedere!");
                    Trace.WriteLine("Dati configurazione: upload dir= " + dmodule.ConfigData.GenericHUBFePath + " - download dir= " + dmodule.ConfigData.GenericHUBFrNotifPath);

                    // Balances the Indent at the start of the method, since this return skips the
                    // Unindent at the end.
                    Trace.Unindent();

                    return;
                }

                // The generic hub is read straight from this folder, with no request to a service.
                PathToDownload = dmodule.ConfigData.GenericHUBFrNotifPath;
            }


            // eseguo l'implementazione di importdati dato che il download viene eseguito dal programma
            if (dmodule.ConfigData.UseGenericHUB || (dmodule.ConfigData.UseVARHUB && FatNotifDownl))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Ricezione file da path: " + PathToDownload);
                Trace.WriteLine("Ricezione file da path: " + PathToDownload);

                // Cleared so the report below shows only the counts recorded from here on.
                imapServer.ImapDownlResults.Clear();

                int FENotifToElaborate = 0;

                // With VAR Hub, the hub's own result folder is read first. The NSO download folder
                // is added only when NSO uses VAR Hub with its own configuration, not the invoice
                // one.
                if (dmodule.ConfigData.UseVARHUB)
                {
                    FENotifToElaborate = GetFR_NotifFromPath(MainDllUtl.dataModule.ConfigData.VARHUBSelfNotifPath);

                    if (dmodule.ConfigData.NSOUseVarHub)
                    {
                        // When NSOVARHUBuseFRcfg is true, this adds 0 and the NSO folder is not
                        // read here.
                        FENotifToElaborate += !dmodule.ConfigData.NSOVARHUBuseFRcfg ? GetFR_NotifFromPath(dmodule.ConfigData.NSOVARHUBdownlPath) : 0;
                    }
                }

                // The main folder is read last, and InsertDataFromDir runs only when that call
                // returns 0 and the summed results for the VAR Hub paths are 0. Otherwise no
                // import, report or dialog follows, and the method goes straight to the view
                // refresh.
                if (GetFR_NotifFromPath(PathToDownload) == 0 &&
                    FENotifToElaborate == 0)
                {
                    // The first three arguments are per-company temporary folders, one each for
                    // invoices, notifications and VAR Hub results, built under the system temp
                    // path with CodDitta as the last segment.
                    InsertDataFromDir(
                        Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathFR + "\\" + dmodule.ConfigData.CodDitta,
                        Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathNotif + "\\" + dmodule.ConfigData.CodDitta,
                        Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathEsitoVarHub + "\\" + dmodule.ConfigData.CodDitta,
                        PathToDownload);

                    this.Cursor = Cursors.Default;


                    // The report is built as an HTML string. Its lines depend on which hub is
                    // active and on whether notification processing is enabled.
                    string OutHtml = "<p style = \"text-align: center;\"><strong>Report acquisizione da HUB</strong></p>";
                    OutHtml = OutHtml + "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Data e ora di esecuzione                : " + DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + ".<br/></span>";
                    if (dmodule.ConfigData.UseVARHUB)
                    {
                        OutHtml = OutHtml + "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Percorso ricezione fatture/ordini NSO/notifiche    : " + dmodule.ConfigData.VARHUBFrNotifSdiPath.Trim() + ".<br/></span>";
                        OutHtml = OutHtml + "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Percorso ricezione esiti Var Hub        : " + dmodule.ConfigData.VARHUBSelfNotifPath.Trim() + ".<br/></ span>";
                    }
                    else
                    {
                        OutHtml = OutHtml + "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Percorso ricezione fatture/notifiche    : " + dmodule.ConfigData.GenericHUBFrNotifPath.Trim() + ".<br/></span>";
                    }
                    OutHtml = OutHtml + "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Totale file gestiti                     : " + imapServer.ImapDownlResults.XmlTotalReaded.ToString() + ".<br/></span>";
                    OutHtml = OutHtml + "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Totale fatture/ordini NSO gestite       : " + imapServer.ImapDownlResults.InvoiceTot.ToString() + ".<br/></span>";
                    OutHtml = OutHtml + "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Totale notifiche gestite                : " + imapServer.ImapDownlResults.NotifTot.ToString() + ".<br/></span>";
                    OutHtml = OutHtml + "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Totale fatture/ordini NSO acquisite     : " + imapServer.ImapDownlResults.InvoiceOK.ToString() + ".<br/></span>";
                    // With notification processing on, acquired notifications are reported as
                    // "acquired and processed", together with the count processed with errors.
                    // Otherwise only the acquired count is shown.
                    if (dmodule.ConfigData.EnableProcessesNotif)
                    {
                        OutHtml = OutHtml + "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Totale notifiche acquisite ed elaborate  : " + imapServer.ImapDownlResults.NotifOK.ToString() + ".<br/></span>";
                        OutHtml = OutHtml + "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Totale notifiche elaborate con errore    : " + imapServer.ImapDownlResults.NotifProcErr.ToString() + ".<br/></span>";
                    }
                    else
                    {
                        OutHtml = OutHtml + "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Totale notifiche acquisite               : " + imapServer.ImapDownlResults.NotifOK.ToString() + ".<br/></span>";
                    }
                    // The Var Hub delivery report counts, taken from XmlElaborated and
                    // XmlWithError, appear only for VAR Hub.
                    if (dmodule.ConfigData.UseVARHUB)
                    {
                        OutHtml = OutHtml + "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Report consegna FE a Var Hub acquisiti  : " + imapServer.ImapDownlResults.XmlElaborated.ToString() + ".<br/></span>";
                        OutHtml = OutHtml + "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Report consegna FE a Var Hub in errore  : " + imapServer.ImapDownlResults.XmlWithError.ToString() + ".<br/></span>";
                    }
                    OutHtml += "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Riepilogo elaborazione fatture/ordini NSO/notifiche<br/></span>";

                    OutHtml += "<table style=\"height: 49px;\" border=\"0\" width=\"100%\" cellspacing=\"3\" cellpadding=\"3\">";
                    OutHtml += "<tr><td style=\"text-align: center; nowrap\"><strong>Data</strong></td><td style=\"text-align: center; nowrap\"><strong>File Xml</strong></td><td style=\"text-align: center;\"><strong>Esito</strong></td></tr>";
                    // One table row per entry in XmlReadError, whether it succeeded or failed.
                    foreach (CXmlError RowXmlErr in imapServer.ImapDownlResults.XmlReadError)
                    {
                        // A row is highlighted only when the file was not read and RetVal is
                        // negative. A not-read entry with RetVal 0 or above gets a white row but
                        // still shows its Error text, for example RetVal 2 with Readed false.
                        if (!RowXmlErr.Readed && RowXmlErr.RetVal < 0)
                        {
                            OutHtml += "<tr style=\"background-color: OrangeRed\">";
                        }
                        else
                        {
                            OutHtml += "<tr style=\"background-color: white\">";
                        }
                        // Only the file name is shown, without its folder.
                        OutHtml += "<td>" + RowXmlErr.Data + "</td><td>" + Path.GetFileName(RowXmlErr.FileXmlName) + "</td>";
                        if (!RowXmlErr.Readed)
                        {
                            OutHtml += "<td>" + RowXmlErr.Error + "</td></tr>";
                        }
                        else
                        {
                            OutHtml += "<td>Elaborato con successo</td></tr>";
                        }
                    }
                    OutHtml += "</table></p>";

                    // The report dialog is modal, so the code below waits for the user to close
                    // it.
                    ViewValidateResultForm FormSmtp = new ViewValidateResultForm(OutHtml, dmodule, this);
                    FormSmtp.Text = "Fattura Elettronica Pro - Report acquisizione fatture/ordini NSO/notifiche da HUB";
                    FormSmtp.ShowDialog(this);

                    // After the dialog closes, focus returns to the host window when a parent
                    // handle is set above 0.
                    if (ParentHandle > 0)
                    {
                        SetForegroundWindow(Convert.ToInt32(ParentHandle));
                    }

                    // A form shown with ShowDialog is not disposed when closed, so it is disposed
                    // here.
                    FormSmtp.Dispose();
                }
            }

            // scarico da casella di posta
            else if (!dmodule.ConfigData.UseHUB())
            {
                // The selected tab chooses the mailbox: the NSO orders tab uses imapServerNSO, and
                // any other tab uses imapServer.
                if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                {
                    // NSOuseImapFRCfg makes server, port, protocol and the delete setting come
                    // from the invoice mailbox. NSOuseFRaccountData does the same, separately, for
                    // user and password.
                    imapServerNSO.ImapServer = dmodule.ConfigData.NSOuseImapFRCfg ? dmodule.ConfigData.ImapSrv1 : dmodule.ConfigData.NSOImapSrv;
                    imapServerNSO.ImapPort = dmodule.ConfigData.NSOuseImapFRCfg ? dmodule.ConfigData.ImapPort1 : dmodule.ConfigData.NSOImapPort;
                    imapServerNSO.ImapUsr = dmodule.ConfigData.NSOuseFRaccountData ? dmodule.ConfigData.SrvUser1 : dmodule.ConfigData.NSOSrvUser;
                    imapServerNSO.ImapUsrPasswd = dmodule.ConfigData.NSOuseFRaccountData ? dmodule.ConfigData.SrvPwd1 : dmodule.ConfigData.NSOSrvPwd;

                    imapServerNSO.SslProtocols = SetProtocol(dmodule.ConfigData.NSOuseImapFRCfg ? dmodule.ConfigData.ProtocolSrv1.ToUpper().Trim() : dmodule.ConfigData.NSOProtocolSrv.ToUpper().Trim());

                    // Deletion is on only when the chosen setting is exactly "S". The comparison
                    // is case-sensitive, so "s" leaves messages on the server.
                    imapServerNSO.DeleteMsgFromServer = dmodule.ConfigData.NSOuseImapFRCfg ? dmodule.ConfigData.DelMsg1.Equals("S") : dmodule.ConfigData.NSODelMsg.Equals("S");

                    // A return of 0 is treated as a successful connection. With any other value
                    // nothing is downloaded, but DisConnect still runs.
                    if (imapServerNSO.Connect() == 0)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Imap1FolderName = " + dmodule.ConfigData.NSOImapFolderName.Trim().ToLower());

                        // NSO messages are filtered only by the configured sender domain.
                        imapServerNSO.DownlFilter.Add(new CDownlFilter(FilterDownlBy.Sender, dmodule.ConfigData.NSOSenderDomain, FilterOperator.And, "FilterItem1"));
                        DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "FilterDownlBy.Sender - " + dmodule.ConfigData.NSOSenderDomain + " - FilterOperator.And : FilterItem1");

                        imapServerNSO.MarkingOperation = TimingMarkingOperation.NoOperation;

                        // The NSO mailbox counts the messages it reads in its own results, and
                        // the import counts the files in imapServer.ImapDownlResults, as for the
                        // invoice mailbox. Both are cleared.
                        imapServerNSO.ImapDownlResults.Clear();
                        imapServer.ImapDownlResults.Clear();

                        int DownlRetVal = imapServerNSO.DownloadMessage(dmodule.ConfigData.NSOImapFolderName.Trim());
                        DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "DownloadMessage terminata (RetVal: " + DownlRetVal.ToString() + ")");
                    }

                    // Called whether or not Connect returned 0.
                    imapServerNSO.DisConnect();
                }
                else
                {
                    // Unlike the NSO branch, only the protocol is set here. Server and account
                    // settings of imapServer are not assigned in this method.
                    imapServer.SslProtocols = SetProtocol(dmodule.ConfigData.ProtocolSrv1.ToUpper().Trim());

                    if (imapServer.Connect() == 0)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "RiceviEmail filter : ");
                        DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Imap1FolderName = " + dmodule.ConfigData.Imap1FolderName.Trim().ToLower());

                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] RiceviEmail filter : ");
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] Imap1FolderName = " + dmodule.ConfigData.Imap1FolderName.Trim().ToLower());
                        Trace.Indent();

                        // The folder name is trimmed and compared case-insensitively, so " INBOX "
                        // also takes this branch. Inbox is read in one pass; any other folder
                        // takes two passes.
                        if (dmodule.ConfigData.Imap1FolderName.Trim().ToLower().Equals("inbox"))
                        {
                            if (SendMailTo.ToLower().Trim().Equals(dmodule.ConfigData.Sdi1Send.ToLower().Trim()))
                            {
                                imapServer.DownlFilter.Add(new CDownlFilter(FilterDownlBy.Sender, SendMailTo.Substring(SendMailTo.IndexOf('@') + 1, SendMailTo.Length - SendMailTo.IndexOf('@') - 1), FilterOperator.And, "FilterItem1"));
                                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "FilterDownlBy.Sender - " + SendMailTo.Substring(SendMailTo.IndexOf('@') + 1, SendMailTo.Length - SendMailTo.IndexOf('@') - 1) + " - FilterOperator.And : FilterItem1");

                                Trace.WriteLine("FilterDownlBy.Sender - " + SendMailTo.Substring(SendMailTo.IndexOf('@') + 1, SendMailTo.Length - SendMailTo.IndexOf('@') - 1) + " - FilterOperator.And : FilterItem1");
                            }
                            else
                            {
                                // For any other sender, the full SendMailTo address is the filter
                                // value.
                                imapServer.DownlFilter.Add(new CDownlFilter(FilterDownlBy.Sender, SendMailTo, FilterOperator.And, "FilterItem1"));
                                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "FilterDownlBy.Sender - " + SendMailTo + " - FilterOperator.And : FilterItem1");

                                Trace.WriteLine("FilterDownlBy.Sender - " + SendMailTo + " - FilterOperator.And : FilterItem1");
                            }

                            // Messages that carry the "X-Ricevuta" header are added as an Or
                            // condition alongside the sender filter.
                            imapServer.DownlFilter.Add(new CDownlFilter(FilterDownlBy.HeaderExist, "X-Ricevuta", FilterOperator.Or, "FilterItem2"));
                            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "FilterDownlBy.HeaderExist - 'X-Ricevuta' - FilterOperator.Or : FilterItem2");

                            Trace.WriteLine("FilterDownlBy.HeaderExist - 'X-Ricevuta' - FilterOperator.Or : FilterItem2");
                            Trace.Unindent();

                            imapServer.MarkingOperation = TimingMarkingOperation.NoOperation;

                            imapServer.ImapDownlResults.Clear();

                            // Inbox is read by passing an empty folder name, not the configured
                            // one.
                            int DownlRetVal = imapServer.DownloadMessage("");
                            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "DownloadMessage terminata (RetVal: " + DownlRetVal.ToString() + ")");
                            Trace.WriteLine(string.Format("[{0}] imapServer.DownloadMessage terminata (RetVal: {1}).",
                                                     DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), DownlRetVal.ToString()));
                        }
                        else
                        {
                            // First pass for a non-inbox folder: only the "X-Ricevuta" header
                            // filter is set, and an empty folder name is read.
                            imapServer.DownlFilter.Add(new CDownlFilter(FilterDownlBy.HeaderExist, "X-Ricevuta", FilterOperator.Or, "FilterItem2"));
                            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "FilterDownlBy.HeaderExist - 'X-Ricevuta' - FilterOperator.Or : FilterItem2");

                            Trace.WriteLine("FilterDownlBy.HeaderExist - 'X-Ricevuta' - FilterOperator.Or : FilterItem2");

                            imapServer.MarkingOperation = TimingMarkingOperation.NoOperation;

                            imapServer.ImapDownlResults.Clear();

                            // Set before the first pass and not reset in this method, so it is
                            // still false during the second pass.
                            ShowImapDownlReport = false;
                            imapServer.DownloadMessage("");


                            // Second pass: the header filter is removed and only the sender
                            // filter, built as in the inbox branch, is applied to the configured
                            // folder. ImapDownlResults is not cleared between the two passes.
                            imapServer.DownlFilter.Clear();
                            if (SendMailTo.ToLower().Trim().Equals(dmodule.ConfigData.Sdi1Send.ToLower().Trim()))
                            {
                                imapServer.DownlFilter.Add(new CDownlFilter(FilterDownlBy.Sender, SendMailTo.Substring(SendMailTo.IndexOf('@') + 1, SendMailTo.Length - SendMailTo.IndexOf('@') - 1), FilterOperator.And, "FilterItem1"));
                                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "FilterDownlBy.Sender - " + SendMailTo.Substring(SendMailTo.IndexOf('@') + 1, SendMailTo.Length - SendMailTo.IndexOf('@') - 1) + " - FilterOperator.And : FilterItem1");

                                Trace.WriteLine("FilterDownlBy.Sender - " + SendMailTo.Substring(SendMailTo.IndexOf('@') + 1, SendMailTo.Length - SendMailTo.IndexOf('@') - 1) + " - FilterOperator.And : FilterItem1");
                            }
                            else
                            {
                                imapServer.DownlFilter.Add(new CDownlFilter(FilterDownlBy.Sender, SendMailTo, FilterOperator.And, "FilterItem1"));
                                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "FilterDownlBy.Sender - " + SendMailTo + " - FilterOperator.And : FilterItem1");

                                Trace.WriteLine("FilterDownlBy.Sender - " + SendMailTo + " - FilterOperator.And : FilterItem1");
                            }

                            imapServer.MarkingOperation = TimingMarkingOperation.NoOperation;
                            // The folder name is passed as configured, without the Trim applied in
                            // the comparison above.
                            imapServer.DownloadMessage(dmodule.ConfigData.Imap1FolderName);
                        }

                        // Reached only after a successful Connect, so a failed connection on this
                        // mailbox skips DisConnect.
                        imapServer.DisConnect();
                    }
                }
            }

            // Refreshes the view after every source handled above, whether the download succeeded
            // or not.
            btApplyFilter_ItemClick(btApplyFilter, e);

            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "End function");

            Trace.Unindent();

            Trace.WriteLine(string.Format("[{0}] RiceviEmail End", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")));
        }
    }
}
