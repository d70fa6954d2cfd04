/*
 * Collects invoice, order and notification files dropped into a folder and stages them under
 * per-company subfolders of the system temp directory. It tallies reads and failures in
 * imapServer.ImapDownlResults. GetFR_NotifFromPath takes one of two routes. For the configured
 * self-notification folder, it reads a submission report index and moves only the files that index
 * lists. For any other folder, it sorts each file by name pattern into an invoice or notification
 * area, and unpacks .zip archives when no HUB is in use. Each staged file gets a companion .index
 * file, either moved from the source or written from one reused CXmlIndexFile. IsEntryInsideFolder
 * checks archive entries before extraction, and SetProtocol maps a configuration string to an
 * SslProtocols value.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.Utilities;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>Invoice dashboard main form</summary>
    public partial class MainForm : DevExpress.XtraBars.Ribbon.RibbonForm
	{
		#region Read downloaded xml
		/// <summary>legge i files presenti nella cartella path</summary>
		/// <param name="path">percorso</param>
		/// <returns>0 = tutto ok, -9 = spostamento/copia file indice submission report non riuscito, -10 = path non valido</returns>
		private int GetFR_NotifFromPath(string path)
		{
			// One index object is reused for every file in the loop. It is reset and refilled only
			// for a file that has no .index of its own, so values set for one file must never be
			// serialized for another without that reset.
			CXmlIndexFile fileIndice = new CXmlIndexFile();
			bool xmlIndice = true;

			#region verifica param
			// Checked before anything else, so both routes can rely on the folder existing. On
			// failure the user sees a message and nothing is touched.
			if (!System.IO.Directory.Exists(path))
			{
				WinControls.WinControl.DPErrorMessage(String.Format("Percorso {0} non valido. Funzione terminata (eCode = -10)", path), "Fattura Elettronica Pro");
				return -10;
			}
			#endregion

			// Both sides are lower-cased and trimmed, so "C:\Hub\Notif " matches "c:\hub\notif". A
			// trailing backslash on only one side still makes them differ and sends the folder
			// down the generic route.
			if (AlmeDex.OBVARIX.Invoice.DashBoard.Utilities.MainDllUtl.dataModule.ConfigData.VARHUBSelfNotifPath.ToLower().Trim().Equals(path.ToLower().Trim()))
			{ //tratta esiti e self notifiche
				// The index file name is the "rsi" element of paramXml. Without that file nothing
				// in the folder is moved, an error is logged, and the method still returns 0.
				if (System.IO.File.Exists(path + "\\" + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.paramXml.GetXmlElementValue("rsi")))
				{
					AlmeDex.OBVARIX.DashBoard.Common.CReportSubmissionIndexList rsi = new AlmeDex.OBVARIX.DashBoard.Common.CReportSubmissionIndexList();
					bool xmlOk = false;
					try
					{
						// The index goes into the EsitoVarHub temp area for the current CodDitta,
						// from where it is deserialized below. Moving it out of path keeps a later
						// scan from picking it up again.
						System.IO.File.Move(path + "\\" + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.paramXml.GetXmlElementValue("rsi"), System.IO.Path.GetTempPath() + "\\" + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.FepTmpSubPathEsitoVarHub + "\\" + dmodule.ConfigData.CodDitta + "\\" + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.paramXml.GetXmlElementValue("rsi"));
						DPSLogger.WriteLog(DPSLogger.LogLevel.Debug, "File " + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.paramXml.GetXmlElementValue("rsi") + " spostato regolarmente");
						System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - GetFR_NotifFromPath : file " + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.paramXml.GetXmlElementValue("rsi") + " spostato regolarmente");
						xmlOk = true;
					}
					catch (Exception ex1)
					{
						DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Errore spostando il file " + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.paramXml.GetXmlElementValue("rsi") + ".bak spostato regolarmente. " + ex1.Message);
						System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - GetFR_NotifFromPath : errore spostando il file " + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.paramXml.GetXmlElementValue("rsi") + " - " + ex1.Message);
						// Fallback when the move throws: copy instead, then delete the source only
						// if the copy worked. A failed delete is just logged, and processing
						// carries on from the temp copy.
						try
						{
							System.IO.File.Copy(path + "\\" + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.paramXml.GetXmlElementValue("rsi"), System.IO.Path.GetTempPath() + "\\" + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.FepTmpSubPathEsitoVarHub + "\\" + dmodule.ConfigData.CodDitta + "\\" + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.paramXml.GetXmlElementValue("rsi"));
							DPSLogger.WriteLog(DPSLogger.LogLevel.Debug, "File " + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.paramXml.GetXmlElementValue("rsi") + " copiato regolarmente");
							xmlOk = true;
						}
						catch (Exception ex2)
						{
							DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Errore copiando il file " + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.paramXml.GetXmlElementValue("rsi") + " - " + ex2.Message);
						}
						if (xmlOk)
						try
						{
							System.IO.File.Delete(path + "\\" + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.paramXml.GetXmlElementValue("rsi"));
						}
						catch (Exception ex3)
						{
							DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Errore cancellando il file " + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.paramXml.GetXmlElementValue("rsi") + " - " + ex3.Message);
						}
					}
					// -9 is returned only when neither the move nor the copy placed the index in
					// temp. A failed delete alone does not stop the method.
					if (!xmlOk)
					{
						return -9;
					}
					// Deserializza reads the temp copy, and its result replaces rsi. The instance
					// created above only serves to make this call.
					rsi = rsi.Deserializza(System.IO.Path.GetTempPath() + "\\" + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.FepTmpSubPathEsitoVarHub + "\\" + dmodule.ConfigData.CodDitta + "\\" + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.paramXml.GetXmlElementValue("rsi"));
					// Only a valid index drives the moves below. Otherwise the listed files stay
					// in path, and the method logs only the message from GetlastError.
					if (rsi.Isvalid())
					{
						foreach (string fileName in rsi.Filename)
						{
							try
							{
								// Names from the index are resolved against path. The destination
								// drops the last extension, so "N1.xml" lands as "N1", while a
								// name with two extensions keeps its first one.
								System.IO.File.Move(path + "\\" + fileName, System.IO.Path.GetTempPath() + "\\" + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.FepTmpSubPathEsitoVarHub + "\\" + dmodule.ConfigData.CodDitta + "\\" + System.IO.Path.GetFileNameWithoutExtension(fileName));
								DPSLogger.WriteLog(DPSLogger.LogLevel.Debug, "File " + fileName + " spostato regolarmente");
								System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - GetFR_NotifFromPath : file " + fileName + " spostato regolarmente");
							}
							catch (Exception exx)
							{
								DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Errore spostando il file " + fileName + ". " + exx.Message);
								System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - GetFR_NotifFromPath : errore spostando il file " + fileName + ". " + exx.Message);
								// Same copy fallback as for the index file. This time, the source
								// is deleted only when the copy did not throw.
								try
								{
									System.IO.File.Copy(path + "\\" + fileName, System.IO.Path.GetTempPath() + "\\" + AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.FepTmpSubPathEsitoVarHub + "\\" + dmodule.ConfigData.CodDitta + "\\" + System.IO.Path.GetFileNameWithoutExtension(fileName));
									DPSLogger.WriteLog(DPSLogger.LogLevel.Debug, "File " + fileName + " copiato regolarmente");
								}
								catch (Exception ex2)
								{
									DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Errore copiando il file " + fileName + ". " + ex2.Message);
									// A file that can be neither moved nor copied is the only case
									// counted as an error. Its entry carries the move exception's
									// text, and continue skips the delete so the source is left in
									// path.
									imapServer.ImapDownlResults.XmlWithError++;
									imapServer.ImapDownlResults.XmlReadError.Add(new SolraLix.CXmlError(MailKit.UniqueId.Invalid, System.IO.Path.GetFileName(fileName), "Ricevuto da HUB", DateTime.Now.ToString("dd/MM/yyyy"), false, "errore spostando il file : " + exx.Message, -1));
									continue;
								}
								// Runs only after a successful copy. If the delete fails, the file
								// exists both in path and in temp, and only a log line records it.
								try
								{
									System.IO.File.Delete(path + "\\" + fileName);
								}
								catch (Exception ex2)
								{
									DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Errore cancellando il file " + fileName + ". " + ex2.Message);
								}
							}
						}
					}
					else
					{
						DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Errore lettura file indice submission report = " + rsi.GetlastError());
						System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - GetFR_NotifFromPath : errore lettura file indice submission report = " + rsi.GetlastError());
					}
				}
				else
				{
					DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Nessun Report Submission Index List trovato");
					System.Diagnostics.Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - GetFR_NotifFromPath : nessun Report Submission Index List trovato");
				}
			}
			else
			{
				// Archives are listed only when no HUB is configured. With HUB, only .p7m and .xml
				// files are read. In both cases SearchOption.TopDirectoryOnly keeps subfolders
				// out.
				foreach (string file in dmodule.ConfigData.UseHUB() ? AlmeDex.OBVARIX.DashBoard.Common.Utility.GetFiles(path, "*.p7m|*.xml", System.IO.SearchOption.TopDirectoryOnly) : AlmeDex.OBVARIX.DashBoard.Common.Utility.GetFiles(path, "*.p7m|*.xml|*.zip", System.IO.SearchOption.TopDirectoryOnly))
				{
					#region controllo nomi file
					// A name matching none of the known patterns is counted as an error, but
					// nothing skips the file. The branches below still run, so such an .xml or
					// .p7m simply stays in path, while a .zip is still unpacked.
					if (!AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fattura.Match(System.IO.Path.GetFileName(file)).Success &&
							!AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fatturaP7M.Match(System.IO.Path.GetFileName(file)).Success &&
							!AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fattura2P7M.Match(file).Success &&
							!AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_notifica.Match(System.IO.Path.GetFileName(file)).Success &&
							!AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_notifica2.Match(System.IO.Path.GetFileName(file)).Success &&
							!AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_notif_cf.Match(System.IO.Path.GetFileName(file)).Success &&
							!AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fatt_cf.Match(System.IO.Path.GetFileName(file)).Success &&
							!AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fatt_cfP7M.Match(System.IO.Path.GetFileName(file)).Success &&
							!AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fatt_cf2.Match(System.IO.Path.GetFileName(file)).Success &&
							!AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fatt_cf2P7M.Match(System.IO.Path.GetFileName(file)).Success &&
							!AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_notif_cf2.Match(System.IO.Path.GetFileName(file)).Success &&
							!AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_NSO_piva.Match(System.IO.Path.GetFileName(file)).Success &&
							!AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_NSO_piva_P7M.Match(System.IO.Path.GetFileName(file)).Success &&
							!AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_NSO_cf.Match(System.IO.Path.GetFileName(file)).Success &&
							!AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_NSO_cf_P7M.Match(System.IO.Path.GetFileName(file)).Success &&
							!AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_NSO_notif.Match(System.IO.Path.GetFileName(file)).Success &&
							!AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_NSO_notif2.Match(System.IO.Path.GetFileName(file)).Success)
					{
						imapServer.ImapDownlResults.XmlWithError++;
						imapServer.ImapDownlResults.XmlReadError.Add(new SolraLix.CXmlError(MailKit.UniqueId.Invalid, System.IO.Path.GetFileName(file), "Ricevuto da HUB", DateTime.Now.ToString("dd/MM/yyyy"), false, "Il nome del file allegato (fattura/notifica) non risulta corretto.", -1));
					}
					#endregion

					// Decides per file whether an existing index travels with it or a fresh one
					// must be written from fileIndice.
					xmlIndice = System.IO.File.Exists(file + ".index");
					if (!xmlIndice)
					{
						// The reset clears the previous file's data. The defaults describe a file
						// that did not come from a mail: an invalid UID, a fixed subject and
						// today's date in yyyyMMdd form.
						fileIndice.Clear();
						fileIndice.Uid = MailKit.UniqueId.Invalid;
						fileIndice.MailSubject = "Ricevuto da HUB";
						fileIndice.MailReceivedDate = DateTime.Now.ToString("yyyyMMdd");
					}

					// The zip branch applies only without HUB. This matches the file listing
					// above, where .zip is requested only in that case.
					if (System.IO.Path.GetExtension(file).ToLower().Equals(".zip") && !dmodule.ConfigData.UseHUB()) //non usa HUB
					{
						#region sposta file
						bool boolOk = true;
						try
						{
							// The archive first leaves path for the $Fep$ temp folder and is read
							// from there. If the move fails, the archive is counted as an error
							// and stays in path unread.
							System.IO.File.Move(file, System.IO.Path.GetTempPath() + "\\$Fep$\\" + System.IO.Path.GetFileName(file));
						}
						catch (Exception ex)
						{
							imapServer.ImapDownlResults.XmlWithError++;
							imapServer.ImapDownlResults.XmlReadError.Add(new SolraLix.CXmlError(MailKit.UniqueId.Invalid, System.IO.Path.GetFileName(file), "Ricevuta da HUB", DateTime.Now.ToString("dd/MM/yyyy"), false, "Errore copia file : " + ex.Message, -1));
							boolOk = false;
						}
						#endregion

						if (boolOk)
						{
							Ionic.Zip.ZipFile myzip = Ionic.Zip.ZipFile.Read(System.IO.Path.GetTempPath() + "\\$Fep$\\" + System.IO.Path.GetFileName(file));

							// Makes sure the per-company temp folders exist before any entry is
							// extracted into them.
							Invoice.DashBoard.MainDll.CreateTmpPath4DownlMail(dmodule.ConfigData.CodDitta);

							foreach (Ionic.Zip.ZipEntry item in myzip)
							{
								// Every entry sets the index file name and raises XmlTotalReaded,
								// even one that matches no pattern and is never extracted.
								fileIndice.FileName = System.IO.Path.GetFileNameWithoutExtension(item.FileName);
								imapServer.ImapDownlResults.XmlTotalReaded++;

								// Invoice-style entries go to the FR area and notification-style
								// entries to the Notif area. The NSO patterns are not tested here,
								// so such entries are neither extracted nor reported.
								if (AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fattura.Match(System.IO.Path.GetFileName(item.FileName)).Success ||
										AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fatturaP7M.Match(System.IO.Path.GetFileName(item.FileName)).Success ||
										AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fattura2P7M.Match(item.FileName).Success ||
										AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fatt_cf.Match(System.IO.Path.GetFileName(item.FileName)).Success ||
										AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fatt_cfP7M.Match(System.IO.Path.GetFileName(item.FileName)).Success ||
										AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fatt_cf2.Match(System.IO.Path.GetFileName(item.FileName)).Success ||
										AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fatt_cf2P7M.Match(System.IO.Path.GetFileName(item.FileName)).Success)
								{
									// An entry whose stored path resolves outside the extraction
									// folder, such as "..\..\x.xml", is counted as an error and
									// skipped without extracting.
									if (!IsEntryInsideFolder(System.IO.Path.GetTempPath() + "\\" + Invoice.DashBoard.MainDll.FepTmpSubPathFR + dmodule.ConfigData.CodDitta, item.FileName))
									{
										imapServer.ImapDownlResults.XmlWithError++;
										imapServer.ImapDownlResults.XmlReadError.Add(new SolraLix.CXmlError(MailKit.UniqueId.Invalid, System.IO.Path.GetFileName(item.FileName), "Ricevuta da HUB", DateTime.Now.ToString("dd/MM/yyyy"), false, "Percorso del file nell'archivio non valido.", -1));
										continue;
									}
									// OverwriteSilently replaces an earlier file of the same name
									// in the target folder instead of throwing.
									item.Extract(System.IO.Path.GetTempPath() + "\\" + Invoice.DashBoard.MainDll.FepTmpSubPathFR + dmodule.ConfigData.CodDitta, Ionic.Zip.ExtractExistingFileAction.OverwriteSilently);
									// An index is written only when the archive itself had no
									// .index. It takes the entry's file name plus ".index" and
									// carries the entry's base name set above.
									if (!xmlIndice)
									{
										fileIndice.Serializza(System.IO.Path.GetTempPath() + "\\" + Invoice.DashBoard.MainDll.FepTmpSubPathFR + "\\" + dmodule.ConfigData.CodDitta + "\\" + System.IO.Path.GetFileName(item.FileName) + ".index");
									}
								}
								else if (AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_notifica.Match(System.IO.Path.GetFileName(item.FileName)).Success ||
												AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_notifica2.Match(System.IO.Path.GetFileName(item.FileName)).Success ||
												AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_notif_cf.Match(System.IO.Path.GetFileName(item.FileName)).Success ||
												AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_notif_cf2.Match(System.IO.Path.GetFileName(item.FileName)).Success)
								{
									if (!IsEntryInsideFolder(System.IO.Path.GetTempPath() + "\\" + Invoice.DashBoard.MainDll.FepTmpSubPathNotif + dmodule.ConfigData.CodDitta, item.FileName))
									{
										imapServer.ImapDownlResults.XmlWithError++;
										imapServer.ImapDownlResults.XmlReadError.Add(new SolraLix.CXmlError(MailKit.UniqueId.Invalid, System.IO.Path.GetFileName(item.FileName), "Ricevuta da HUB", DateTime.Now.ToString("dd/MM/yyyy"), false, "Percorso del file nell'archivio non valido.", -1));
										continue;
									}
									item.Extract(System.IO.Path.GetTempPath() + "\\" + Invoice.DashBoard.MainDll.FepTmpSubPathNotif + dmodule.ConfigData.CodDitta, Ionic.Zip.ExtractExistingFileAction.OverwriteSilently);
									if (!xmlIndice)
									{
										fileIndice.Serializza(System.IO.Path.GetTempPath() + "\\" + Invoice.DashBoard.MainDll.FepTmpSubPathNotif + "\\" + dmodule.ConfigData.CodDitta + "\\" + System.IO.Path.GetFileName(item.FileName) + ".index");
									}
								}
							}
							// The archive is closed before the temp copy in $Fep$ is deleted. A
							// failed delete is only logged, and the method moves on to the next
							// file.
							myzip.Dispose();
							myzip = null;
							try
							{
								System.IO.File.Delete(System.IO.Path.GetTempPath() + "\\$Fep$\\" + System.IO.Path.GetFileName(file));
							}
							catch (Exception ex)
							{
								DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Errore cancellazione file " + file + ":" + ex.Message);
							}
						}
					}
					else if (AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fattura.Match(System.IO.Path.GetFileName(file)).Success ||
							AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fatturaP7M.Match(System.IO.Path.GetFileName(file)).Success ||
							AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fattura2P7M.Match(System.IO.Path.GetFileName(file)).Success ||
							AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fatt_cf.Match(System.IO.Path.GetFileName(file)).Success ||
							AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fatt_cfP7M.Match(System.IO.Path.GetFileName(file)).Success ||
							AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fatt_cf2.Match(System.IO.Path.GetFileName(file)).Success ||
							AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fatt_cf2P7M.Match(System.IO.Path.GetFileName(file)).Success ||
							AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_NSO_piva.Match(System.IO.Path.GetFileName(file)).Success ||
							AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_NSO_piva_P7M.Match(System.IO.Path.GetFileName(file)).Success ||
							AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_NSO_cf.Match(System.IO.Path.GetFileName(file)).Success ||
							AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_NSO_cf_P7M.Match(System.IO.Path.GetFileName(file)).Success)
					{
						#region fattura o ordine nso
						// Only .xml and .p7m go further. Any other file matching an invoice or NSO
						// pattern is neither moved nor counted.
						if (System.IO.Path.GetExtension(System.IO.Path.GetFileName(file)).ToLower().Equals(".xml") ||
								System.IO.Path.GetExtension(System.IO.Path.GetFileName(file)).ToLower().Equals(".p7m"))
						{
							string un_error = "";

							// Only the last extension is dropped: "A.xml" gives "A", while
							// "A.xml.p7m" gives "A.xml".
							if (!xmlIndice)
							{
								fileIndice.FileName = System.IO.Path.GetFileNameWithoutExtension(file);
							}
							try
							{
								// The document moves before its .index. If the second move fails,
								// the document is already in temp while the failure is still
								// recorded as an error.
								System.IO.File.Move(file, System.IO.Path.GetTempPath() + "\\" + Invoice.DashBoard.MainDll.FepTmpSubPathFR + "\\" + dmodule.ConfigData.CodDitta + "\\" + System.IO.Path.GetFileName(file));
								if (xmlIndice)
								{
									System.IO.File.Move(file + ".index", System.IO.Path.GetTempPath() + "\\" + Invoice.DashBoard.MainDll.FepTmpSubPathFR + "\\" + dmodule.ConfigData.CodDitta + "\\" + System.IO.Path.GetFileName(file) + ".index");
								}
							}
							catch (System.IO.DirectoryNotFoundException)
							{
								// A missing destination folder leads to one creation of the temp
								// tree and a single retry. Any other exception, or a failure on
								// the retry, only stores its message in un_error.
								Invoice.DashBoard.MainDll.CreateTmpPath4DownlMail(dmodule.ConfigData.CodDitta);
								try
								{
									System.IO.File.Move(file, System.IO.Path.GetTempPath() + "\\" + Invoice.DashBoard.MainDll.FepTmpSubPathFR + "\\" + dmodule.ConfigData.CodDitta + "\\" + System.IO.Path.GetFileName(file));
									if (xmlIndice)
									{
										System.IO.File.Move(file + ".index", System.IO.Path.GetTempPath() + "\\" + Invoice.DashBoard.MainDll.FepTmpSubPathFR + "\\" + dmodule.ConfigData.CodDitta + "\\" + System.IO.Path.GetFileName(file) + ".index");
									}
								}
								catch (Exception ex3)
								{
									un_error = ex3.Message;
								}
							}
							catch (Exception ex4)
							{
								un_error = ex4.Message;
							}
							// An empty un_error means success. Only then is a fresh index written
							// (when none came with the file) and the file counted as read.
							if (String.IsNullOrEmpty(un_error))
							{
								if (!xmlIndice)
								{
									fileIndice.Serializza(System.IO.Path.GetTempPath() + "\\" + Invoice.DashBoard.MainDll.FepTmpSubPathFR + "\\" + dmodule.ConfigData.CodDitta + "\\" + System.IO.Path.GetFileName(file) + ".index");
								}
								imapServer.ImapDownlResults.XmlTotalReaded += 1;
							}
							else
							{
								imapServer.ImapDownlResults.XmlWithError++;
								// Unlike the other error entries, this timestamp also carries the
								// time of day.
								imapServer.ImapDownlResults.XmlReadError.Add(new SolraLix.CXmlError(MailKit.UniqueId.Invalid, System.IO.Path.GetFileName(file), "Ricevuta da HUB", DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"), false, "Errore lettura fattura/ordine NSO : " + un_error, -1));
							}
						}
						#endregion
					}
					else if (AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_notifica.Match(System.IO.Path.GetFileName(file)).Success ||
							AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_notifica2.Match(System.IO.Path.GetFileName(file)).Success ||
							AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_notif_cf.Match(System.IO.Path.GetFileName(file)).Success ||
							AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_notif_cf2.Match(System.IO.Path.GetFileName(file)).Success ||
							AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_NSO_notif.Match(System.IO.Path.GetFileName(file)).Success ||
							AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_NSO_notif2.Match(System.IO.Path.GetFileName(file)).Success)
					{
						// Same move-then-retry scheme as for invoices, aimed at the Notif area.
						// There is no extension check here, so any listed file matching a
						// notification pattern is moved.
						string un_error = "";
						try
						{
							System.IO.File.Move(file, System.IO.Path.GetTempPath() + "\\" + Invoice.DashBoard.MainDll.FepTmpSubPathNotif + "\\" + dmodule.ConfigData.CodDitta + "\\" + System.IO.Path.GetFileName(file));
							if (xmlIndice)
							{
								System.IO.File.Move(file + ".index", System.IO.Path.GetTempPath() + "\\" + Invoice.DashBoard.MainDll.FepTmpSubPathNotif + "\\" + dmodule.ConfigData.CodDitta + "\\" + System.IO.Path.GetFileName(file) + ".index");
							}
						}
						catch (System.IO.DirectoryNotFoundException)
						{
							Invoice.DashBoard.MainDll.CreateTmpPath4DownlMail(dmodule.ConfigData.CodDitta);
							try
							{
								System.IO.File.Move(file, System.IO.Path.GetTempPath() + "\\" + Invoice.DashBoard.MainDll.FepTmpSubPathNotif + "\\" + dmodule.ConfigData.CodDitta + "\\" + System.IO.Path.GetFileName(file));
								if (xmlIndice)
								{
									System.IO.File.Move(file + ".index", System.IO.Path.GetTempPath() + "\\" + Invoice.DashBoard.MainDll.FepTmpSubPathNotif + "\\" + dmodule.ConfigData.CodDitta + "\\" + System.IO.Path.GetFileName(file) + ".index");
								}
							}
							catch (Exception ex4)
							{
								un_error = ex4.Message;
							}
						}
						catch (Exception ex4)
						{
							un_error = ex4.Message;
						}
						if (!String.IsNullOrEmpty(un_error))
						{
							imapServer.ImapDownlResults.XmlWithError++;

							imapServer.ImapDownlResults.XmlReadError.Add(new SolraLix.CXmlError(MailKit.UniqueId.Invalid, System.IO.Path.GetFileName(file), "Ricevuta da HUB", DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"), false, "Errore lettura xml : " + un_error, -1));
						}
						else
						{
							if (!xmlIndice)
							{
								// The file name is set only after a successful move, right before
								// the fresh index is serialized next to the notification.
								fileIndice.FileName = System.IO.Path.GetFileNameWithoutExtension(file);
								fileIndice.Serializza(System.IO.Path.GetTempPath() + "\\" + Invoice.DashBoard.MainDll.FepTmpSubPathNotif + "\\" + dmodule.ConfigData.CodDitta + "\\" + System.IO.Path.GetFileName(file) + ".index");
							}
							imapServer.ImapDownlResults.XmlTotalReaded += 1;
						}
					}
				}
			}
			fileIndice.Dispose();

			// 0 means the folder was processed, not that every file succeeded. Per-file failures
			// appear only in ImapDownlResults.XmlWithError and XmlReadError.
			return 0;
		}
		#endregion

		/// <summary>
		/// Returns true only when entryName, resolved against baseFolder, stays inside that folder.
		/// Any path error counts as outside.
		/// </summary>
		private static bool IsEntryInsideFolder(string baseFolder, string entryName)
		{
			try
			{
				// The separator is added after trimming, so the base ends in exactly one
				// separator. This keeps "C:\T\01" from accepting a target such as
				// "C:\T\01X\a.xml".
				string fullBase = System.IO.Path.GetFullPath(baseFolder).TrimEnd('\\', '/') + System.IO.Path.DirectorySeparatorChar;
				// GetFullPath collapses ".." segments, so "a\..\..\b.xml" under "C:\T\01\" becomes
				// "C:\T\b.xml". A rooted entryName replaces the base in Path.Combine and is tested
				// as it stands.
				string fullTarget = System.IO.Path.GetFullPath(System.IO.Path.Combine(fullBase, entryName));
				// The prefix test ignores case, so the same folder spelled in different case is
				// still accepted.
				return fullTarget.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase);
			}
			catch (Exception)
			{
				// Invalid characters or other path errors reject the entry rather than propagate.
				return false;
			}
		}

		/// <summary>
		/// Maps a configuration string to an SslProtocols value. protocol must not be null, because
		/// ToUpper is called on it directly.
		/// </summary>
		private System.Security.Authentication.SslProtocols SetProtocol(string protocol)
		{
			// Matching ignores case and surrounding spaces, so " tls12 " selects Tls12.
			switch (protocol.ToUpper().Trim())
			{
				case "DEFAULT": return System.Security.Authentication.SslProtocols.Default;
				case "NONE": return System.Security.Authentication.SslProtocols.None;
				case "SSL2": return System.Security.Authentication.SslProtocols.Ssl2;
				case "SSL3": return System.Security.Authentication.SslProtocols.Ssl3;
				case "TLS": return System.Security.Authentication.SslProtocols.Tls;
				case "TLS11": return System.Security.Authentication.SslProtocols.Tls11;
				case "TLS12": return System.Security.Authentication.SslProtocols.Tls12;
				// Any string not listed above, including an empty one, lands here.
				default: return System.Security.Authentication.SslProtocols.Ssl2;
			}
		}
	}
}
