/*
 * Saves NSO order and notification attachments from a downloaded IMAP message into a per-company
 * temp folder, each with an ".index" file beside it. The attachment name is checked against six
 * patterns, and the match picks one of two paths. Order names (the regex_NSO_piva and regex_NSO_cf
 * patterns, plain or P7M) are decoded straight into a new file. Notification names (the two notif
 * patterns) are decoded into memory first and then written. Name clashes get a random hex tag, and
 * an order's new name is stored in RenamedFiles so that a notification handled later for the same
 * order follows it. Every failure is added to imapServer.ImapDownlResults and clears readMailDone,
 * which this method never sets back to true.
 */
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.Utilities;
using DevExpress.XtraBars;

using SolraLix;
using MailKit.Net.Imap;

using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : DevExpress.XtraBars.Ribbon.RibbonForm
    {

//per  i documenti NSO  - preordini



        private void ImapGestioneEmailNSO(SolraLix.IMAPServer.OnDownlMessageEventArgs e, MimeKit.MimePart txtPart, ref Boolean readMailDone)
        {
            // i is never changed below, so every i == 0 passed to CXmlError is true.
            int i = 0;
            // Holds the decoded notification. The order branch does not use it.
            MemoryStream mem_orig = new MemoryStream();
            Boolean bloc = false;  // Boolean per il ciclo del rename del file
            string strFileName;


            // instanzia oggetto indexfile
            long hProcessCode;
            // Source of the random tags used to make clashing file names unique.
            Random rnd = new Random();

            strFileName = "";
            // For orders, Uid, subject, date, PosXml and FileName are filled before it is
            // serialized. For notifications only FileName is set.
            CXmlIndexFile wIndexFile = new CXmlIndexFile();



            // -------------------------------------------
            // Sposta file in cartella apposita
            // -------------------------------------------
            if (txtPart == null) return;
            // An attachment without a file name is ignored and no error is recorded.
            if (String.IsNullOrEmpty(txtPart.FileName)) return;

            if (Utility.regex_NSO_piva.Match(txtPart.FileName).Success ||
                Utility.regex_NSO_piva_P7M.Match(txtPart.FileName).Success ||
                Utility.regex_NSO_cf.Match(txtPart.FileName).Success ||
                Utility.regex_NSO_cf_P7M.Match(txtPart.FileName).Success ||
                Utility.regex_NSO_notif.Match(txtPart.FileName).Success ||
                Utility.regex_NSO_notif2.Match(txtPart.FileName).Success )
            {
            }
            else
            {
                // A name that matches no pattern is counted as an error, but the method does not
                // return. Neither branch below matches such a name, so only the final disposal
                // runs.
                imapServer.ImapDownlResults.XmlWithError++;
                imapServer.ImapDownlResults.XmlReadError.Add(new SolraLix.CXmlError(e.Uid, txtPart.FileName, e.mailMessage.eMailMsg.Subject, e.mailMessage.eMailMsg.Date.ToString("dd/MM/yyyy HH:mm:ss"),
                                false, "Il nome del file allegato (ordine/notifica) non risulta corretto.", -1));
                readMailDone = false;
            }

                // These are the four order patterns. The notification patterns are tested in the
                // else-if below.
                if (  Utility.regex_NSO_piva.Match(txtPart.FileName).Success ||
                        Utility.regex_NSO_piva_P7M.Match(txtPart.FileName).Success ||
                        Utility.regex_NSO_cf.Match(txtPart.FileName).Success ||
                        Utility.regex_NSO_cf_P7M.Match(txtPart.FileName).Success )
                {
                    wIndexFile.Clear();
                    wIndexFile.Uid = e.Uid;
                    wIndexFile.MailSubject = e.mailMessage.eMailMsg.Subject;
                    // The received date is stored as yyyyMMdd, while error records below use
                    // dd/MM/yyyy HH:mm:ss.
                    wIndexFile.MailReceivedDate = e.mailMessage.eMailMsg.Date.ToString("yyyyMMdd");
                    wIndexFile.PosXml = 1;

                    // Other extensions are skipped silently: no file, no index and no error.
                    if (Path.GetExtension(txtPart.FileName).ToLower().Equals(".xml") ||
                                Path.GetExtension(txtPart.FileName).ToLower().Equals(".p7m"))
                    {

                        // evitare che due allegati dello stesso ordine vadano a finire nello stesso file
                        string TextErr = "";
                        bloc = false;
                        // The target is <temp>\FepTmpSubPathApp\CodDitta\<attachment name>, so
                        // each company gets its own folder.
                        strFileName = System.IO.Path.GetTempPath() + @"\" + MainDll.FepTmpSubPathApp + @"\" + dmodule.ConfigData.CodDitta + @"\" + txtPart.FileName;

                        while (File.Exists(strFileName))
                        {
                            hProcessCode = rnd.Next(1, 65000);// Soluzione provvisoria, poco convenziente

                            // The text before the first underscore loses its last character, and
                            // then "C" plus four hex digits is inserted. For IT123_ABC_1.xml with
                            // code 0x01A3 this gives IT12C01A3_ABC_1.xml. Next(1, 65000) returns 1
                            // to 64999, so X4 always yields four digits (0001 to FDE7). The loop
                            // repeats until the name is free.
                            strFileName = System.IO.Path.GetTempPath() + @"\" + MainDll.FepTmpSubPathApp + @"\" + dmodule.ConfigData.CodDitta + @"\" + txtPart.FileName.Substring(0, txtPart.FileName.IndexOf('_') - 1) + "C" + hProcessCode.ToString("X4") + txtPart.FileName.Substring(txtPart.FileName.IndexOf('_'), txtPart.FileName.Length - txtPart.FileName.IndexOf('_'));
                            bloc = true;
                        }
                        if (bloc)
                        {
                            // Keys and values drop the extension, for example IT123_ABC_1 maps to
                            // IT12C01A3_ABC_1. A later clash for the same name overwrites the
                            // entry.
                            RenamedFiles[Path.GetFileNameWithoutExtension(txtPart.FileName)] = Path.GetFileNameWithoutExtension(strFileName);
                            bloc = false;
                        }



                        // The index keeps the attachment's own name even when the data file was
                        // saved under a tagged one.
                        wIndexFile.FileName = txtPart.FileName;

                        FileStream file = null;
                        try
                        {
                            // The loop above ensured the path did not exist, so this creates a new
                            // file.
                            file = File.Create(strFileName);
                            DPSLogger.WriteLog(DPSLogger.LogLevel.LLVERBOSE, "Creazione file " + strFileName + " eseguita");
                        }
                        catch (DirectoryNotFoundException dnfe)
                        {
                            // A missing folder is created and the file creation is tried once
                            // more. A second failure leaves file null and puts its message in
                            // TextErr for the error record below.
                            MainDll.CreateTmpPath4DownlMail(dmodule.ConfigData.CodDitta);
                            try
                            {
                                file = File.Create(strFileName);
                                DPSLogger.WriteLog(DPSLogger.LogLevel.LLVERBOSE, "Creazione file " + strFileName + " eseguita");
                            }
                            catch (Exception ex1)
                            {
                                TextErr = ex1.Message;
                                DPSLogger.WriteLog(DPSLogger.LogLevel.LLERR, "Errore creazione file (" + strFileName + ") : " + ex1.Message);
                            }
                        }
                        catch (Exception ex)
                        {
                            TextErr = ex.Message;
                            DPSLogger.WriteLog(DPSLogger.LogLevel.LLERR, "Errore creazione file (" + strFileName + ") : " + ex.Message);
                        }
                        if (file != null)
                        {
                            try
                            {
                                // Decoding writes directly into the open file. The index is
                                // written only if decoding succeeds.
                                txtPart.Content.DecodeTo(file);
                                DPSLogger.WriteLog(DPSLogger.LogLevel.LLVERBOSE, "Salvato file : " + strFileName);
                                wIndexFile.Serializza(strFileName + ".index");
                                DPSLogger.WriteLog(DPSLogger.LogLevel.LLVERBOSE, "Salvato file " + strFileName + ".index");
                            }
                            catch (Exception E)
                            {
                                // A failure while decoding or writing the index is logged and
                                // counted as an error, and the mail is not marked as read.
                                DPSLogger.WriteLog(DPSLogger.LogLevel.LLERR, "Eccezione salvando file : " + E.Message);
                                DPSLogger.WriteLog(DPSLogger.LogLevel.LLERR, strFileName);
                                DPSLogger.WriteLog(DPSLogger.LogLevel.LLERR, strFileName + ".index");
                                imapServer.ImapDownlResults.XmlWithError++;
                                imapServer.ImapDownlResults.XmlReadError.Add(new SolraLix.CXmlError(e.Uid, txtPart.FileName, e.mailMessage.eMailMsg.Subject, e.mailMessage.eMailMsg.Date.ToString("dd/MM/yyyy HH:mm:ss"),
                                            i == 0, "Errore lettura ordine xml : " + E.Message, -1));
                                readMailDone = false;
                            }

                            // The stream is closed whether or not decoding succeeded.
                            file.Close();
                            file.Dispose();

                        }
                        else
                        {
                            // Reached when creation failed. TextErr carries the exception message
                            // into the error record.
                            imapServer.ImapDownlResults.XmlWithError++;
                            imapServer.ImapDownlResults.XmlReadError.Add(new SolraLix.CXmlError(e.Uid, txtPart.FileName, e.mailMessage.eMailMsg.Subject, e.mailMessage.eMailMsg.Date.ToString("dd/MM/yyyy HH:mm:ss"),
                                        i == 0, "Errore lettura ordine xml : " + TextErr, -1));
                            readMailDone = false;
                        }
                    }
                }
                else if ( Utility.regex_NSO_notif.Match(txtPart.FileName).Success || Utility.regex_NSO_notif2.Match(txtPart.FileName).Success)
                {

                    // Only .xml notifications are decoded and given a name here.
                    if (Path.GetExtension(txtPart.FileName).ToLower().Equals(".xml"))
                    {
                        try
                        {
                            strFileName = System.IO.Path.GetTempPath() + @"\" + MainDll.FepTmpSubPathApp + @"\" + dmodule.ConfigData.CodDitta + @"\" + txtPart.FileName;
                            /** SE LA NOTIFICA E' RELATIVA ALL'ORDINE FATTO NELLO STESSO GIORNO USANO LO STESSO
                             * CODICE PROCESSO E FANNO DA STESSO NUMERO DI IDENTIFICATIVO.
                             * QUINDI BISOGNIA VERIFICARE SE IL FILE ESISTE PRIMA DI SOVRASCRIVERLO
                             * **/
                            string[] NameNoteSplit = Path.GetFileNameWithoutExtension(strFileName).Split('_');

                            // The key is the first three underscore-separated parts of the
                            // notification name. It matches an order only when that order's name
                            // without extension is exactly those three parts and the order was
                            // renamed earlier. A name with fewer than three parts throws inside
                            // this try and is handled by the catch below.
                            if (RenamedFiles.ContainsKey(NameNoteSplit[0] + "_" + NameNoteSplit[1] + "_" + NameNoteSplit[2]))
                            {
                                // The order's tagged name replaces that prefix and the rest is
                                // kept. With the mapping above, IT123_ABC_1_MT_001.xml becomes
                                // IT12C01A3_ABC_1_MT_001.xml, next to its order.
                                strFileName = System.IO.Path.GetTempPath() + @"\" + MainDll.FepTmpSubPathApp + @"\" + dmodule.ConfigData.CodDitta + @"\" + RenamedFiles[NameNoteSplit[0] + "_" + NameNoteSplit[1] + "_" + NameNoteSplit[2]] + txtPart.FileName.Substring((NameNoteSplit[0] + "_" + NameNoteSplit[1] + "_" + NameNoteSplit[2]).Length);
                            }
                            else
                            {
                                while (File.Exists(strFileName))
                                {
                                    int id2 = rnd.Next(1, 65000);
                                    // Same tag scheme as for orders. This rename is not stored in
                                    // RenamedFiles.
                                    strFileName = System.IO.Path.GetTempPath() + @"\" + MainDll.FepTmpSubPathApp + @"\" + dmodule.ConfigData.CodDitta + @"\" + txtPart.FileName.Substring(0, txtPart.FileName.IndexOf('_') - 1) + "C" + id2.ToString("X4") + txtPart.FileName.Substring(txtPart.FileName.IndexOf('_'), txtPart.FileName.Length - txtPart.FileName.IndexOf('_'));
                                }
                            }

                            // The attachment is decoded into memory first, and the file is written
                            // afterwards. If decoding fails, the error is counted and the write
                            // below is skipped.
                            txtPart.Content.DecodeTo(mem_orig);
                            DPSLogger.WriteLog(DPSLogger.LogLevel.LLVERBOSE, "Decodifica allegato " + txtPart.FileName + " eseguita");
                        }
                        catch (Exception E)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.LLERR, "Decodifica allegato " + txtPart.FileName + " fallita : " + E.Message);
                            imapServer.ImapDownlResults.XmlWithError++;
                            imapServer.ImapDownlResults.XmlReadError.Add(new SolraLix.CXmlError(e.Uid, txtPart.FileName, e.mailMessage.eMailMsg.Subject, e.mailMessage.eMailMsg.Date.ToString("dd/MM/yyyy HH:mm:ss"),
                                        i == 0, "Errore lettura ordine xml : " + E.Message, -1));
                            readMailDone = false;
                            // This return skips the final disposal, so both objects are released
                            // here.
                            mem_orig.Dispose();
                            wIndexFile.Dispose();
                            return;
                        }
                    }


                    // Here an error is recorded only when writing fails. A decode failure above
                    // is counted in its own handler and does not reach this point.
                    string TextErr="";
                    try
                    {
                        // ToArray copies the whole buffer whatever the stream position, so every
                        // decoded byte is written.
                        File.WriteAllBytes(strFileName, mem_orig.ToArray());
                        DPSLogger.WriteLog(DPSLogger.LogLevel.LLVERBOSE, "Creazione file " + strFileName + " eseguita");
                    }
                    catch (DirectoryNotFoundException dnfe)
                    {
                        // Same single retry after creating the company folder as in the order
                        // branch.
                        MainDll.CreateTmpPath4DownlMail(dmodule.ConfigData.CodDitta);
                        try
                        {
                            File.WriteAllBytes(strFileName, mem_orig.ToArray());
                            DPSLogger.WriteLog(DPSLogger.LogLevel.LLVERBOSE, "Creazione file " + strFileName + " eseguita");
                        }
                        catch (Exception ex1)
                        {
                            TextErr = ex1.Message;
                            DPSLogger.WriteLog(DPSLogger.LogLevel.LLERR, "Errore creazione file (" + strFileName + ") : " + ex1.Message);
                        }
                    }
                    catch (Exception ex)
                    {
                        TextErr = ex.Message;
                        DPSLogger.WriteLog(DPSLogger.LogLevel.LLERR, "Errore creazione file (" + strFileName + ") : " + ex.Message);
                    }
                    // An empty TextErr means one of the two writes succeeded.
                    if (!String.IsNullOrEmpty(TextErr))
                    {
                        imapServer.ImapDownlResults.XmlWithError++;
                        imapServer.ImapDownlResults.XmlReadError.Add(new SolraLix.CXmlError(e.Uid, txtPart.FileName, e.mailMessage.eMailMsg.Subject, e.mailMessage.eMailMsg.Date.ToString("dd/MM/yyyy HH:mm:ss"),
                                    i == 0, "Errore lettura ordine xml : " + TextErr, -1));
                        readMailDone = false;
                    }
                    else
                    {
                        wIndexFile.FileName = txtPart.FileName;
                        // The index sits beside the notification file, under the possibly renamed
                        // name plus ".index".
                        wIndexFile.Serializza(strFileName + ".index");

                    }
                }
                // Normal exit for every path that gets past the two early returns at the top.
                mem_orig.Dispose();
                wIndexFile.Dispose();
        }

        
    }
}
