/*
 * Checks the rows of a semicolon-separated invoice export against stored invoice headers and
 * writes one outcome per row into a spreadsheet control. When the form is first shown, it
 * preselects the current month and makes the date-type selector match the document type. Picking a
 * file remembers its path and runs DoCheck. DoCheck filters rows by month, looks each remaining
 * row up by number, date, VAT id, register type and state 'S', and marks it "OK", "KO" or "Non
 * det." with a row fill. Closing the form passes its window handle to MainDll.
 */
#region using directives

using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Data;
using System.Drawing;
using System.IO;

using System.Diagnostics;

using DevExpress.Spreadsheet;

using DevExpress.XtraEditors;
using DevExpress.XtraBars.Ribbon;
using DevExpress.LookAndFeel;
using DevExpress.XtraBars;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraPrinting;
using DevExpress.XtraTreeList.Nodes;
using DevExpress.XtraReports;


using PdfSharp;

using DevExpress.Pdf;
using DevExpress.XtraPdfViewer;


using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;

using AlmeDex.OBVARIX;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.Database;

using CsvHelper;


#endregion using directives

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
	public partial class CheckInvoicesList : RibbonForm
	{
		/// <summary>
		/// Maps two-digit month codes to the names offered in cbCheckMonth. DoCheck looks it up in
		/// reverse by name, so "Marzo" gives "03". The "tutti" choice has no entry here; it is
		/// handled separately.
		/// </summary>
		private Dictionary<string, string> Mesi = new Dictionary<string, string>()
			 {
				  { "01", "Gennaio" },
				  { "02", "Febbraio" },
				  { "03", "Marzo" },
				  { "04", "Aprile" },
				  { "05", "Maggio" },
				  { "06", "Giugno" },
				  { "07", "Luglio" },
				  { "08", "Agosto" },
				  { "09", "Settembre" },
				  { "10", "Ottobre" },
				  { "11", "Novembre" },
				  { "12", "Dicembre" }
			 };
		/// <summary>
		/// Holds the last CSV path the user confirmed. It is cleared on Shown and used as the open
		/// dialog's default file name.
		/// </summary>
		private string CsvFileName = "";

		public CheckInvoicesList(AlmeDex.OBVARIX.DashBoard.Common.DataModule.CConfigData ConfigDataMain, AlmeDex.OBVARIX.DashBoard.Common.DataModule dataModule, uint parentHandle = 0)
		{
			// Impostazione del font (da problema, se non viene anticipato prima del InitializeComponent)
			DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new System.Drawing.Font("Tahoma", 8.25f);
			InitializeComponent();
			// The header and note tables on this data module are the ones DoCheck queries.
			dmodule = dataModule;
			configData = ConfigDataMain;
			// The skin is applied after InitializeComponent because defaultLookAndFeel1 is created
			// there.
			defaultLookAndFeel1.LookAndFeel.SkinName = configData.SkinName;
		}

		private void barEditItem1_ItemClick(object sender, ItemClickEventArgs e)
		{

		}
		private void CheckInvoicesList_Shown(object sender, EventArgs e)
		{
			// DateTime.Now.ToString("MM") gives a zero-padded code such as "07", which the map
			// turns into "Luglio".
			cbCheckMonth.EditValue = Mesi[DateTime.Now.ToString("MM")];
			CsvFileName = "";
			// Calling the handler directly makes cbDateType match the initial document type before
			// the user changes anything.
			rgTipoDoc_EditValueChanged(rgTipoDoc, EventArgs.Empty);
		}
		private void btApriFile_ItemClick(object sender, ItemClickEventArgs e)
		{
			using (XtraOpenFileDialog dlg = new XtraOpenFileDialog())
			{
				dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop);
				dlg.Filter = "File CSV|*.csv|Tutti i file|*.*";
				if (!String.IsNullOrEmpty(CsvFileName))
				{
					dlg.FileName = CsvFileName;
				}
				// Only a confirmed choice stores the path and runs the check; cancelling leaves
				// CsvFileName unchanged.
				if (dlg.ShowDialog() == DialogResult.OK)
				{
					CsvFileName = dlg.FileName;
					DoCheck(dlg.FileName);
				}
				else
				{
					WinControls.WinControl.DPMessage("Operazione annullata dall'utente.", "Fattura Elettronica Pro");
				}
			}
		}

		/// <summary>
		/// DoCheck reads the CSV and fills the sheet. Every return path happens before
		/// Trace.Indent, so the Indent/Unindent pair always balances.
		/// </summary>
		private void DoCheck(String sourceName)
		{

			if (String.IsNullOrEmpty(sourceName))
			{
				WinControls.WinControl.DPErrorMessage("Nessun nome file indicato", "Fattura Elettronica Pro");
				return;
			}
			if (!File.Exists(sourceName))
			{
				WinControls.WinControl.DPErrorMessage("Nome file non valido/file non tovato", "Fattura Elettronica Pro");
				return;
			}

			DPSLogger.WriteLog(DPSLogger.LogLevel.Full, "CheckInvoicesList - Start");
			Trace.WriteLine(String.Format("[{0}] {1}", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "CheckInvoicesList - DoCheck Start"));
			this.Cursor = Cursors.WaitCursor;
			spreadsheetControl1.Cursor = Cursors.WaitCursor;

			// Counts every physical line, the header included. The count is used only to decide
			// whether to show the bad-date warning.
			int totRighe = File.ReadLines(sourceName).Count();
			DPSLogger.WriteLog(DPSLogger.LogLevel.Full, "Filename: " + sourceName);
			Trace.WriteLine(String.Format("[{0}] {1}", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "Filename: " + sourceName));

			var reader = new StreamReader(sourceName);
			// This is the next spreadsheet row to write, starting under the header in row 1. It
			// advances only when a row is written, so filtered or skipped CSV rows leave no gaps.
			int currRiga = 2;

			Worksheet sheet;
			// The first sheet is reused while it still has the default name. After it has been
			// renamed to a month, later checks add a new sheet.
			if (spreadsheetControl1.Document.Worksheets[0].Name.Equals("Sheet1"))
			{
				sheet = spreadsheetControl1.Document.Worksheets[0];
			}
			else
			{
				sheet = spreadsheetControl1.Document.Worksheets.Add();
			}
			try
			{
				if (cbCheckMonth.EditValue != null)
				{
					// Renaming to a month name that another sheet already uses throws, and the
					// catch below ends the check.
					if (!sheet.Name.Equals(cbCheckMonth.EditValue.ToString()))
					{
						sheet.Name = cbCheckMonth.EditValue.ToString();
					}
				}
			}
			catch (Exception)
			{
				WinControls.WinControl.DPErrorMessage("Impossibile aggiungere il worksheet " + cbCheckMonth.EditValue.ToString() + " o già esistente.", "Fattura Elettronica Pro");
				DPSLogger.WriteLog(DPSLogger.LogLevel.Errors, "Impossibile aggiungere il worksheet " + cbCheckMonth.EditValue.ToString() + " o già esistente.");
				Trace.WriteLine(String.Format("[{0}] {1}", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "Impossibile aggiungere il worksheet " + cbCheckMonth.EditValue.ToString() + " o già esistente."));
				DPSLogger.WriteLog(DPSLogger.LogLevel.Full, "CheckInvoicesList - End");
				Trace.WriteLine(String.Format("[{0}] {1}", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "CheckInvoicesList - DoCheck End"));
				return;
			}

			// The value "00" means no month filter. It stays "00" when nothing is selected or when
			// the user confirms "tutti".
			string checkMonth = "00";
			if (cbCheckMonth.EditValue != null)
			{
				if (cbCheckMonth.EditValue.ToString().ToLower().Trim().Equals("tutti"))
				{
					if (WinControls.WinControl.DPAskMessage("Il controllo di tutti i documenti potrebbe necessitare di alcuni minuti. Proseguire con l'operazione ?", "Fattura Elettronica Pro") != DialogResult.Yes)
					{
						DPSLogger.WriteLog(DPSLogger.LogLevel.Full, "CheckInvoicesList - End (operazione interrotta dall'utente)");
						Trace.WriteLine(String.Format("[{0}] {1}", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "CheckInvoicesList - DoCheck End (operazione interrotta dall'utente)"));
						return;
					}
					else
					{
						checkMonth = "00";
					}
				}
				else
				{
					// This is a reverse lookup by month name; the key found becomes the filter
					// code.
					checkMonth = Mesi.FirstOrDefault(x => x.Value == cbCheckMonth.EditValue.ToString()).Key;
				}
			}
			string _dateDoc = "";
			string _pIVACF = "";
			string _dataRicCsv = "";
			object _dataRicezione = null;

			// An rgTipoDoc value of 1 selects purchases ("A"), which adds column G and reads the
			// receipt and supplier fields. Any other value selects sales ("V").
			String docType = Convert.ToInt32(rgTipoDoc.EditValue) == 1 ? "A" : "V";
			int codFind = 0;

			DPSLogger.WriteLog(DPSLogger.LogLevel.Full, "Tipo controllo: " + docType + " - Mese controllo: " + checkMonth + " - Tipo data: " + (cbDateType.EditValue.ToString().Equals("0") ? "documento" : "ricezione"));
			Trace.WriteLine(String.Format("[{0}] {1}", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "Tipo controllo: " + docType + " - Mese controllo: " + checkMonth + " - Tipo data: " + (cbDateType.EditValue.ToString().Equals("0") ? "documento" : "ricezione")));
			Trace.Indent();

			sheet.Cells["A1"].Value = "Esito";
			sheet.Cells["B1"].Value = "Tipo documento";
			sheet.Cells["C1"].Value = "Numero";
			sheet.Cells["D1"].Value = "Data";
			sheet.Cells["E1"].Value = "Partita IVA";
			sheet.Cells["F1"].Value = "Ident. SdI";

			if (docType.Equals("A"))
				sheet.Cells["G1"].Value = "Data ricezione FEP";

			sheet.Cells["A1"].ColumnWidth = 150;
			sheet.Cells["B1"].ColumnWidth = 380;
			sheet.Cells["C1"].ColumnWidth = 360;
			sheet.Cells["D1"].ColumnWidth = 260;
			sheet.Cells["E1"].ColumnWidth = 320;
			sheet.Cells["F1"].ColumnWidth = 260;

			if (docType.Equals("A"))
				sheet.Cells["G1"].ColumnWidth = 360;

			// The header format always spans A–G, even for sales, where G1 stays empty.
			Range rng = sheet.Range[String.Format("A1:G1")];
			Formatting f = rng.BeginUpdateFormatting();
			f.Font.Color = Color.Black;
			f.Font.Bold = true;
			f.Font.Italic = true;
			f.Font.Size = 11;
			f.Fill.BackgroundColor = Color.LightGray;
			rng.EndUpdateFormatting(f);

			int totRiCtrl = 0;

			// Read followed by ReadHeader takes the first record as the header, so the fields
			// below can be fetched by column name.
			var rigaCsv = new CsvReader(reader);
			rigaCsv.Configuration.Delimiter = ";";
			rigaCsv.Read();
			rigaCsv.ReadHeader();
			while (rigaCsv.Read())
			{
				DPSLogger.WriteLog(DPSLogger.LogLevel.Full, "Riga(" + currRiga.ToString() + "): " + rigaCsv.Context.RawRecord);
				try
				{
					var str = rigaCsv.GetField("Data emissione");
					// Turns dd/mm/yyyy into yyyymmdd: characters 6–9 give the year, 3–4 the month
					// and 0–1 the day. The result matches DATAFAT and can be compared directly by
					// month.
					_dateDoc = str.Substring(6, 4) + str.Substring(3, 2) + str.Substring(0, 2);
				}
				catch (Exception)
				{
					DPSLogger.WriteLog(DPSLogger.LogLevel.Warning, "Data della fattura non presente o non correttamente formattata");
					// A row with a missing or short date is always skipped. The message box
					// appears only while currRiga < totRighe - 2; for a 12-line file, that means
					// up to currRiga 9.
					if (currRiga < totRighe - 2)
					{
						this.Cursor = Cursors.Default;
						WinControls.WinControl.DPErrorMessage("La riga " + currRiga.ToString() + ", del file selezionato, risulta non correttamente formattata. Non è possibile garantire l'integrità dell'elaborazione, che sarà comunque portata a termine." + Environment.NewLine + "Verificare il file Excel.", "Fattura Elettronica Pro");
						this.Cursor = Cursors.WaitCursor;

					}
					continue;
				}
				try
				{
					// Uses the receipt date for purchases and the delivery date for sales. If the
					// field is missing or malformed, "00000000" is used, whose month "00" never
					// equals a real month code, so the month filter on this date skips the row.
					var str = Convert.ToInt16(rgTipoDoc.EditValue) == 1 ? rigaCsv.GetField("Data ricezione") : rigaCsv.GetField("Data consegna");
					_dataRicCsv = str.Substring(6, 4) + str.Substring(3, 2) + str.Substring(0, 2);
				}
				catch (Exception)
				{
					_dataRicCsv = "00000000";
					DPSLogger.WriteLog(DPSLogger.LogLevel.Warning, "Fattura non consegnata, data ricezione: 00/00/0000");
				}

				// The month is taken from characters 4–5 of the yyyymmdd string. A cbDateType
				// value of "0" filters on the document date; any other value filters on the
				// receipt or delivery date.
				if (!checkMonth.Equals("00"))
				{
					if (cbDateType.EditValue.ToString().Equals("0"))
					{
						DPSLogger.WriteLog(DPSLogger.LogLevel.Full, "Controllo mese appartenenza : selezionato = " + checkMonth + " - fattura del mese " + _dateDoc.Trim().Substring(4, 2));
						if (!_dateDoc.Trim().Substring(4, 2).Equals(checkMonth))
						{
							continue;
						}
					}
					else
					{
						DPSLogger.WriteLog(DPSLogger.LogLevel.Full, "Controllo mese appartenenza : selezionato = " + checkMonth + " - fattura del mese " + _dataRicCsv.Trim().Substring(4, 2));
						if (!_dataRicCsv.Trim().Substring(4, 2).Equals(checkMonth))
						{
							continue;
						}
					}
				}

				// Fattura letta contatata sul totale da controllare
				totRiCtrl++;

				// Values quoted with a leading apostrophe lose their first and last characters
				// after trimming, so "'123'" becomes "123". The same rule is applied to the VAT id
				// and the document type.
				var tempStr = rigaCsv.GetField("Numero fattura / Documento");
				var nrDoc = tempStr.StartsWith("'") ? tempStr.Trim().Substring(1, tempStr.Trim().Length - 2) : tempStr.Trim();

				tempStr = Convert.ToInt16(rgTipoDoc.EditValue) == 1 ? rigaCsv.GetField("Identificativo fornitore") : rigaCsv.GetField("Identificativo cliente");
				_pIVACF = tempStr.StartsWith("'") ? tempStr.Trim().Substring(1, tempStr.Trim().Length - 2) : tempStr.Trim();

				DPSLogger.WriteLog(DPSLogger.LogLevel.Full, "Numero fattura: " + nrDoc + " data fattura: " + _dateDoc + " P.I./C.F.: " + _pIVACF + " tipo registrazione: " + docType);
				Trace.WriteLine(String.Format("[{0}] {1}", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "Numero fattura: " + nrDoc + " data fattura: " + _dateDoc + " P.I./C.F.: " + _pIVACF + " tipo registrazione: " + docType));

				dmodule.dbTableTestaXml.SetSelectExcludedFields("FILEXML", true);
				// Each literal has its apostrophes doubled so that a quote inside an invoice
				// number stays part of the SQL string. Only headers with STATO 'S' are candidates.
				var curs = dmodule.dbTableTestaXml.Select2("NUMFAT = '" + nrDoc.Replace("'", "''") + "' AND DATAFAT = '"
											+ _dateDoc.Replace("'", "''") + "' AND PIVA = '"
											+ _pIVACF.Replace("'", "''") + "' AND TIPOREG = '"
											+ docType + "' AND STATO='S'");

				// Cleared for each row so that a receipt date found for an earlier row is never
				// written for this one.
				_dataRicezione = null;
				if (!curs.Eof)
				{
					// Several stored invoices can share number, date, VAT id and type. The note
					// table's IDSDI is then compared with the export's "Sdi/file" column. A match
					// gives 0 (found) and stops the scan; a null or different IDSDI, or no note at
					// all, gives 2 (undetermined).
					if (curs.retList.Count > 1)
					{
						codFind = 2;
						while (!curs.Eof)
						{
							// Fetches the note that belongs to the current candidate header
							// through its IDTESTATA.
							var notaCurs = dmodule.dbTableNoteXml.Select2("IDTESTATA = " + curs.GetCurrentItem().GetFieldValue("IDTESTATA").ToString());
							if (!notaCurs.Eof)
							{
								DPSLogger.WriteLog(DPSLogger.LogLevel.Full, notaCurs.GetCurrentItem().GetFieldValue("IDSDI") == null ? "NOTEXML.IDSDI = non determinabile" : "NOTEXML.IDSDI = " + notaCurs.GetCurrentItem().GetFieldValue("IDSDI").ToString());
								if (notaCurs.GetCurrentItem().GetFieldValue("IDSDI") != null)
									codFind = notaCurs.GetCurrentItem().GetFieldValue("IDSDI").ToString().Trim().Equals(rigaCsv.GetField("Sdi/file")) ? 0 : 2;
								else
									codFind = 2;

								DPSLogger.WriteLog(DPSLogger.LogLevel.Full, "Nota trovata " + (codFind == 0).ToString() + " (" + codFind.ToString() + ")");
								if (codFind == 0)
								{
									_dataRicezione = curs.GetCurrentItem().GetFieldValue("DTRICFAT");
									DPSLogger.WriteLog(DPSLogger.LogLevel.Full, _dataRicezione == null ? "Data ricezione non determinabile" : "Data ricezione : '" + _dataRicezione.ToString() + "'");
									break;
								}
							}
							// Reached only for a candidate that did not match; the break above
							// leaves the cursor on the matching header.
							curs.MoveNext();
						}
					}
					else
					{
						// A single stored match counts as found without comparing IDSDI.
						codFind = 0;
						_dataRicezione = curs.GetCurrentItem().GetFieldValue("DTRICFAT");
					}
				}
				else
				{
					// No stored header matches, so the row is marked KO.
					codFind = 1;
				}
				DPSLogger.WriteLog(DPSLogger.LogLevel.Full, "Fattura trovata " + (codFind == 0).ToString() + " (" + codFind.ToString() + ")");
				// Outcome 0 writes "OK" with no fill. Outcome 1 writes "KO" with a red fill and
				// outcome 2 writes "Non det." with a yellow fill. Either fill spans columns A–G
				// for purchases and A–F for sales.
				if (codFind == 0)
				{
					sheet.Cells["A" + currRiga.ToString()].Value = "OK";
				}
				else if (codFind == 1)
				{
					sheet.Cells["A" + currRiga.ToString()].Value = "KO";
					Range rng2;
					if (docType.Equals("A"))
						rng2 = sheet.Range[String.Format("A{0}:G{0}", currRiga.ToString())];
					else
						rng2 = sheet.Range[String.Format("A{0}:F{0}", currRiga.ToString())];

					f = rng2.BeginUpdateFormatting();
					f.Fill.BackgroundColor = Color.FromArgb(255, 73, 75);
					rng2.EndUpdateFormatting(f);
				}
				else if (codFind == 2)
				{
					sheet.Cells["A" + currRiga.ToString()].Value = "Non det.";
					Range rng2;
					if (docType.Equals("A"))
						rng2 = sheet.Range[String.Format("A{0}:G{0}", currRiga.ToString())];
					else
						rng2 = sheet.Range[String.Format("A{0}:F{0}", currRiga.ToString())];

					f = rng2.BeginUpdateFormatting();
					f.Fill.BackgroundColor = Color.FromArgb(246, 219, 104);
					rng2.EndUpdateFormatting(f);
				}
				tempStr = rigaCsv.GetField("Tipo documento");
				sheet.Cells["B" + currRiga.ToString()].Value = tempStr.StartsWith("'") ? tempStr.Trim().Substring(1, tempStr.Trim().Length - 2) : tempStr.Trim();
				sheet.Cells["C" + currRiga.ToString()].Value = nrDoc;
				sheet.Cells["D" + currRiga.ToString()].Value = _dateDoc;
				sheet.Cells["E" + currRiga.ToString()].Value = _pIVACF;
				sheet.Cells["F" + currRiga.ToString()].Value = rigaCsv.GetField("Sdi/file");
				if (docType.Equals("A") && codFind == 0)
				{
					if (_dataRicezione != null)
					{
						// DTRICFAT is sliced as yyyymmdd and rebuilt as dd/mm/yyyy. This happens
						// only for purchases that were found.
						sheet.Cells["G" + currRiga.ToString()].Value = _dataRicezione.ToString().Substring(6, 2) + "/" + _dataRicezione.ToString().Substring(4, 2) + "/" + _dataRicezione.ToString().Substring(0, 4);
					}
				}
				DPSLogger.WriteLogIf(codFind == 0, DPSLogger.LogLevel.Full, "Riga(" + currRiga.ToString() + ") Esito OK");
				DPSLogger.WriteLogIf(codFind == 1, DPSLogger.LogLevel.Full, "Riga(" + currRiga.ToString() + ") Esito KO");
				DPSLogger.WriteLogIf(codFind == 2, DPSLogger.LogLevel.Full, "Riga(" + currRiga.ToString() + ") Esito Non det.");
				Trace.WriteLineIf(codFind == 0, String.Format("[{0}] {1}", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "Riga(" + currRiga.ToString() + ") Esito OK"));
				Trace.WriteLineIf(codFind == 1, String.Format("[{0}] {1}", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "Riga(" + currRiga.ToString() + ") Esito KO"));
				Trace.WriteLineIf(codFind == 2, String.Format("[{0}] {1}", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "Riga(" + currRiga.ToString() + ") Esito Non det."));
				currRiga++;
			}
			// Releases the CSV reader and then the underlying stream reader opened at the start.
			rigaCsv.Dispose();
			rigaCsv = null;
			reader.Close();
			reader.Dispose();

			spreadsheetControl1.Cursor = Cursors.Default;
			this.Cursor = Cursors.Default;

			// totRiCtrl counts rows that passed the month filter, whether or not they were found.
			// Zero means the selection matched nothing in the file.
			if (totRiCtrl == 0)
			{
				WinControls.WinControl.DPMessage("Nessun documento trovato, nel file di controllo, per la selezione immessa", "Fattura Elettronica Pro");
			}
			DPSLogger.WriteLogIf(totRiCtrl == 0, DPSLogger.LogLevel.Full, "Nessun documento trovato, nel file di conrtollo, per la selezione immessa");

			DPSLogger.WriteLog(DPSLogger.LogLevel.Full, "CheckInvoicesList - End");
			Trace.WriteLineIf(totRiCtrl == 0, String.Format("[{0}] {1}", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "Nessun documento trovato, nel file di conrtollo, per la selezione immessa"));

			// Matches the Trace.Indent done before the row loop.
			Trace.Unindent();
			Trace.WriteLine(String.Format("[{0}] {1}", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "CheckInvoicesList - DoCheck End"));
		}

		private void CheckInvoicesList_FormClosing(object sender, FormClosingEventArgs e)
		{
		}

		private void CheckInvoicesList_FormClosed(object sender, FormClosedEventArgs e)
		{
			// Passes this window's handle to MainDll once the form has closed.
			MainDll.CloseWindowsForm(this.Handle);
		}

		private void rgTipoDoc_EditValueChanged(object sender, EventArgs e)
		{
			// An rgTipoDoc value of "0" forces cbDateType to 0 (document date) and disables it.
			// Any other value presets it to 1 and leaves it editable.
			if (rgTipoDoc.EditValue.ToString().Equals("0"))
			{
				cbDateType.EditValue = 0;
			}
			else
			{
				cbDateType.EditValue = 1;
			}
			cbDateType.Enabled = !rgTipoDoc.EditValue.ToString().Equals("0");
		}
		protected override void Dispose(bool disposing)
		{
			// The container for designer components is disposed only on an explicit dispose,
			// before the base form releases its own resources.
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

	}
}
