/*
 * Saves invoice and notification attachments from one downloaded IMAP message into per-company
 * temporary folders, and writes a '.index' file beside each saved file through CXmlIndexFile.
 * ImapGestioneEmail runs once per MIME part. It checks the file name against the Utility patterns
 * and unzips .zip attachments entry by entry. Direct notification attachments go to the
 * FepTmpSubPathNotif folder; direct invoices and every zip entry go to the FepTmpSubPathApp
 * folder. When a target name already exists it gets a random hex suffix, and the RenamedFiles map,
 * which outlives each call, carries that rename so a later invoice or notification of the same
 * pair lands under the matching name. Most failures are logged, counted in
 * imapServer.ImapDownlResults and signalled by clearing the caller's readMailDone flag, and
 * IsInsideFolder keeps the zip and its entries inside the company folder.
 */
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Logger;
using SolraLix;
using static SolraLix.IMAPServer;
using Ionic.Zip;
using MailKit;
using MimeKit;
using System;
using System.IO;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm
    {
        /// <summary>
        /// gestione email
        /// </summary>
        /// <param name="e">parametri email ricevuta</param>
        /// <param name="txtPart">allegato della mail</param>
        /// <param name="readMailDone"></param>
        private void ImapGestioneEmail(SolraLix.IMAPServer.OnDownlMessageEventArgs e, MimeKit.MimePart txtPart, ref bool readMailDone)
        {
            int i = 0;
            // Set when a collision loop has picked a new name, so that the rename is recorded in
            // RenamedFiles; it is reset to false before each reuse.
            bool b1 = false;
            // Full target path of the file being written; each branch rebuilds it, and the logging
            // after the zip-entry try blocks prints whatever value the last attempt left.
            string sNewFileName = "";
            // A single Random serves the whole call and supplies values from 1 to 64999 (65000 is
            // exclusive), printed as 4-digit hex from 0001 to FDE7 in collision renames.
            Random random = new Random();
            // Scratch buffer that is reused for every zip entry (truncated before each extract)
            // and for a decoded notification; it is disposed at the end and on the early error
            // returns after the name checks.
            MemoryStream sttmp = new MemoryStream();

            // One index object serves the whole call: the zip loop and the invoice branch Clear
            // and refill it, while the notification branch sets only FileName before Serializza.
            CXmlIndexFile xmlIndex = new CXmlIndexFile();     //indice invio xml

            // A null part has nothing to save, so the method returns before touching the shared
            // results or readMailDone.
            if (txtPart == null)
            {
                return;
            }

            // fix per file senza nome su alcuni client di posta mettono filenames="ATT00001.txt" o quello che passa il convento 
            if (string.IsNullOrEmpty(txtPart.FileName))
            {
                // Nameless parts are skipped silently: no error is recorded and readMailDone keeps
                // the value the caller passed in.
                return;
            }

            // The name must match at least one invoice or notification pattern. On a mismatch the
            // error is recorded but the method does not return, so a .zip attachment still reaches
            // the unzip branch, and any other non-matching name falls through every branch below.
            if (!Utility.regex_fattura.Match(txtPart.FileName).Success &&
                !Utility.regex_fatturaP7M.Match(txtPart.FileName).Success &&
                !Utility.regex_fattura2P7M.Match(txtPart.FileName).Success &&
                !Utility.regex_notifica.Match(txtPart.FileName).Success &&
                !Utility.regex_notifica2.Match(txtPart.FileName).Success &&
                !Utility.regex_notif_cf.Match(txtPart.FileName).Success &&
                !Utility.regex_fatt_cf.Match(txtPart.FileName).Success &&
                !Utility.regex_fatt_cfP7M.Match(txtPart.FileName).Success &&
                !Utility.regex_fatt_cf2.Match(txtPart.FileName).Success &&
                !Utility.regex_fatt_cf2P7M.Match(txtPart.FileName).Success &&
                !Utility.regex_notif_cf2.Match(txtPart.FileName).Success)
            {
                // Both the counter and the error list are updated, so the download results report
                // this attachment with its UID, name, subject and send date formatted as
                // dd/MM/yyyy HH:mm:ss.
                imapServer.ImapDownlResults.XmlWithError++;
                imapServer.ImapDownlResults.XmlReadError.Add(
                    new CXmlError(e.Uid, txtPart.FileName, e.mailMessage.eMailMsg.Subject, e.mailMessage.eMailMsg.Date.ToString("dd/MM/yyyy HH:mm:ss"),
                                    false, "Il nome del file allegato (fattura/notifica) non risulta corretto.", -1));
                // The method never sets readMailDone to true; each error path only clears it, so
                // on success the caller's own value stands.
                readMailDone = false;
            }

            // The extension test lowercases first, so 'A.ZIP' also takes this branch.
            if (Path.GetExtension(txtPart.FileName).ToLower().Equals(".zip"))
            {
                //file ZIP - lo decomprimo
                MainDll.CreateTmpPath4DownlMail(dmodule.ConfigData.CodDitta);
                // Rejects attachment names such as '..\x.zip' that would resolve outside the
                // company temp folder; this early return disposes the two scratch objects that the
                // normal end would otherwise release.
                if (!IsInsideFolder(Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta + "\\" + txtPart.FileName,
                                    Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta))
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Percorso file non valido : " + txtPart.FileName);
                    readMailDone = false;
                    sttmp.Dispose();
                    xmlIndex.Dispose();
                    return;
                }
                //creo il file nella cartella temporanea e lo scrivo
                try
                {
                    // The archive is written to disk because ZipFile.Read below opens it by path;
                    // a failure here is only logged and does not return.
                    FileStream sttmp1 = System.IO.File.Create(Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta + "\\" + txtPart.FileName);       //FEP
                    txtPart.Content.DecodeTo(sttmp1);
                    sttmp1.Close();
                    sttmp1.Dispose();
                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Salvato file : " + (Path.GetTempPath() + "\\" + txtPart.FileName));
                    System.Diagnostics.Trace.WriteLine(
                        "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                        + "] ImapGestioneEmail" + " - Salvato file : " + (Path.GetTempPath() + "\\" + txtPart.FileName));
                }
                catch (Exception savemessage)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore decodifica attach (" + Path.GetTempPath() + "\\" + txtPart.FileName + ") : " +
                                        savemessage.Message);
                    System.Diagnostics.Trace.WriteLine(
                        "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                        + "] ImapGestioneEmail" + " - Errore decodifica attach (" + Path.GetTempPath() + "\\" + txtPart.FileName + ") : " + savemessage.Message);
                }
                // Each entry is then matched against the patterns by its own name, independently
                // of the name of the outer attachment.
                ZipFile sttmpz = Ionic.Zip.ZipFile.Read(Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta + "\\" + txtPart.FileName);       //FEP
                DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Unzipping file");
                System.Diagnostics.Trace.WriteLine(
                    "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                    + "] ImapGestioneEmail" + " - Unzipping file");
                // Entries that match neither the invoice patterns nor the notification patterns
                // are skipped without an error entry.
                foreach (ZipEntry ze in sttmpz)
                {
                    // The index is reset for every entry so that nothing from the previous entry
                    // leaks into this entry's .index file.
                    xmlIndex.Clear();
                    xmlIndex.Uid = e.Uid;
                    xmlIndex.MailSubject = e.mailMessage.eMailMsg.Subject;
                    xmlIndex.MailReceivedDate = e.mailMessage.eMailMsg.Date.ToString("yyyyMMdd");
                    xmlIndex.FileName = Path.GetFileNameWithoutExtension(ze.FileName);
                    xmlIndex.PosXml = 1;

                    // Invoice entries keep their archive name unless a file with that name already
                    // exists in the company folder.
                    if (Utility.regex_fattura.Match(Path.GetFileName(ze.FileName)).Success ||
                        Utility.regex_fatturaP7M.Match(Path.GetFileName(ze.FileName)).Success ||
                        Utility.regex_fattura2P7M.Match(ze.FileName).Success ||
                        Utility.regex_fatt_cf.Match(Path.GetFileName(ze.FileName)).Success ||
                        Utility.regex_fatt_cfP7M.Match(Path.GetFileName(ze.FileName)).Success ||
                        Utility.regex_fatt_cf2.Match(Path.GetFileName(ze.FileName)).Success ||
                        Utility.regex_fatt_cf2P7M.Match(Path.GetFileName(ze.FileName)).Success)
                    {
                        try
                        {
                            b1 = false;
                            sNewFileName = Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta + "\\" + ze.FileName;       //FEP
                            // Collision loop: the part before the first underscore loses its last
                            // character and gains 'C' plus 4 hex digits, so
                            // 'IT0123456789A_00001.xml' (underscore at index 13) becomes
                            // 'IT0123456789' + 'C1A2B' + '_00001.xml'. A name with no underscore
                            // makes Substring throw, and the catch below logs that.
                            while (File.Exists(sNewFileName))
                            {
                                int rnd = random.Next(1, 65000);
                                sNewFileName = Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta + "\\"
                                               + ze.FileName.Substring(0, ze.FileName.IndexOf("_") - 1) + "C" + rnd.ToString("X4")
                                               + ze.FileName.Substring(ze.FileName.IndexOf("_"), ze.FileName.Length - ze.FileName.IndexOf("_"));      //FEP
                                b1 = true;
                            }
                            // The check runs after any rename, so both archive names and generated
                            // names are confined to the company folder; the throw sends the entry
                            // to the catch, which logs it and moves on to the next entry.
                            if (!IsInsideFolder(sNewFileName, Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta))
                            {
                                throw new IOException("Percorso file non valido : " + ze.FileName);
                            }
                            // Truncates the shared buffer so that the bytes of the previous entry
                            // do not trail this one.
                            sttmp.SetLength(0);
                            ze.Extract(sttmp);
                            File.WriteAllBytes(sNewFileName, sttmp.ToArray());
                            // The index file sits beside the entry as '<full name>.index', for
                            // example 'X_00001.xml.index'.
                            xmlIndex.Serializza(sNewFileName + ".index");
                            // Maps the old base name to the new one, e.g. 'IT0123456789A_00001' to
                            // 'IT0123456789C1A2B_00001', so notifications for this invoice, later
                            // in the archive or in later calls, are saved under the new prefix.
                            if (b1)
                            {
                                RenamedFiles[Path.GetFileNameWithoutExtension(ze.FileName)] = Path.GetFileNameWithoutExtension(sNewFileName);
                                b1 = false;
                            }
                            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Salvati file : ");
                            System.Diagnostics.Trace.WriteLine(
                                "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                                + "] ImapGestioneEmail" + " - Salvati file : ");
                        }
                        catch (Exception savemessage)
                        {
                            // Entry failures are only logged: readMailDone and the error counters
                            // stay unchanged, and the loop carries on with the next entry.
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore salvataggio file : " + savemessage.Message + " / Files : ");
                            System.Diagnostics.Trace.WriteLine(
                                "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                                + "] ImapGestioneEmail" + " - Errore salvataggio file : " + savemessage.Message + " / Files : ");
                        }
                        // Runs whether or not the save succeeded, so the log always shows the last
                        // target path attempted.
                        System.Diagnostics.Trace.Indent();
                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, (sNewFileName));
                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, (sNewFileName) + "index");
                        System.Diagnostics.Trace.WriteLine(sNewFileName);
                        System.Diagnostics.Trace.WriteLine(sNewFileName + ".index");
                        System.Diagnostics.Trace.Unindent();
                    }
                    else if (Utility.regex_notifica.Match(Path.GetFileName(ze.FileName)).Success ||
                             Utility.regex_notifica2.Match(Path.GetFileName(ze.FileName)).Success ||
                             Utility.regex_notif_cf.Match(Path.GetFileName(ze.FileName)).Success ||
                             Utility.regex_notif_cf2.Match(Path.GetFileName(ze.FileName)).Success)
                    {
                        // Notification names are split on '_'; the first two parts form the
                        // invoice base that serves as the RenamedFiles key, and the third and
                        // fourth parts are carried over.
                        try
                        {
                            sNewFileName = Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta + "\\" + ze.FileName;       //FEP
                            string[] sFiles = Path.GetFileNameWithoutExtension(sNewFileName).Split('_');
                            // If that invoice was renamed, its new base is reused, so
                            // 'IT0123456789A_00001_RC_001.xml' becomes
                            // 'IT0123456789C1A2B_00001_RC_001.xml'. No existence check is made on
                            // this path, and WriteAllBytes replaces any existing file. A name with
                            // fewer than four parts throws IndexOutOfRangeException, which the
                            // catch logs.
                            if (RenamedFiles.ContainsKey(sFiles[0] + "_" + sFiles[1]))
                            {
                                sNewFileName = Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta + "\\"
                                               + RenamedFiles[sFiles[0] + "_" + sFiles[1]] + "_" + sFiles[2] + "_" + sFiles[3] + Path.GetExtension(ze.FileName);       //FEP
                            }
                            else
                            {
                                // Otherwise the same collision rename as for invoice entries
                                // applies, but this rename is not recorded in RenamedFiles.
                                while (File.Exists(sNewFileName))
                                {
                                    int rnd = random.Next(1, 65000);
                                    sNewFileName = Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta + "\\"
                                                   + ze.FileName.Substring(0, ze.FileName.IndexOf("_") - 1) + "C" + rnd.ToString("X4")
                                                   + ze.FileName.Substring(ze.FileName.IndexOf("_"), ze.FileName.Length - ze.FileName.IndexOf("_"));      //FEP
                                }
                            }
                            if (!IsInsideFolder(sNewFileName, Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta))
                            {
                                throw new IOException("Percorso file non valido : " + ze.FileName);
                            }
                            sttmp.SetLength(0);
                            ze.Extract(sttmp);
                            File.WriteAllBytes(sNewFileName, sttmp.ToArray());
                            xmlIndex.Serializza(sNewFileName + ".index");
                            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Salvato file : " + Path.GetFileName(sNewFileName));
                            System.Diagnostics.Trace.WriteLine(
                                "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                                + "] ImapGestioneEmail" + " - Salvato file : " + Path.GetFileName(sNewFileName));
                        }
                        catch (Exception savemessage)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore salvataggio file : " + savemessage.Message + " / Files : ");
                            System.Diagnostics.Trace.WriteLine(
                                "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                                + "] ImapGestioneEmail" + " - Errore salvataggio file : " + savemessage.Message + " / Files : ");
                        }
                        System.Diagnostics.Trace.Indent();
                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, (sNewFileName));
                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, (sNewFileName) + ".index");
                        System.Diagnostics.Trace.WriteLine(sNewFileName);
                        System.Diagnostics.Trace.WriteLine(sNewFileName + ".index");
                        System.Diagnostics.Trace.Unindent();
                    }
                }
                // Disposing the ZipFile releases the archive handle before the delete below.
                sttmpz.Dispose();
                sttmpz = null;
                //elimino il file zip creato
                try
                {
                    // Only the downloaded archive is removed; the extracted entries stay in place,
                    // and a failed delete is only logged.
                    File.Delete(Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta + "\\" + txtPart.FileName);       //FEP
                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Cancellazione file " +
                        Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta + "\\" + txtPart.FileName
                        + " eseguita");
                    System.Diagnostics.Trace.WriteLine(
                        "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                        + "] ImapGestioneEmail" + " - cancellazione file " +
                        Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta + "\\" + txtPart.FileName
                        + " eseguita");
                }
                catch (Exception ex)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "cancellazione file "
                        + Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta + "\\" + txtPart.FileName
                        + " fallita : " + ex.Message);      //FEP
                    System.Diagnostics.Trace.WriteLine(
                        "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                        + "] ImapGestioneEmail" + " - cancellazione file "
                        + Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta + "\\" + txtPart.FileName
                        + " fallita : " + ex.Message);      //FEP
                }
            }
            else if (Utility.regex_fattura.Match(txtPart.FileName).Success ||
                     Utility.regex_fatturaP7M.Match(txtPart.FileName).Success ||
                     Utility.regex_fattura2P7M.Match(txtPart.FileName).Success ||
                     Utility.regex_fatt_cf.Match(txtPart.FileName).Success ||
                     Utility.regex_fatt_cfP7M.Match(txtPart.FileName).Success ||
                     Utility.regex_fatt_cf2.Match(txtPart.FileName).Success ||
                     Utility.regex_fatt_cf2P7M.Match(txtPart.FileName).Success)
            {
                // Direct invoice attachment: the index receives the message data now, and FileName
                // and Ext are set once the target name is decided.
                xmlIndex.Clear();
                xmlIndex.Uid = e.Uid;
                xmlIndex.MailSubject = e.mailMessage.eMailMsg.Subject;
                xmlIndex.MailReceivedDate = e.mailMessage.eMailMsg.Date.ToString("yyyyMMdd");
                xmlIndex.PosXml = 1;
                // Only .xml and .p7m invoices are saved; any other extension that matched an
                // invoice pattern is passed over with no error recorded.
                if (Path.GetExtension(txtPart.FileName).ToLower().Equals(".xml") || Path.GetExtension(txtPart.FileName).ToLower().Equals(".p7m"))
                {
                    string messaggio = "";
                    //controllo se ha un nome simile a notifiche scaricate
                    b1 = false;
                    sNewFileName = Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta + "\\" + txtPart.FileName;       //FEP
                    // First looks for an earlier '_MT_001' notification of this invoice that was
                    // renamed. If found, the invoice takes that notification's renamed base and
                    // always gets .xml: 'IT0123456789A_00001_MT_001' mapped to
                    // 'IT0123456789AC1A2B_00001_MT_001' gives 'IT0123456789AC1A2B_00001.xml'.
                    string[] sFiles = Path.GetFileNameWithoutExtension(sNewFileName).Split('_');
                    if (RenamedFiles.ContainsKey(sFiles[0] + "_" + sFiles[1] + "_MT_001"))
                    {
                        sFiles = RenamedFiles[sFiles[0] + "_" + sFiles[1] + "_MT_001"].Split('_');
                        sNewFileName = Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta + "\\"
                                       + sFiles[0] + "_" + sFiles[1] + ".xml";       //FEP
                    }
                    else
                    {
                        // This collision rename keeps the whole prefix before the first
                        // underscore: 'IT0123456789A_00001.xml' becomes
                        // 'IT0123456789AC1A2B_00001.xml'.
                        while (File.Exists(sNewFileName))
                        {
                            int rnd = random.Next(1, 65000);
                            sNewFileName = Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathApp + "\\" + dmodule.ConfigData.CodDitta + "\\"
                                           + txtPart.FileName.Substring(0, txtPart.FileName.IndexOf("_")) + "C" + rnd.ToString("X4")
                                           + txtPart.FileName.Substring(txtPart.FileName.IndexOf("_"), txtPart.FileName.Length - txtPart.FileName.IndexOf("_"));      //FEP
                            b1 = true;
                        }
                        // Records the rename so that notifications arriving afterwards for this
                        // invoice follow it.
                        if (b1)
                        {
                            RenamedFiles[Path.GetFileNameWithoutExtension(txtPart.FileName)] = Path.GetFileNameWithoutExtension(sNewFileName);
                            b1 = false;
                        }
                    }
                    // For a signed file the index name drops both extensions, so 'X_00001.xml.p7m'
                    // gives 'X_00001'; the index uses the original attachment name, not the
                    // renamed target.
                    xmlIndex.FileName = txtPart.FileName.ToLower().EndsWith(".p7m") ? Path.GetFileNameWithoutExtension(Path.GetFileNameWithoutExtension(txtPart.FileName)) : Path.GetFileNameWithoutExtension(txtPart.FileName);
                    xmlIndex.Ext = txtPart.FileName.ToLower().EndsWith(".p7m") ? "p7m" : "xml";
                    //apro il file per la scrittura
                    FileStream fsXml = null;
                    try
                    {
                        // A missing folder is handled by calling CreateTmpPath4DownlMail and
                        // retrying the create once; any other failure leaves fsXml null and stores
                        // its message in messaggio for the error entry below.
                        fsXml = System.IO.File.Create(sNewFileName);
                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Creazione file " + sNewFileName + " eseguita");
                        System.Diagnostics.Trace.WriteLine(
                            "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                            + "] ImapGestioneEmail" + " - Creazione file " + sNewFileName + " eseguita");
                    }
                    catch (DirectoryNotFoundException)
                    {
                        MainDll.CreateTmpPath4DownlMail(dmodule.ConfigData.CodDitta);
                        //creo il file nella cartella temporanea e lo scrivo
                        try
                        {
                            fsXml = System.IO.File.Create(sNewFileName);
                            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Creazione file " + sNewFileName + " eseguita");
                            System.Diagnostics.Trace.WriteLine(
                                "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                                + "] ImapGestioneEmail" + " - Creazione file " + sNewFileName + " eseguita");
                        }
                        catch (Exception ex)
                        {
                            messaggio = ex.Message;
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore creazione file (" + sNewFileName + ") : " + ex.Message);
                            System.Diagnostics.Trace.WriteLine(
                                "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                                + "] ImapGestioneEmail" + " - Errore creazione file (" + sNewFileName + ") : " + ex.Message);
                        }
                    }
                    catch (Exception ex)
                    {
                        messaggio = ex.Message;
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore creazione file (" + sNewFileName + ") : " + ex.Message);
                        System.Diagnostics.Trace.WriteLine(
                            "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                            + "] ImapGestioneEmail" + " - Errore creazione file (" + sNewFileName + ") : " + ex.Message);
                    }
                    // fsXml is null only when creation failed, and that case is reported in the
                    // else branch.
                    if (fsXml != null)
                    {
                        //salvo l'allegato
                        try
                        {
                            // DecodeTo strips the MIME transfer encoding (such as base64) and
                            // writes the raw bytes; the .index file is written only after the
                            // payload has been written.
                            txtPart.Content.DecodeTo(fsXml);
                            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Salvato file : " + (sNewFileName));
                            System.Diagnostics.Trace.WriteLine(
                                "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                                + "] ImapGestioneEmail" + " - Salvato file : " + (sNewFileName));
                            xmlIndex.Serializza(sNewFileName + ".index");
                            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Salvato file " + (sNewFileName) + ".index");
                            System.Diagnostics.Trace.WriteLine(
                            "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                            + "] ImapGestioneEmail" + " - Salvato file " + (sNewFileName) + ".index");
                        }
                        catch (Exception savemessage)
                        {
                            // A failed decode or index write leaves the partly written file on
                            // disk and records an error for this attachment.
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione salvando file : " + savemessage.Message);
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, (sNewFileName));
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, (sNewFileName) + ".index");
                            System.Diagnostics.Trace.WriteLine(
                                "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                                + "] ImapGestioneEmail" + " - Eccezione salvando file : " + savemessage.Message);
                            System.Diagnostics.Trace.Indent();
                            System.Diagnostics.Trace.WriteLine(sNewFileName);
                            System.Diagnostics.Trace.WriteLine(sNewFileName + ".index");
                            System.Diagnostics.Trace.Unindent();
                            imapServer.ImapDownlResults.XmlWithError++;
                            imapServer.ImapDownlResults.XmlReadError.Add(
                                new CXmlError(e.Uid, txtPart.FileName, e.mailMessage.eMailMsg.Subject,
                                                e.mailMessage.eMailMsg.Date.ToString("dd/MM/yyyy HH:mm:ss"),
                                                i == 0, "Errore lettura xml : " + savemessage.Message, -1));
                            readMailDone = false;
                        }
                        // The stream is closed after the catch on success and failure alike, so
                        // the file handle is released before the method returns.
                        fsXml.Close();
                        fsXml.Dispose();
                    }
                    else
                    {
                        //segnalo l'errore
                        imapServer.ImapDownlResults.XmlWithError++;
                        // The error text comes from messaggio, which one of the creation catches
                        // filled in.
                        imapServer.ImapDownlResults.XmlReadError.Add(
                            new CXmlError(e.Uid, txtPart.FileName, e.mailMessage.eMailMsg.Subject,
                                            e.mailMessage.eMailMsg.Date.ToString("dd/MM/yyyy HH:mm:ss"),
                                            i == 0, "Errore lettura xml : " + messaggio, -1));
                        readMailDone = false;
                    }
                }
            }
            else if (Utility.regex_notifica.Match(txtPart.FileName).Success ||
                     Utility.regex_notifica2.Match(txtPart.FileName).Success ||
                     Utility.regex_notif_cf.Match(txtPart.FileName).Success ||
                     Utility.regex_notif_cf2.Match(txtPart.FileName).Success
            )
            {
                // For notifications, a first sender that differs from the configured Sdi1Send
                // address may be used to fill SdiStdn when that setting is blank; the file is
                // saved either way. From[0] is read as a MailboxAddress.
                if (e.mailMessage.eMailMsg.From.Count > 0 && !dmodule.ConfigData.Sdi1Send.ToLower().Trim().Equals(((MailboxAddress)e.mailMessage.eMailMsg.From[0]).Address.ToLower().Trim()))
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Indirizzo primo invio diverso da indirizzo risposta sdi");
                    System.Diagnostics.Trace.WriteLine(
                        "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                        + "] ImapGestioneEmail" + " - Indirizzo primo invio diverso da indirizzo risposta sdi");
                    //verifico se lo sdidest record 4104 per le fatture CF è vuoto, in questo caso leggo il primo indirizzo dalla mail
                    if (string.IsNullOrEmpty(dmodule.ConfigData.SdiStdn.Trim()))
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "indirizzo per invio standard nullo");
                        System.Diagnostics.Trace.WriteLine(
                            "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                            + "] ImapGestioneEmail" + " - indirizzo per invio standard nullo");
                        //aggiorno la configurazione
                        try
                        {
                            // b becomes true only when an address could be derived, so the
                            // configuration table is updated only in that case.
                            bool b = false;
                            // Prova a prendere l'indirizzo da dove è arrivata la mail, se non ci riesce prende l'indirizzo dal nome del mittente
                            if (((MailboxAddress)e.mailMessage.eMailMsg.From[0]).Address.ToLower().Trim().Contains("pec.fatturapa.it"))
                            {
                                dmodule.ConfigData.SdiStdn = ((MailboxAddress)e.mailMessage.eMailMsg.From[0]).Address.ToLower().Trim();
                                b = true;
                            }
                            else if (((MailboxAddress)e.mailMessage.eMailMsg.From[0]).Name != null && ((MailboxAddress)e.mailMessage.eMailMsg.From[0]).Name.ToLower().Trim().Contains("pec.fatturapa.it"))
                            {
                                string pec = ((MailboxAddress)e.mailMessage.eMailMsg.From[0]).Name.ToLower().Trim().Substring(
                                    ((MailboxAddress)e.mailMessage.eMailMsg.From[0]).Name.ToLower().Trim().IndexOf("sdi"),
                                    ((MailboxAddress)e.mailMessage.eMailMsg.From[0]).Name.ToLower().Trim().IndexOf("@") -
                                    ((MailboxAddress)e.mailMessage.eMailMsg.From[0]).Name.ToLower().Trim().IndexOf("sdi"));
                                pec = pec + "@pec.fatturapa.it";
                                dmodule.ConfigData.SdiStdn = pec;
                                b = true;
                            }
                            if (b) {
                                // Fields are cleared first, then SDISTDN, ULT_AGG (today as
                                // yyyyMMdd) and UTENTE are set before Update.
                                dmodule.dbTablePECCfg.ClearAllFieldsValue();
                                dmodule.dbTablePECCfg.SetFieldValue("SDISTDN", dmodule.ConfigData.SdiStdn);
                                dmodule.dbTablePECCfg.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                                dmodule.dbTablePECCfg.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                                dmodule.dbTablePECCfg.Update("", null);
                                DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Aggiornato campo SDISTDN - valore : " + ((MailboxAddress)e.mailMessage.eMailMsg.From[0]).Address.ToLower().Trim());
                                System.Diagnostics.Trace.WriteLine(
                                    "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                                    + "] ImapGestioneEmail" + " - Aggiornato campo SDISTDN - valore : " + ((MailboxAddress)e.mailMessage.eMailMsg.From[0]).Address.ToLower().Trim());
                            }
                        }
                        catch (Exception ex)
                        {
                            // A failure here is only logged; the notification is still saved
                            // below.
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento campo SDISTDN fallito : " + ex.Message);
                            System.Diagnostics.Trace.WriteLine(
                                "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                                + "] ImapGestioneEmail" + " - Aggiornamento campo SDISTDN fallito : " + ex.Message);
                        }
                    }
                }
                // Only .xml notifications are decoded into sttmp here; the name and the bytes
                // prepared in this block feed the write that follows it.
                if (Path.GetExtension(txtPart.FileName).ToLower().Equals(".xml"))
                {
                    //xml - lo decodifico dall'allegato
                    try
                    {
                        // A renamed invoice's base is reused as in the zip branch. Otherwise a
                        // collision gets the full-prefix hex rename and is recorded under the
                        // notification's own base name, which the '_MT_001' lookup in the invoice
                        // branch reads.
                        sNewFileName = Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathNotif + "\\" + dmodule.ConfigData.CodDitta + "\\" + txtPart.FileName;       //FEP
                        string[] sFiles = Path.GetFileNameWithoutExtension(sNewFileName).Split('_');
                        if (RenamedFiles.ContainsKey(sFiles[0] + "_" + sFiles[1]))
                        {
                            sNewFileName = Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathNotif + "\\" + dmodule.ConfigData.CodDitta + "\\" + RenamedFiles[sFiles[0] + "_" + sFiles[1]] + "_" + sFiles[2] + "_" + sFiles[3] + Path.GetExtension(txtPart.FileName);       //FEP
                        }
                        else
                        {
                            b1 = false;
                            while (File.Exists(sNewFileName))
                            {
                                int rnd = random.Next(1, 65000);
                                sNewFileName = Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathNotif + "\\" + dmodule.ConfigData.CodDitta + "\\"
                                               + txtPart.FileName.Substring(0, txtPart.FileName.IndexOf("_")) + "C" + rnd.ToString("X4")
                                               + txtPart.FileName.Substring(txtPart.FileName.IndexOf("_"), txtPart.FileName.Length - txtPart.FileName.IndexOf("_"));      //FEP
                                b1 = true;
                            }
                            if (b1)
                            {
                                RenamedFiles[Path.GetFileNameWithoutExtension(txtPart.FileName)] = Path.GetFileNameWithoutExtension(sNewFileName);
                            }
                        }
                        // The payload is decoded into memory first and written to disk only after
                        // the target name is settled.
                        txtPart.Content.DecodeTo(sttmp);
                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Decodifica allegato " + txtPart.FileName + " eseguita");
                        System.Diagnostics.Trace.WriteLine(
                            "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                            + "] ImapGestioneEmail" + " - Decodifica allegato " + txtPart.FileName + " eseguita");
                    }
                    catch (Exception ex)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Decodifica allegato " + txtPart.FileName + " fallita : " + ex.Message);
                        System.Diagnostics.Trace.WriteLine(
                            "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                            + "] ImapGestioneEmail" + " - Decodifica allegato " + txtPart.FileName + " fallita : " + ex.Message);
                        // Unlike the write failure below, a failure while naming or decoding ends
                        // the method at once, after recording the error and disposing the scratch
                        // objects.
                        imapServer.ImapDownlResults.XmlWithError++;
                        imapServer.ImapDownlResults.XmlReadError.Add(
                            new CXmlError(e.Uid, txtPart.FileName, e.mailMessage.eMailMsg.Subject,
                                            e.mailMessage.eMailMsg.Date.ToString("dd/MM/yyyy HH:mm:ss"),
                                            i == 0, "Errore lettura xml : " + ex.Message, -1));
                        readMailDone = false;
                        sttmp.Dispose();
                        xmlIndex.Dispose();
                        return;
                    }
                }
                // messaggio stays empty on success; a non-empty value selects the error report
                // below instead of the index write.
                string messaggio = "";
                //salvo il file
                try
                {
                    // WriteAllBytes creates or overwrites the file; the retry after
                    // DirectoryNotFoundException works as in the invoice branch.
                    File.WriteAllBytes(sNewFileName, sttmp.ToArray());
                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Creazione file " + sNewFileName + " eseguita");
                    System.Diagnostics.Trace.WriteLine(
                        "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                        + "] ImapGestioneEmail" + " - Creazione file " + sNewFileName + " eseguita");
                }
                catch (DirectoryNotFoundException)
                {
                    MainDll.CreateTmpPath4DownlMail(dmodule.ConfigData.CodDitta);
                    //creo il file nella cartella temporanea e lo scrivo
                    try
                    {
                        File.WriteAllBytes(sNewFileName, sttmp.ToArray());
                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Creazione file " + sNewFileName + " eseguita");
                        System.Diagnostics.Trace.WriteLine(
                            "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                            + "] ImapGestioneEmail" + " - Creazione file " + sNewFileName + " eseguita");
                    }
                    catch (Exception ex)
                    {
                        messaggio = ex.Message;
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore creazione file (" + sNewFileName + ") : " + ex.Message);
                        System.Diagnostics.Trace.WriteLine(
                            "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                            + "] ImapGestioneEmail" + " - Errore creazione file (" + sNewFileName + ") : " + ex.Message);
                    }
                }
                catch (Exception ex)
                {
                    messaggio = ex.Message;
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore creazione file (" + sNewFileName + ") : " + ex.Message);
                    System.Diagnostics.Trace.WriteLine(
                        "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")
                        + "] ImapGestioneEmail" + " - Errore creazione file (" + sNewFileName + ") : " + ex.Message);
                }
                // The .index file is written only when the notification file itself was written.
                if (!string.IsNullOrEmpty(messaggio))
                {
                    //segnalo l'errore
                    imapServer.ImapDownlResults.XmlWithError++;
                    imapServer.ImapDownlResults.XmlReadError.Add(
                        new CXmlError(e.Uid, txtPart.FileName, e.mailMessage.eMailMsg.Subject,
                                        e.mailMessage.eMailMsg.Date.ToString("dd/MM/yyyy HH:mm:ss"),
                                        i == 0, "Errore lettura xml : " + messaggio, -1));
                    readMailDone = false;
                }
                else
                {
                    // In this branch the index carries only FileName, which is the original
                    // attachment name without its extension.
                    xmlIndex.FileName = Path.GetFileNameWithoutExtension(txtPart.FileName);
                    xmlIndex.Serializza(sNewFileName + ".index");
                }
            }
            // The normal end for every branch, including names that matched no pattern.
            sttmp.Dispose();
            xmlIndex.Dispose();
        }

        /// <summary>
        /// Both paths go through Path.GetFullPath, which resolves '.' and '..', so
        /// 'C:\tmp\A\..\B\f.xml' is compared as 'C:\tmp\B\f.xml'. The folder gets exactly one
        /// trailing separator, so 'C:\tmp\A' does not accept 'C:\tmp\AB\f.xml', and the folder path
        /// itself fails. The comparison ignores case.
        /// </summary>
        private static bool IsInsideFolder(string path, string folder)
        {
            string full = Path.GetFullPath(path);
            string baseFull = Path.GetFullPath(folder).TrimEnd('\\', '/') + Path.DirectorySeparatorChar;
            return full.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase);
        }

    }
}
