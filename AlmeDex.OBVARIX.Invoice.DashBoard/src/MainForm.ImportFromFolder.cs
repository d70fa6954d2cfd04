/*
 * Imports files found in a folder into the invoicing database and records result items and
 * counters on imapServer's download results. For the esito_varhub type it reads a submission index
 * named in the parameter file, applies each delivery return code to the matching invoice header
 * and history row inside a transaction, then deletes the processed files. For other types it can
 * first split multi-body invoice lots into one file per body, then passes each .index/data pair to
 * MainDll as an XML parameter string. Pairs with a non-negative result are deleted; failed pairs
 * are deleted or, in hub mode, moved to restore_path\Rejected.
 */
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.Utilities;
using DevExpress.LookAndFeel;
using DevExpress.Pdf;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraPdfViewer;
using DevExpress.XtraPrinting;
using DevExpress.XtraSpreadsheet;
using MailKit;
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using static AlmeDex.OBVARIX.DashBoard.Common.Utility;
using Application = System.Windows.Forms.Application;
using ErrorItems = SolraLix.CXmlError;
using Sign = AlmeDex.OBVARIX.DashBoard.Common.CSignTools;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
	public partial class MainForm : RibbonForm
	{
		/// <summary>
		/// _insertDataFromDir
		/// </summary>
		private void _insertDataFromDir(string path, string tipo, string restore_path = "")
		{
			// path is the folder to scan, tipo picks the branch (esito_varhub, fattura or
			// notifica, each compared trimmed and lower-cased), and restore_path is read only in
			// hub mode, as the parent of the Rejected folder. Nothing is returned: every outcome
			// is reported through imapServer or imapServerNSO counters and the XmlReadError list.
			DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, string.Concat("Lettura ", tipo));
			Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] _insertDataFromDir - lettura " + tipo);
			// Declared once for the whole call and never reset per file, so a tipo other than
			// fattura or notifica sees the value left by the previous file, or 0 for the first.
			Int32 retval = 0;
			// errCount is passed by reference to ElaboraNotifica; maxErr remembers the highest
			// NotifProcErr reported so far, so each new processing failure adds exactly one result
			// item.
			Int32 errCount = 0, maxErr = 0;
			String filename = "";
			String data_ric = "";
			// Filled by ElaboraNotifica; its last entry supplies the error text for a newly
			// counted notification failure.
			List<AlmeDex.OBVARIX.DashBoard.Common.CNotificaReport> notErr = new List<AlmeDex.OBVARIX.DashBoard.Common.CNotificaReport>();
			// Reused for every index in the main loop: cleared, then replaced by the instance
			// Deserializza returns.
			CXmlIndexFile xmlFileInd = new CXmlIndexFile();

			// The Rejected folder receives failed pairs in hub mode. With the default empty
			// restore_path the path becomes \Rejected, the root of the current drive. A creation
			// failure is only logged; the later Move then fails and is logged too.
			if (dmodule.ConfigData.UseHUB() && !Directory.Exists(restore_path + "\\" + "Rejected"))
			{
				try
				{
					Directory.CreateDirectory(restore_path + "\\" + "Rejected");
				}
				catch (Exception exp)
				{
					DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in creazione cartella Rejected: " + exp.Message);
					Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] _insertDataFromDir - eccezione in creazione cartella Rejected: " + exp.Message);
				}
			}
			// Delivery results from the hub: one index file lists the result files to apply to
			// invoices already in the database.
			if (tipo.ToLower().Trim().Equals("esito_varhub"))
			{
				AlmeDex.OBVARIX.DashBoard.Common.CReportSubmissionIndexList RsiFile = new AlmeDex.OBVARIX.DashBoard.Common.CReportSubmissionIndexList();
				// The index file name comes from the "rsi" element of the parameter XML. When it
				// is absent the branch only logs and deletes nothing.
				if (File.Exists(path + "\\" + MainDll.paramXml.GetXmlElementValue("rsi")))
				{

					// Deserializza returns the loaded object, so the result must be assigned;
					// Isvalid then tells whether the load succeeded.
					RsiFile = RsiFile.Deserializza(path + "\\" + MainDll.paramXml.GetXmlElementValue("rsi"));
					if (RsiFile.Isvalid())
					{
						String nomefile = "";
						String numFatt = "";
						String datafatt = "";
						String statoFTP = "";
						String errDescFTP = "";
						String TimeRef = "";
						String statoFTPComp = "";
						String errDescFTPComp = "";
						String TimeRefComp = "";
						AlmeDex.OBVARIX.DashBoard.Common.XmlReaderClass xmlReader = new AlmeDex.OBVARIX.DashBoard.Common.XmlReaderClass();
						// Each listed entry names one result file, which may report several
						// invoice files, one per FileGroup.
						foreach (string nn in RsiFile.Filename)
						{
							try
							{
								// Reset per entry so a code, error text or time from the previous
								// entry cannot carry over into this one.
								nomefile = "";
								numFatt = "";
								datafatt = "";
								statoFTP = "";
								errDescFTP = "";
								TimeRef = "";
								statoFTPComp = "";
								errDescFTPComp = "";
								TimeRefComp = "";

								// The file on disk is the listed name with its last extension
								// removed; OpenFile returns 0 on success.
								if (xmlReader.OpenFile(path + "\\" + Path.GetFileNameWithoutExtension(nn)) == 0)
								{
									// The document-level return code, error and time become
									// defaults for groups that carry no return code of their own.
									statoFTPComp = xmlReader.GetNodeValue("VdV/MoreInfo/Result/ReturnCode", "", "").ToString().ToUpper().Trim();
									if (!string.IsNullOrEmpty(statoFTPComp))
									{
										// Convert.ToUInt32 throws on a non-numeric code; the
										// per-entry catch below logs it and counts the entry as an
										// error.
										if (Convert.ToUInt32(statoFTPComp) != 0)
										{
											errDescFTPComp = xmlReader.GetNodeValue("VdV/MoreInfo/Result/ReturnErr", "", "").ToString().Trim();
										}
										else
										{
											errDescFTPComp = "";
										}
										TimeRefComp = xmlReader.GetNodeValue("VdV/MoreInfo/Result/TimeReference/TimeInfo", "", "").ToString().Trim();
									}
									// Each FileGroup is one delivered file; counting happens
									// before any check, so groups that fail later are still
									// counted as read.
									XmlNodeList nl = xmlReader.GetNodesValue("FileGroup");
									foreach (XmlNode node in nl)
									{
										imapServer.ImapDownlResults.XmlTotalReaded++;
										nomefile = node.SelectSingleNode("File/Path").InnerText.ToUpper().Trim();
										// An empty per-group code inherits the document-level
										// values read above; otherwise the group's own error text
										// and time are used.
										statoFTP = node.SelectSingleNode("MoreInfo/Result/ReturnCode").InnerText.ToUpper().Trim();
										if (string.IsNullOrEmpty(statoFTP))
										{
											statoFTP = statoFTPComp;
											errDescFTP = errDescFTPComp;
											TimeRef = TimeRefComp;
										}
										else
										{
											if (Convert.ToUInt32(statoFTP) != 0)
											{
												errDescFTP = node.SelectSingleNode("MoreInfo/Result/ReturnErr").InnerText.Trim();
											}
											else
											{
												errDescFTP = "";
											}
											TimeRef = node.SelectSingleNode("MoreInfo/Result/TimeReference/TimeInfo").InnerText.Trim();
										}
										// A non-empty path is matched to an invoice; an empty path
										// is treated only as a possible batch-level failure (code
										// 99) below.
										if (!string.IsNullOrEmpty(nomefile))
										{
											// Looks up the header by file name without extension
											// among rows with STATO 'S'; single quotes are doubled
											// so the name stays inside the SQL literal. The name
											// was upper-cased above, so matching depends on the
											// column's collation.
											CDataCursor cur1 = dmodule.dbTableTestaXml.Select2("NOMEXML = '" + Path.GetFileNameWithoutExtension(nomefile).Replace("'", "''") + "' AND STATO = 'S'");
											if (!cur1.Eof)
											{
												// Several headers with the same name are only
												// logged; no counter or result item is added and no
												// status changes.
												if (cur1.retList.Count > 1)
												{
													DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Inserimento esito Var Hub : file duplicato " + System.IO.Path.GetFileNameWithoutExtension(nomefile));
													Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] _insertDataFromDir - inserimento esito Var Hub : file duplicato " + System.IO.Path.GetFileNameWithoutExtension(nomefile));
												}
												else
												{
													numFatt = cur1.GetCurrentItem().GetFieldValue("NUMFAT").ToString().Trim();
													// DATAFAT is read as yyyyMMdd and rearranged to
													// dd-MM-yyyy for the result text, using characters
													// 6-7, 4-5 and 0-3; a shorter value throws into the
													// per-entry catch.
													datafatt = cur1.GetCurrentItem().GetFieldValue("DATAFAT").ToString().Trim().Substring(6, 2) + "-" + cur1.GetCurrentItem().GetFieldValue("DATAFAT").ToString().Trim().Substring(4, 2) + "-" + cur1.GetCurrentItem().GetFieldValue("DATAFAT").ToString().Trim().Substring(0, 4);
													dmodule.dbTableRigheXml.ClearAllFieldsValue();
													IDbTransaction trans;
													// The transaction is opened on the row table's
													// connection but committed and rolled back through
													// the header table's connection object.
													trans = dmodule.dbTableRigheXml.dbConnection.StartTransaction();
													try
													{
													// Sets the delivery slot (StatoConsegna) of the
													// status string to KO for a non-zero code and to OK
													// for zero, leaving the other slots of the current
													// value as they are.
													string statofat = cur1.GetCurrentItem().GetFieldValue("STATOFAT").ToString();
													if (Convert.ToUInt32(statoFTP) != 0)
													{
														statofat = AlmeDex.OBVARIX.DashBoard.Common.InvoiceStatus.SetStatus(cur1.GetCurrentItem().GetFieldValue("STATOFAT").ToString().Trim(), AlmeDex.OBVARIX.DashBoard.Common.InvoiceStatus.ValoreStato.ConsegnaVarHubKO, AlmeDex.OBVARIX.DashBoard.Common.InvoiceStatus.StatoFatturaIndex.StatoConsegna);
													}
													else
													{
														statofat = AlmeDex.OBVARIX.DashBoard.Common.InvoiceStatus.SetStatus(cur1.GetCurrentItem().GetFieldValue("STATOFAT").ToString().Trim(), AlmeDex.OBVARIX.DashBoard.Common.InvoiceStatus.ValoreStato.ConsegnaVarHubOK, AlmeDex.OBVARIX.DashBoard.Common.InvoiceStatus.StatoFatturaIndex.StatoConsegna);
													}
													// The header status is rewritten only when its
													// current delivery slot is '4'; in every other case
													// the change is recorded only in the history row
													// below.
													if (AlmeDex.OBVARIX.DashBoard.Common.InvoiceStatus.GetStatus(cur1.GetCurrentItem().GetFieldValue("STATOFAT").ToString().Trim(), AlmeDex.OBVARIX.DashBoard.Common.InvoiceStatus.StatoFatturaIndex.StatoConsegna).Equals('4'))
													{
														dmodule.dbTableTestaXml.ClearAllFieldsValue();
														dmodule.dbTableTestaXml.SetFieldValue("STATOFAT", statofat);
														dmodule.dbTableTestaXml.Update("IDTESTATA = " + cur1.GetCurrentItem().GetFieldValue("IDTESTATA").ToString(), trans);
													}
													// Takes the next row id inside the same transaction,
													// so a rollback also discards it.
													double idRiga = dmodule.GetNumber(1, trans);
													dmodule.dbTableRigheXml.SetFieldValue("IDTESTATA", cur1.GetCurrentItem().GetFieldValue("IDTESTATA").ToString());
													dmodule.dbTableRigheXml.SetFieldValue("IDRIGA", idRiga);
													// STATOFAT keeps the status before this result and
													// STATOFAT2 the computed one, so the history row
													// shows the transition.
													dmodule.dbTableRigheXml.SetFieldValue("STATOFAT", cur1.GetCurrentItem().GetFieldValue("STATOFAT").ToString());
													dmodule.dbTableRigheXml.SetFieldValue("STATOFAT2", statofat);
													// The operation code is stored as two upper-case hex
													// digits of the enum value.
													dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)AlmeDex.OBVARIX.DashBoard.Common.Utility.enumOperazioniInvoices.EsitoVarHub).ToString("X2"));
													dmodule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
													dmodule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
													dmodule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
													dmodule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
													dmodule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
													// No file content is stored for this operation;
													// FILEXML gets a one-byte array.
													dmodule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);
													dmodule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
													// Zero means taken over by the hub, with its time
													// reference; any other code stores the code and its
													// error text.
													if (Convert.ToInt32(statoFTP) == 0)
													{
														dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Presa in consegna da Var Hub in data " + TimeRef);
													}
													else
													{
														dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Errore consegna a Var Hub " + statoFTP + " : " + errDescFTP);
													}
													dmodule.dbTableRigheXml.SetFieldValue("UTENTEOP", dmodule.ConfigData.User);
													dmodule.dbTableRigheXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
													dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
													}
													catch
													{
														// Any failure while filling the row rolls back and
														// rethrows, so the per-entry catch records it and
														// the result file is still deleted.
														dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref trans);
														throw;
													}
													// Insert returns 0 on success; only then is the
													// transaction committed and XmlElaborated
													// incremented.
													if (dmodule.dbTableRigheXml.Insert(trans) == 0)
													{
														DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Inserimento/aggiornamento dati eseguito correttamente");
														Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] _insertDataFromDir - inserimento/aggiornamento dati eseguito correttamente");
														dmodule.dbTableTestaXml.dbConnection.DoCommit(ref trans);
														// The item is marked successful only when the code
														// is 0; a KO delivery that was stored correctly is
														// still reported as a failed delivery.
														imapServer.ImapDownlResults.XmlReadError.Add(new ErrorItems(MailKit.UniqueId.Invalid, "Fat. " + numFatt + " del " + datafatt + " consegna a Var Hub", "Consegna a Var Hub", DateTime.Now.ToString("dd/MM/yyyy"), Convert.ToInt32(statoFTP) == 0 ? true : false, Convert.ToInt32(statoFTP) == 0 ? "" : errDescFTP));
														imapServer.ImapDownlResults.XmlElaborated++;
													}
													else
													{
														// On insert failure the header update, if any, is
														// rolled back too, and the SQL error text goes into
														// the result item.
														DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore inserimento/aggiornamento dati = " + dmodule.lastSqlError);
														Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] _insertDataFromDir - errore inserimento/aggiornamento dati = " + dmodule.lastSqlError);
														dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref trans);
														imapServer.ImapDownlResults.XmlWithError++;
														imapServer.ImapDownlResults.XmlReadError.Add(new ErrorItems(MailKit.UniqueId.Invalid, "Fat. " + numFatt + " del " + datafatt + " consegna a Var Hub", "Consegna a Var Hub", DateTime.Now.ToString("dd/MM/yyyy"), false, "Errore aggiornamento database : " + dmodule.lastSqlError));
													}
												}
											}
											else
											{
												// No header with STATO 'S' matches this file name,
												// so the result cannot be tied to an issued invoice.
												DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Inserimento esito Var Hub : riferimento fattura, file " + System.IO.Path.GetFileNameWithoutExtension(nomefile) + ", non trovato nell'elenco delle fatture emesse");
												Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] _insertDataFromDir - inserimento esito Var Hub : riferimento fattura, file " + System.IO.Path.GetFileNameWithoutExtension(nomefile) + ", non trovato nell'elenco delle fatture emesse");
												imapServer.ImapDownlResults.XmlWithError++;
												imapServer.ImapDownlResults.XmlReadError.Add(new ErrorItems(MailKit.UniqueId.Invalid, System.IO.Path.GetFileNameWithoutExtension(nomefile), "Consegna a Var Hub", DateTime.Now.ToString("dd/MM/yyyy"), false, System.IO.Path.GetFileNameWithoutExtension(nomefile) + ", non trovato nell'elenco delle fatture emesse"));
											}
										}
										else if (Convert.ToUInt32(statoFTP) == 99)
										{
											// Characters 24 to 31 of the listed entry name are
											// read as yyyyMMdd and reformatted to dd/MM/yyyy; the
											// name must hold at least 32 characters, or the catch
											// below takes over.
											string dt = System.IO.Path.GetFileName(nn).Substring(24, 8);
											dt = dt.Substring(6, 2) + "/" + dt.Substring(4, 2) + "/" + dt.Substring(0, 4);
											imapServer.ImapDownlResults.XmlWithError++;
											imapServer.ImapDownlResults.XmlReadError.Add(new ErrorItems(MailKit.UniqueId.Invalid, "repot_submission_index", "Spedizione a Var Hub", dt, false, errDescFTP));
										}
									}
								}
								else
								{
									// OpenFile failed for this entry; the item name is the
									// nomefile reset above for this entry.
									DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Inserimento esito Var Hub errore lettura file indice (rsi)");
									Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] _insertDataFromDir - inserimento esito Var Hub errore lettura file indice (rsi)");
									imapServer.ImapDownlResults.XmlWithError++;
									imapServer.ImapDownlResults.XmlReadError.Add(new ErrorItems(MailKit.UniqueId.Invalid, Path.GetFileNameWithoutExtension(nomefile), "Consegna a Var Hub", DateTime.Now.ToString("dd/MM/yyyy"), false, "errore lettura file indice (rsi)"));
								}
							}
							catch (Exception exp1)
							{
								// Catches every failure inside one entry, including conversion
								// errors and rethrown database errors, so the remaining entries
								// are still processed.
								DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore spostando il file " + filename + ". " + exp1.Message);
								Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - _insertDataFromDir : errore spostando il file " + filename + ". " + exp1.Message);
								imapServer.ImapDownlResults.XmlWithError++;
								imapServer.ImapDownlResults.XmlReadError.Add(new ErrorItems(MailKit.UniqueId.Invalid, Path.GetFileNameWithoutExtension(nomefile), "Consegna a Var Hub", DateTime.Now.ToString("dd/MM/yyyy"), false, "errore gestione notifica : " + exp1.Message));
							}
							try
							{
								// Each result file is deleted after handling whether it succeeded
								// or not; a failed delete is only logged.
								File.Delete(path + "\\" + Path.GetFileNameWithoutExtension(nn));
								DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Cancellazione del file = " + Path.GetFileNameWithoutExtension(nn) + " eseguita");
								Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - _insertDataFromDir : cancellazione del file = " + Path.GetFileNameWithoutExtension(nn) + " eseguita");
							}
							catch (Exception exp1)
							{
								DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore in fase di cancellazione del file = " + Path.GetFileNameWithoutExtension(nn) + " = " + exp1.Message);
								Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - _insertDataFromDir : errore in fase di cancellazione del file = " + Path.GetFileNameWithoutExtension(nn) + " = " + exp1.Message);
							}
						}
					}
					else
					{
						// An index that does not deserialize yields a single result item and no
						// per-entry processing.
						DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore lettura file indice submission report = " + RsiFile.GetlastError());
						Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - _insertDataFromDir : errore lettura file indice submission report = " + RsiFile.GetlastError());
						imapServer.ImapDownlResults.XmlReadError.Add(new ErrorItems(MailKit.UniqueId.Invalid, MainDll.paramXml.GetXmlElementValue("rsi"), "", DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"), false, "Errore lettura report = " + RsiFile.GetlastError()));
					}
					try
					{
						// The index itself is deleted whether or not it was valid, so a run never
						// handles the same index twice.
						File.Delete(path + "\\" + MainDll.paramXml.GetXmlElementValue("rsi"));
						DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Cancellazione del file = " + MainDll.paramXml.GetXmlElementValue("rsi") + " eseguita");
						Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - _insertDataFromDir : cancellazione del file = " + MainDll.paramXml.GetXmlElementValue("rsi") + " eseguita");
					}
					catch (Exception exp1)
					{
						DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore in fase di cancellazione del file = " + MainDll.paramXml.GetXmlElementValue("rsi") + " = " + exp1.Message);
						Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - _insertDataFromDir : errore in fase di cancellazione del file = " + MainDll.paramXml.GetXmlElementValue("rsi") + " = " + exp1.Message);
					}
				}
				else
				{
					// A missing index is only logged; no result item is added.
					DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "File indice = " + MainDll.paramXml.GetXmlElementValue("rsi") + " non trovato, nessuna notifica da VH da gestire");
					Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - _insertDataFromDir : file indice = " + MainDll.paramXml.GetXmlElementValue("rsi") + " non trovato, nessuna notifica da VH da gestire");
				}
			}
			else
			{
			// Receives the encoding reported by the signature helpers during the split pass, then,
			// in the main loop, a tag naming the MainDll call that produced retval.
			String enc = "";
			// Generic hub mode: before importing, each lot holding more than one
			// FatturaElettronicaBody is split into one file and index per body.
			if (dmodule.ConfigData.UseGenericHUB)
			{
				// Only the top level of path is scanned; each index names its data file by
				// dropping ".index".
				String[] indFlist = System.IO.Directory.GetFiles(path, "*.index", System.IO.SearchOption.TopDirectoryOnly);
				DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Trovati " + indFlist.Length.ToString() + " files (ciclo hub generico test lotti)");
				CXmlIndexFile ind = new CXmlIndexFile();
				foreach (String tmp in indFlist)
				{
					// Deserializza returns a new instance, which replaces the cleared one.
					ind.Clear();
					ind = ind.Deserializza(tmp);
					if (ind.IsValid())
					{
						// fn is the data file name, for example X.xml or X.xml.p7m.
						String fn = Path.GetFileNameWithoutExtension(tmp);
						MemoryStream mstr = new MemoryStream();
						Byte[] bBuf = new Byte[0];
						// Signed files are unwrapped to their XML text before the bodies are
						// counted.
						if (Path.GetExtension(Path.GetFileName(fn)).ToLower().Equals(".p7m"))
						{
							string cstr = "";
							{
								int ret = 0;
								// A return value of 0 means the XML text and its declared encoding
								// were extracted; any other value is logged and leaves bBuf empty,
								// so no split happens.
								if ((ret = Sign.GetXmlContent(path + "\\" + System.IO.Path.GetFileName(fn), out cstr, out enc)) == 0)
								{
									// The text is turned back into bytes with the declared
									// encoding, UTF-8 when none or UTF-8 is declared, so the bytes
									// match the document's own declaration.
									if (!string.IsNullOrEmpty(enc) && !enc.Equals("UTF-8"))
									{
										bBuf = Encoding.GetEncoding(enc).GetBytes(cstr);
									}
									else
									{
										bBuf = Encoding.UTF8.GetBytes(cstr);
									}
								}
								else
								{
									DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore decodifica file : " + ret.ToString());
								}
							}
						}
						else
						{
							// Unsigned files are read directly as bytes, with the encoding
							// returned through enc.
							bBuf = Sign.GetXmlFileByteByEncoding(path + "\\" + System.IO.Path.GetFileName(fn), out enc);
						}
						mstr = new MemoryStream(bBuf);
						AlmeDex.OBVARIX.DashBoard.Common.XmlReaderClass xmlreader = new AlmeDex.OBVARIX.DashBoard.Common.XmlReaderClass();
						XmlNodeList nl = null;
						// A non-zero OpenFile result leaves nl null and the lot is imported
						// unsplit.
						if (xmlreader.OpenFile(mstr) != 0)
						{
							mstr.Close();
							mstr.Dispose();
						}
						else
						{
							nl = xmlreader.GetNodesValue("FatturaElettronicaBody");
						}
						mstr.Close();
						mstr.Dispose();
						String fpa = "";
						// A single body needs no splitting; the lot goes through the main loop as
						// it is.
						if ((nl != null) && (nl.Count > 1))
						{
							int i = 1;
							string ext = "xml";
							string fnameRicor = "";
							// "_MT_001" is appended before splitting so curr always has at least
							// two parts; for ABC_123.xml the parts are ABC, 123, MT, 001, giving
							// ABC_123_MT_001.xml.
							string[] curr = (Path.GetFileNameWithoutExtension(fn) + "_MT_001").Split(new char[]{'_'});
							// Companion file looked up in the temp notification folder for this
							// company code; it is split alongside the lot when present.
							String fnameAtt = Path.GetTempPath() + "\\" + MainDll.FepTmpSubPathNotif + "\\" + dmodule.ConfigData.CodDitta + "\\" + curr[0] + "_" + curr[1] + "_MT_001.xml";
							// Parts are numbered from 1 to the body count; body i is nl[i-1].
							for (; i <= nl.Count; i++)
							{
								// Drops the character just before the first underscore and inserts
								// L plus a four-digit part number: ABC_123.xml becomes
								// ABL0001_123.xml for part 1. The name needs an underscore after
								// its first character, or Substring throws.
								fpa = path + "\\" + System.IO.Path.GetFileName(fn).Substring(0,System.IO.Path.GetFileName(fn).IndexOf("_") - 1) + "L" + i.ToString().PadLeft(4, '0') + System.IO.Path.GetFileName(fn).Substring(System.IO.Path.GetFileName(fn).IndexOf("_"), System.IO.Path.GetFileName(fn).Length - System.IO.Path.GetFileName(fn).IndexOf("_"));
								// Part 1 is a byte copy of the original file, so a signed lot
								// keeps its signature there; ext records whether the lot was p7m
								// or xml.
								if (i == 1)
								{
									ext = fn.Trim().ToLower().EndsWith("p7m") ? "p7m" : "xml";
									System.IO.File.Copy(path + "\\" + fn, fpa);
								}
								else
								{
									// Later parts of a signed lot are saved without the .p7m
									// extension because they hold the unwrapped XML.
									if (fpa.ToLower().Trim().EndsWith(".p7m"))
									{
										fpa = Path.GetDirectoryName(fpa) + "\\" + Path.GetFileNameWithoutExtension(fpa);
									}
									// Each later part holds the whole decoded document, not one
									// body; PosXml in its index tells the importer which body to
									// use.
									System.IO.File.WriteAllBytes(fpa, bBuf);
								}
								// File.Copy is called without overwrite, so a part name that
								// already exists throws out of the method.
								System.IO.File.Copy(path + "\\" + fn + ".index", fpa + ".index");
								CXmlIndexFile indice = new CXmlIndexFile();
								indice = indice.Deserializza(fpa + ".index");
								// The copied index gets the number, date and type of body i; if it
								// does not deserialize it is left as a plain copy.
								if (indice.IsValid())
								{
									indice.InvoiceNumber = nl[i-1].SelectSingleNode("DatiGenerali/DatiGeneraliDocumento/Numero").InnerText.Trim();
									indice.InvoiceDate = nl[i-1].SelectSingleNode("DatiGenerali/DatiGeneraliDocumento/Data").InnerText.Trim();
									indice.DocumentType = nl[i-1].SelectSingleNode("DatiGenerali/DatiGeneraliDocumento/TipoDocumento").InnerText.Trim();
									indice.PosXml = i;
									// For a signed lot both extensions are removed, so X.xml.p7m
									// and X.xml give the same lot name X.
									indice.LottoFileName = ext == "p7m" ? Path.GetFileNameWithoutExtension(Path.GetFileNameWithoutExtension(fn)) : Path.GetFileNameWithoutExtension(fn);
									indice.Ext = ext;
									indice.Serializza(fpa + ".index");
								}
								indice.Dispose();
								// The companion file is split with the same L-number renaming and
								// its index gets the same body data and position, without lot name
								// or extension.
								if (System.IO.File.Exists(fnameAtt))
								{
									fnameRicor = Path.GetDirectoryName(fnameAtt) + "\\" + Path.GetFileName(fnameAtt).Substring(0,System.IO.Path.GetFileName(fnameAtt).IndexOf("_") - 1) + "L" + i.ToString().PadLeft(4, '0') + Path.GetFileName(fnameAtt).Substring(System.IO.Path.GetFileName(fnameAtt).IndexOf("_"), Path.GetFileName(fnameAtt).Length - Path.GetFileName(fnameAtt).IndexOf("_"));
									System.IO.File.Copy(fnameAtt, fnameRicor);
									System.IO.File.Copy(fnameAtt + ".index", fnameRicor + ".index");
									CXmlIndexFile indice1 = new CXmlIndexFile();
									indice1 = indice1.Deserializza(fnameRicor + ".index");
									if (indice1.IsValid())
									{
										indice1.InvoiceNumber = nl[i -1].SelectSingleNode("DatiGenerali/DatiGeneraliDocumento/Numero").InnerText.Trim();
										indice1.InvoiceDate = nl[i -1].SelectSingleNode("DatiGenerali/DatiGeneraliDocumento/Data").InnerText.Trim();
										indice1.DocumentType = nl[i -1].SelectSingleNode("DatiGenerali/DatiGeneraliDocumento/TipoDocumento").InnerText.Trim();
										indice1.PosXml = i;
										indice1.Serializza(fnameRicor + ".index");
									}
									indice1.Dispose();
								}
							}

							// Originals and the companion are removed only for plain XML lots; for
							// signed lots they stay in the folder next to their parts.
							if (ext == "xml")
							{
								System.IO.File.Delete(fnameAtt);
								System.IO.File.Delete(fnameAtt + ".index");
								System.IO.File.Delete(path + "\\" + fn);
								System.IO.File.Delete(path + "\\" + fn + ".index");
							}
						}
					}
				}
				ind.Dispose();
			}
			// Counters and the error list are reset before the import loop; enc is reused from
			// here on as a call tag.
			errCount = 0;
			maxErr = 0;
			notErr.Clear();
			enc = "";
			// Listed after the split pass, so part files and their indexes created above are
			// included.
			String[] fList = System.IO.Directory.GetFiles(path, "*.index", System.IO.SearchOption.TopDirectoryOnly);
			DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Trovati " + fList.Length.ToString() + " files");
			Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] _insertDataFromDir - trovati " + fList.Length.ToString() + " files");
			// Counts files between message pumps; see the DoEvents step at the end of the loop.
			int r = 0;
			foreach (String tmp in fList)
			{
				DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Trovato indice = " + System.IO.Path.GetFileName(tmp));
				Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] _insertDataFromDir - trovato indice = " + System.IO.Path.GetFileName(tmp));
				// The data file sits next to its index, with the same name minus ".index".
				filename = Path.GetDirectoryName(tmp) + "\\" + Path.GetFileNameWithoutExtension(tmp);
				// An index whose data file is missing is left in place with no result item.
				if (System.IO.File.Exists(filename))
				{
					DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Elaborazione file = " + System.IO.Path.GetFileName(filename));
					Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] _insertDataFromDir - Elaborazione file = " + System.IO.Path.GetFileName(filename));
					xmlFileInd.Clear();
					xmlFileInd = xmlFileInd.Deserializza(tmp);
					// An invalid index is reported and skipped; continue also skips the counter
					// step, and both files stay in the folder.
					if (!xmlFileInd.IsValid())
					{
						DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore lettura file indice : " + xmlFileInd.GetErrorMsg());
						Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] _insertDataFromDir - Errore lettura file indice : " + xmlFileInd.GetErrorMsg());
						imapServer.ImapDownlResults.XmlReadError.Add(new ErrorItems(MailKit.UniqueId.Invalid, Path.GetFileName(tmp), "", DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"), false, xmlFileInd.GetErrorMsg()));
						continue;
					}
					// Invoices: NSO orders are recognised by file name and go to a separate entry
					// point and counters.
					if (tipo.ToLower().Trim().Equals("fattura"))
					{
						// Dashes are removed so both dates reach MainDll as yyyyMMdd, and data_ric
						// below can slice them.
						if (xmlFileInd.MailReceivedDate.Contains("-"))
							xmlFileInd.MailReceivedDate = xmlFileInd.MailReceivedDate.Replace("-", "");
						if (xmlFileInd.InvoiceDate.Contains("-"))
							xmlFileInd.InvoiceDate = xmlFileInd.InvoiceDate.Replace("-", "");
						// Indexes without a body position (0 or less) are treated as position 1,
						// the first body.
						int posXml = xmlFileInd.PosXml >= 1 ? xmlFileInd.PosXml : 1;
						if (regex_NSO_piva.Match(System.IO.Path.GetFileName(filename)).Success ||
							regex_NSO_piva_P7M.Match(System.IO.Path.GetFileName(filename)).Success ||
							regex_NSO_cf.Match(System.IO.Path.GetFileName(filename)).Success ||
							regex_NSO_cf_P7M.Match(System.IO.Path.GetFileName(filename)).Success)
						{
							// NSO orders are counted on imapServerNSO, not on imapServer.
							imapServerNSO.ImapDownlResults.InvoiceTot++;
							// Only FILE and INUM are wrapped in CDATA; the other values are
							// concatenated as they are. The hub variant fixes POSXML at 1 and
							// carries the hub id and protocol, while the other variant carries the
							// real position and lot name.
							String param = dmodule.ConfigData.UseHUB() ?
											"<PARAM>" + @"<FILE><![CDATA[" + filename + @"]]></FILE>" +
											"<STATUS>00000000</STATUS>" +
											"<DTRIC>" + xmlFileInd.MailReceivedDate + "</DTRIC>" +
											"<INUM><![CDATA[" + xmlFileInd.InvoiceNumber + @"]]></INUM>" +
											"<IDATE>" + xmlFileInd.InvoiceDate + "</IDATE>" +
											"<ITYPE>" + xmlFileInd.DocumentType + "</ITYPE>" +
											"<POSXML>1</POSXML>" +
											"<IDHUB>" + xmlFileInd.IdHub + "</IDHUB>" +
											"<PROTHUB>" + xmlFileInd.ProtocolloHub + "</PROTHUB>" + 											
											"</PARAM>"
											:
											"<PARAM>" + @"<FILE><![CDATA[" + filename + @"]]></FILE>" +
											"<TNUM></TNUM>" +
											"<NUM></NUM>" +
											"<REG></REG>" +
											"<TIPO>A</TIPO>" +
											"<STATUS>00000000</STATUS>" +
											"<DTRIC>" + xmlFileInd.MailReceivedDate + "</DTRIC>" +
											"<INUM><![CDATA[" + xmlFileInd.InvoiceNumber + @"]]></INUM>" +
											"<IDATE>" + xmlFileInd.InvoiceDate + "</IDATE>" +
											"<ITYPE>" + xmlFileInd.DocumentType + "</ITYPE>" +
											"<POSXML>" + posXml.ToString() + "</POSXML>" +
											"<LOTFILE>" + xmlFileInd.LottoFileName + "</LOTFILE>" + 											
											"</PARAM>";
							// The tag tells the reporting step below which message table
							// GetErrorMsgByCode should use for retval.
							enc = "setnsoordertodb";
							// 0 means success; the sign of retval later decides whether the files
							// are deleted or rejected.
							retval = MainDll.SetNSOorderToDB(param, true);
							if (retval == 0)
							{
								imapServerNSO.ImapDownlResults.InvoiceOK++;
							}
							DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "SetNSOorderToDB->retval = " + retval.ToString());
						}
						else
						{
							imapServer.ImapDownlResults.InvoiceTot++;
							// Both arms of this conditional build the same tag sequence, so UseHUB
							// does not change this request.
							String param = dmodule.ConfigData.UseHUB() ?
											"<PARAM>" + @"<FILE><![CDATA[" + filename + @"]]></FILE>" +
											"<FNAME>" + xmlFileInd.FileName + "</FNAME>" +
											"<TNUM></TNUM>" +
											"<NUM></NUM>" +
											"<REG></REG>" +
											"<TIPO>A</TIPO>" +
											"<STATUS>00000000</STATUS>" +
											"<DTRIC>" + xmlFileInd.MailReceivedDate + "</DTRIC>" +
											"<INUM><![CDATA[" + xmlFileInd.InvoiceNumber + @"]]></INUM>" +
											"<IDATE>" + xmlFileInd.InvoiceDate + "</IDATE>" +
											"<ITYPE>" + xmlFileInd.DocumentType + "</ITYPE>" +
											"<POSXML>" + posXml.ToString() + "</POSXML>" +
											"<LOTFILE>" + xmlFileInd.LottoFileName + "</LOTFILE>" +											
											"<EXT>" + xmlFileInd.Ext + "</EXT>" +
											"</PARAM>"
											:
											"<PARAM>" + @"<FILE><![CDATA[" + filename + @"]]></FILE>" +
											"<FNAME>" + xmlFileInd.FileName + "</FNAME>" +
											"<TNUM></TNUM>" +
											"<NUM></NUM>" +
											"<REG></REG>" +
											"<TIPO>A</TIPO>" +
											"<STATUS>00000000</STATUS>" +
											"<DTRIC>" + xmlFileInd.MailReceivedDate + "</DTRIC>" +
											"<INUM><![CDATA[" + xmlFileInd.InvoiceNumber + @"]]></INUM>" +
											"<IDATE>" + xmlFileInd.InvoiceDate + "</IDATE>" +
											"<ITYPE>" + xmlFileInd.DocumentType + "</ITYPE>" +
											"<POSXML>" + posXml.ToString() + "</POSXML>" +
											"<LOTFILE>" + xmlFileInd.LottoFileName + "</LOTFILE>" +
											"<EXT>" + xmlFileInd.Ext + "</EXT>" +
											"</PARAM>";
							DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "SetInvoiceToDB->parm = " + param);
							Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] _insertDataFromDir - SetInvoiceToDB->parm = " + param);
							enc = "setinvoicetodb";

							// 0 counts as a successful invoice; positive and negative values are
							// both reported as errors below.
							retval = MainDll.SetInvoiceToDB(param, true);
							if (retval == 0)
							{
								imapServer.ImapDownlResults.InvoiceOK++;
							}
							DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "SetInvoiceToDB->retval = " + retval.ToString());
							Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] _insertDataFromDir - SetInvoiceToDB->retval = " + retval.ToString());
						}
					}
					else if (tipo.ToLower().Trim().Equals("notifica"))
					{
						// Notifications: the same date normalisation, then NSO notifications are
						// sent to the metadata entry point.
						if (xmlFileInd.MailReceivedDate.Contains("-"))
							xmlFileInd.MailReceivedDate = xmlFileInd.MailReceivedDate.Replace("-", "");
						if (xmlFileInd.InvoiceDate.Contains("-"))
							xmlFileInd.InvoiceDate = xmlFileInd.InvoiceDate.Replace("-", "");
						if (regex_NSO_notif.Match(System.IO.Path.GetFileName(filename)).Success ||
							regex_NSO_notif2.Match(System.IO.Path.GetFileName(filename)).Success)
						{
							// Unlike NSO orders, NSO notifications are counted on imapServer.
							imapServer.ImapDownlResults.NotifTot++;
							// Only the hub variant passes invoice data, fiscal id and hub id; the
							// other variant sends those tags empty.
							String param = dmodule.ConfigData.UseHUB() ?
											"<PARAM><DATE>" + xmlFileInd.MailReceivedDate + "</DATE>" +
											@"<FILE><![CDATA[" + filename + @"]]></FILE>" +
											"<INUM><![CDATA[" + xmlFileInd.InvoiceNumber + @"]]></INUM>" +
											"<IDATE>" + xmlFileInd.InvoiceDate + "</IDATE>" +
											"<ITYPE>" + xmlFileInd.DocumentType + "</ITYPE>" +
											"<IFISID>" + xmlFileInd.InvoiceFiscalId + "</IFISID>" +
											"<IIDHUB>" + xmlFileInd.IdHub + "</IIDHUB>" +
											"</PARAM>"
											:
											"<PARAM><DATE>" + xmlFileInd.MailReceivedDate + "</DATE>" +
											@"<FILE><![CDATA[" + filename + @"]]></FILE>" +
											"<INUM></INUM>" +
											"<IDATE></IDATE>" +
											"<ITYPE></ITYPE>" +
											"<IFISID></IFISID>" +
											"</PARAM>"
											;
							DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "InsertNotificationToDB->parm = " + param);
							enc = "insertnsometadatatodb";
							retval = MainDll.InsertNSOmetadataToDB(param);
							if (retval == 0)
							{
								imapServer.ImapDownlResults.NotifOK++;
							}
							DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "InsertNSOmetadataToDB->retval = " + retval.ToString());
						}
						else
						{
							imapServer.ImapDownlResults.NotifTot++;
							// Regular notifications also pass the original file name and extension
							// in both variants.
							String param = dmodule.ConfigData.UseHUB() ?
											"<PARAM><DATE>" + xmlFileInd.MailReceivedDate + "</DATE>" +
											@"<FILE><![CDATA[" + filename + @"]]></FILE>" +
											"<FNAME>" + xmlFileInd.FileName + "</FNAME>" +
											"<INUM><![CDATA[" + xmlFileInd.InvoiceNumber + @"]]></INUM>" +
											"<IDATE>" + xmlFileInd.InvoiceDate + "</IDATE>" +
											"<ITYPE>" + xmlFileInd.DocumentType + "</ITYPE>" +
											"<IFISID>" + xmlFileInd.InvoiceFiscalId + "</IFISID>" +
											"<IIDHUB>" + xmlFileInd.IdHub + "</IIDHUB>" +
											"<EXT>" + xmlFileInd.Ext + "</EXT>" +
											"</PARAM>"
											:
											"<PARAM><DATE>" + xmlFileInd.MailReceivedDate + "</DATE>" +
											@"<FILE><![CDATA[" + filename + @"]]></FILE>" +
											"<FNAME>" + xmlFileInd.FileName + "</FNAME>" +
											"<INUM></INUM>" +
											"<IDATE></IDATE>" +
											"<ITYPE></ITYPE>" +
											"<IFISID></IFISID>" +
											"<EXT>" + xmlFileInd.Ext + "</EXT>" +
											"</PARAM>"
											;
							DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "InsertNotificationToDB->parm = " + param);
							Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] _insertDataFromDir - InsertNotificationToDB->parm = " + param);
							enc = "insertnotificationtodb";
							retval = MainDll.InsertNotificationToDB(param);
							if (retval == 0)
							{
								imapServer.ImapDownlResults.NotifOK++;
								// After a notification is stored, it can be processed at once by
								// finding its NOTEXML row by file name.
								if (dmodule.ConfigData.EnableProcessesNotif)
								{
									CDataCursor cur2 = null;
									// Adds a case-sensitive comparison on SQL Server, MySQL or
									// MariaDB when the database collation is case-insensitive (its
									// name contains "ci").
									if (MainDllUtl.dataModule.ConfigData.ForcedCSinSelect)
									{
										if (
											MainDllUtl.dataModule.dbTableNoteXml.dbConnection.DBMS.ToLower().Contains("sql server") ||
											MainDllUtl.dataModule.dbTableNoteXml.dbConnection.DBMS.ToLower().Contains("mysql") ||
											MainDllUtl.dataModule.dbTableNoteXml.dbConnection.DBMS.ToLower().Contains("mariadb")
										   )
										{
											if (MainDllUtl.dataModule.dbTableNoteXml.dbConnection.DBInfo.CollateSeq.ToLower().Contains("ci"))
											{
												if (
													MainDllUtl.dataModule.dbTableNoteXml.dbConnection.DBMS.ToLower().Contains("sql server")
												   )
												{
													DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Database SQL Server CI");
													DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "NOMEXML = '" + Path.GetFileNameWithoutExtension(filename) + "' COLLATE " + MainDllUtl.dataModule.dbTableNoteXml.dbConnection.DBInfo.CollateSeq.ToLower().Replace("ci", "cs") + " AND STATO = 'S'");
													// SQL Server: every "ci" in the lower-cased
													// collation name becomes "cs", so
													// latin1_general_ci_as becomes latin1_general_cs_as.
													cur2 = MainDllUtl.dataModule.dbTableNoteXml.Select2("NOMEXML = '" + Path.GetFileNameWithoutExtension(filename).Replace("'", "''") + "' COLLATE " + MainDllUtl.dataModule.dbTableNoteXml.dbConnection.DBInfo.CollateSeq.ToLower().Replace("ci", "cs") + " AND STATO = 'S'");
												}
												else
												{
													DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Database MySql/MariaDB CI");
													DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "NOMEXML COLLATE '" + (MainDllUtl.dataModule.dbTableNoteXml.dbConnection.DBInfo.CollateSeq.ToLower().Contains("utf") ? "utf8_nopad_bin" : "latin1_general_cs") + "'= '" + Path.GetFileNameWithoutExtension(filename) + "' AND STATO = 'S'");
													// MySQL/MariaDB: a binary UTF-8 collation is used
													// when the collation name contains "utf", otherwise
													// latin1_general_cs.
													cur2 = MainDllUtl.dataModule.dbTableNoteXml.Select2("NOMEXML COLLATE '" + (MainDllUtl.dataModule.dbTableNoteXml.dbConnection.DBInfo.CollateSeq.ToLower().Contains("utf") ? "utf8_nopad_bin" : "latin1_general_cs") + "'= '" + Path.GetFileNameWithoutExtension(filename).Replace("'", "''") + "' AND STATO = 'S'");
												}
											}
										}
									}
									// Reached when no case-sensitive query was built; the plain
									// comparison then follows the database collation.
									if (cur2 == null)
									{
										DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "SELECT * FROM NOTEXML WHERE NOMEXML = '" + Path.GetFileNameWithoutExtension(filename) + "' AND STATO = 'S'");
										Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - InsertNotificationToDB - sql : SELECT * FROM NOTEXML WHERE NOMEXML = '" + Path.GetFileNameWithoutExtension(filename) + "' AND STATO = 'S'");
										cur2 = MainDllUtl.dataModule.dbTableNoteXml.Select2("NOMEXML = '" + Path.GetFileNameWithoutExtension(filename).Replace("'", "''") + "' AND STATO = 'S'");
									}
									// Only the first matching notification row is processed.
									if (!cur2.Eof)
									{
										// ElaboraNotifica updates errCount, NotifProcErr and
										// notErr through its ref arguments.
										ElaboraNotifica(cur2.GetCurrentItem().GetFieldValue("IDNOTIF").ToString().Trim(), cur2.GetCurrentItem().GetFieldValue("DATANOTIF").ToString().Trim(), cur2.GetCurrentItem().GetFieldValue("TIPONOTIF").ToString().Trim(), ref errCount, ref imapServer.ImapDownlResults.NotifProcErr, ref notErr);
										// Adds a result item only when NotifProcErr has grown:
										// from 0 to 1 adds one item and sets maxErr to 1; a later
										// success keeps it at 1 and adds nothing.
										if (imapServer.ImapDownlResults.NotifProcErr > maxErr)
										{
											maxErr = imapServer.ImapDownlResults.NotifProcErr;
											imapServer.ImapDownlResults.XmlReadError.Add(new ErrorItems(MailKit.UniqueId.Invalid, Path.GetFileNameWithoutExtension(filename), cur2.GetCurrentItem().GetFieldValue("TIPONOTIF").ToString().Trim(), cur2.GetCurrentItem().GetFieldValue("DATANOTIF").ToString().Trim(), false, notErr[notErr.Count - 1].Errore));
										}
									}
								}
							}
							DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "InsertNotificationToDB->retval = " + retval.ToString());
							Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] _insertDataFromDir - InsertNotificationToDB->retval = " + retval.ToString());
						}
					}

					// Zero and positive results both count as handled: XmlTotalReaded is
					// incremented and the pair is deleted, index first.
					if (retval >= 0)
					{
						imapServer.ImapDownlResults.XmlTotalReaded++;
						try
						{
							File.Delete(tmp);
							DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "File " + tmp + " cancellato");
							Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] _insertDataFromDir - file " + tmp + " cancellato");
							//cancellazione file xml
							File.Delete(filename);
							DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "File " + filename + " cancellato");
							Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] _insertDataFromDir - file " + filename + " cancellato");
						}
						catch (Exception exp)
						{
							DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore cancellazione file : " + exp.Message);
							Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] _insertDataFromDir - errore cancellazione file : " + exp.Message);
						}
					}
					else
					{
						// Negative results outside hub mode are deleted just like successes.
						if (!dmodule.ConfigData.UseHUB())
						{
							try
							{
								File.Delete(tmp);
								File.Delete(filename);
							}
							catch (Exception exp)
							{
								DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore cancellazione file : " + exp.Message);
								Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] _insertDataFromDir - errore cancellazione file : " + exp.Message);
							}
						}
						else
						{
							try
							{
								// In hub mode the pair is moved into Rejected; same-named files
								// there are deleted first because File.Move throws on an existing
								// target.
								if (File.Exists(restore_path + "\\Rejected\\" + System.IO.Path.GetFileName(filename)))
								{
									File.Delete(restore_path + "\\Rejected\\" + System.IO.Path.GetFileName(filename));
								}
								if (File.Exists(restore_path + "\\Rejected\\" + System.IO.Path.GetFileName(tmp)))
								{
									File.Delete(restore_path + "\\Rejected\\" + System.IO.Path.GetFileName(tmp));
								}
								File.Move(filename, restore_path + "\\Rejected\\" + System.IO.Path.GetFileName(filename));
								File.Move(tmp, restore_path + "\\Rejected\\" + System.IO.Path.GetFileName(tmp));
							}
							catch (Exception exp)
							{
								DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore ripristino file : " + exp.Message);
								Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] _insertDataFromDir - errore ripristino file : " + exp.Message);
							}
						}
					}
					// The receive date for the result item is rebuilt as dd/MM/yyyy from yyyyMMdd,
					// or today when empty.
					DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Lettura data ricezione");
					Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] _insertDataFromDir - Lettura data ricezione");
					if (String.IsNullOrEmpty(xmlFileInd.MailReceivedDate))
					{
						data_ric = DateTime.Now.ToString("dd/MM/yyyy");;
					}
					else
					{
						// Requires at least 8 characters; an index with a dashed date of another
						// tipo keeps its dashes here, since only fattura and notifica remove them.
						data_ric = (string.IsNullOrEmpty(xmlFileInd.MailReceivedDate.Trim()) ? DateTime.Now.ToString("dd/MM/yyyy") : (xmlFileInd.MailReceivedDate.Substring(6, 2) + "/" + xmlFileInd.MailReceivedDate.Substring(4, 2) + "/" + xmlFileInd.MailReceivedDate.Substring(0, 4)));
					}
					DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Data ric : " + data_ric);
					Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] _insertDataFromDir - Data ric : " + data_ric);
					// NSO calls get their own texts; enc is not reset per file, so for other tipo
					// values it keeps the tag of the previous file.
					if (enc.Equals("setnsoordertodb") || enc.Equals("insertnsometadatatodb"))
					{
						// A positive NSO result is reported as an inserted order with a message,
						// still flagged as not successful.
						if (retval > 0)
						{
							imapServer.ImapDownlResults.XmlReadError.Add(new ErrorItems(xmlFileInd.Uid, filename, xmlFileInd.MailSubject, data_ric, false, "Ordine inserito : " + GetErrorMsgByCode(enc, retval), retval));
						}
						else
						{
							imapServer.ImapDownlResults.XmlReadError.Add(new ErrorItems(xmlFileInd.Uid, filename, xmlFileInd.MailSubject, data_ric, retval == 0, retval == 0 ? "" : "Errore lettura ordine xml : " + GetErrorMsgByCode(enc, retval), retval));
						}
					}
					else
					{
						// Every other call is successful only at 0; any other value gets the
						// message for that code.
						imapServer.ImapDownlResults.XmlReadError.Add(new ErrorItems(xmlFileInd.Uid, filename, xmlFileInd.MailSubject, data_ric, retval == 0, retval == 0 ? "" : "Errore lettura " + tipo + " xml : " + GetErrorMsgByCode(enc, retval), retval));
					}
				}
				// Counts every index whose data file was checked, including those skipped for a
				// missing data file.
				r++;
				if (r >= 50)
				{
					DPSLogger.WriteLog(DPSLogger.LogLevel.INFORM, "Counter = 50 - DoEvents");
					r = 0;
					// Every 50 files the message queue is pumped so the form keeps repainting,
					// then the wait cursor is set again.
					Application.DoEvents();
					this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
				}
			}
			}
			// Disposes the instance left from the last deserialization in the main loop.
			xmlFileInd.Dispose();
		}
	}
}
