/*
 * Reverses the accounting of one received electronic invoice, and keeps a process-wide list of
 * open form handles for the dashboard. InvoiceDisconnect parses an XML parameter string and finds
 * exactly one TESTAXML header row in state 'S', matched by file name, movement number and register
 * type. In one transaction it clears that row's accounting fields, rewrites its status and inserts
 * a history row, committing only if both writes succeed. It then refreshes every registered
 * received-invoices window found through openForm. The other methods add, count, close and close
 * all entries of openForm, which must hold a list before any of them runs.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Diagnostics;

using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.DashBoard.Common;

using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls ;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
	public partial class MainDll
	{
		// lista delle form aperte (per il blocco delle icone nella dashboard)
		// null se non ancora aperta
		public static List<IntPtr> openForm;

		/// <summary>
		/// Funzione di contabilizzazione "disconnect" (svuotamento dati di protocollo)
		/// </summary>
		/// <param name="parameter">Stringa parametri xml</param>
		/// <returns>codice restituito.</returns>
		/// <remarks>Parametri xml:
		///	<PARAM>			
		///		<FILE>path_completo_nome_file</FILE>		
		///		<NUM>numero_movimento_contabile</NUM>		
		///		<TPRG>tipo_registro</TPRG>		
		///	</PARAM>
		///</remarks>
		public static int InvoiceDisconnect( string parameter )
		{
			// These defaults survive when a node is missing: an absent FILE leaves the name empty
			// and stops with -1, while an absent NUM lets the lookup go on, matching rows whose
			// NUMMOVCO is ''.
			string nomeFile = "";
			string numMovCo = "";
			string tipoReg = "A";

			string idTestata = "";
			// Fallback status, used when STATOFAT is null or cannot be converted; it is also the
			// base that SetStatus modifies below.
			string statoFat = "00000000";

			bool bErr ;
			double dId ;
			
			IDbTransaction tr = null;
			List<AlmeDex.OBVARIX.Database.DBTableObj> fatture;
			object obj;

			DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Inizio esecuzione");
			Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InvoiceDisconnect - Inizio esecuzione");

            #region Controlli

            // Null and empty input are both rejected before any XML parsing, with the code from
            // FncRetCodeClass that the log reports as -1101.
            if (string.IsNullOrEmpty(parameter))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Stringa xml dei parametri nulla (RetVal = -1101)");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InvoiceDisconnect - Stringa xml dei parametri nulla (RetVal = -1101).");
                return FncRetCodeClass.EmptyParameterString;
            }

			XmlDocument xmlDoc = new XmlDocument();
			 
			// parametri xml:
			//		file		: nome file xml da elaborare
			//		num			: numero del movimento contabile
			//		tprg		: tipo registro (default A)
			try
			{
				// Malformed XML throws here, and so does a failed XPath lookup below; either one
				// is reported as a parameter-reading error rather than allowed to escape.
				xmlDoc.LoadXml(parameter);

				XmlNode node;

				node = xmlDoc.SelectSingleNode("/PARAM/FILE");
				nomeFile = (node != null ? node.InnerText.Trim() : "");

				node = xmlDoc.SelectSingleNode("/PARAM/NUM");
				numMovCo = (node != null ? node.InnerText.Trim() : "");

				node = xmlDoc.SelectSingleNode("/PARAM/TPRG");
				// Only a missing TPRG node gets "A"; a node that is present but empty yields "",
				// and the lookup then uses TIPOREG = ''.
				tipoReg = (node != null ? node.InnerText.Trim() : "A");
			}
			catch ( Exception err )
			{
				DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in lettura dei parametri: " + err.Message);
				DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Param: " + parameter);
				DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Esecuzione interrotta  (RetVal = -1100)");

				Trace.Indent();
				Trace.WriteLine("InvoiceDisconnect - Eccezione in lettura dei parametri: " + err.Message );
				Trace.WriteLine("InvoiceDisconnect - Param: " + parameter + ".");

				Trace.Unindent();
				Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InvoiceDisconnect - Esecuzione interrotta  (RetVal = -1100).");
				return FncRetCodeClass.ErrorReadingParameterString;
			}

			if (nomeFile.Length == 0)
			{
				DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Nome file xml nullo (RetVal = -1)");
				DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Esecuzione interrotta  (RetVal = -1)");

				Trace.Indent();
				Trace.WriteLine("InvoiceDisconnect - Nome file xml nullo (RetVal = -1).");

				Trace.Unindent();
				Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InvoiceDisconnect - Esecuzione interrotta  (RetVal = -1).");
				return -1;
			}

			Trace.Indent();

			// This debug line shows the filter with the raw values, before the quote doubling
			// applied just below.
			DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SELECT * FROM TESTAXML WHERE NOMEXML = '" + Path.GetFileNameWithoutExtension(nomeFile) + "' AND NUMMOVCO = '" + numMovCo + "' AND TIPOREG = '" + tipoReg+ "' AND STATO = 'S'" );
			Trace.WriteLine("InvoiceDisconnect - SELECT * FROM TESTAXML WHERE NOMEXML = '" + Path.GetFileNameWithoutExtension(nomeFile) + "' AND NUMMOVCO = '" + numMovCo + "' AND TIPOREG = '" + tipoReg+ "' AND STATO = 'S'" );

			// GetFileNameWithoutExtension drops folder and extension, so "C:\in\O'Neil_01.xml"
			// becomes "O'Neil_01". Doubling the quote then gives "O''Neil_01", which keeps the
			// apostrophe literal inside the quoted filter text; the same doubling is applied to
			// the other two values.
			string nomeXmlSql = Path.GetFileNameWithoutExtension(nomeFile).Replace("'", "''");
			string numMovCoSql = numMovCo.Replace("'", "''");
			string tipoRegSql = tipoReg.Replace("'", "''");

			fatture = MainDllUtl.dataModule.dbTableTestaXml.Select("NOMEXML = '" + nomeXmlSql + "' AND NUMMOVCO = '" + numMovCoSql + "' AND TIPOREG = '" + tipoRegSql + "' AND STATO = 'S'", false);
			
			// deve essere solo 0 o 1
			if ( fatture == null )
			{
				DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "File " + Path.GetFileNameWithoutExtension(nomeFile) + " num. movco " + numMovCo + "non trovato nel db");
				DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Esecuzione interrotta  (RetVal = -2)");

				Trace.WriteLine("InvoiceDisconnect - File " + Path.GetFileNameWithoutExtension(nomeFile) + " num. movco " + numMovCo + "non trovato nel db.");

				Trace.Unindent();
				Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InvoiceDisconnect - Esecuzione interrotta  (RetVal = -2).");
				return -2;
			}

			// Zero matching rows also lands here, not only duplicates, and returns the same -2.
			// Every later step reads fatture[0], which this check guarantees exists.
			if ( fatture.Count != 1 )
			{
				DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "File " + Path.GetFileNameWithoutExtension(nomeFile) + " num. movco " + numMovCo + "duplicato nel db");
				DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Esecuzione interrotta  (RetVal = -2)");

				Trace.WriteLine("InvoiceDisconnect - File " + Path.GetFileNameWithoutExtension(nomeFile) + " num. movco " + numMovCo + "duplicato nel db.");

				Trace.Unindent();
				Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InvoiceDisconnect - Esecuzione interrotta  (RetVal = -2).");
				return -2;
			}

			// leggo stato e id testata della fattura elettronica
			obj = null;
			// A null STATOFAT keeps "00000000". A conversion failure is only logged and also falls
			// back to "00000000", so execution continues, unlike a failure on the id below.
			if ( ( obj = fatture[0].GetFieldValue("STATOFAT", false) ) != null )
			{
				try
				{
					statoFat = Convert.ToString(obj).Trim();
				}
				catch ( Exception err )
				{
					DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in lettura dello stato della fattura: " + err.Message + ".");
					Trace.WriteLine("InvoiceDisconnect - Eccezione in lettura dello stato della fattura: " + err.Message + ".");

					statoFat = "00000000";
				}
			}
			obj = null;
			// The id is mandatory here: a conversion exception aborts with -2. A null value skips
			// the block and leaves idTestata empty.
			if ( ( obj = fatture[0].GetFieldValue("IDTESTATA", false) ) != null )
			{
				try
				{
					idTestata = Convert.ToString(obj).Trim();
				}
				catch ( Exception err )
				{
					DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in lettura dell'id della fattura: " + err.Message + ".");
					DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Esecuzione interrotta  (RetVal = -2).");

					Trace.WriteLine("InvoiceDisconnect - Eccezione in lettura dell'id della fattura: " + err.Message + ".");

					idTestata = "";

					Trace.Unindent();
					Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InvoiceDisconnect - Esecuzione interrotta  (RetVal = -2).");
					return -2;
				}
			}

			#endregion

			// aggiornamento testatafe
			DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Aggiornamento idfattura: " + idTestata);
			Trace.WriteLine("InvoiceDisconnect - Aggiornamento idfattura: " + idTestata);

			// The selected row object is pointed at the header table's name and connection, and
			// Update and the transaction below then run through it.
			fatture[0].TableName = MainDllUtl.dataModule.dbTableTestaXml.TableName;
			fatture[0].dbConnection = MainDllUtl.dataModule.dbTableTestaXml.dbConnection;

			// Clearing NUMMOVCO removes the value this lookup matched on, so a repeated call with
			// the same non-empty NUM no longer finds the row and returns -2.
			fatture[0].SetFieldValue("NUMMOVCO", "");
			fatture[0].SetFieldValue("NUMPROT", "");
			fatture[0].SetFieldValue("DATAPROT", "");
			fatture[0].SetFieldValue("REGIVA", "");

			// Both the old and the new status are kept: the header gets the new one, and the
			// history row below records the pair as STATOFAT and STATOFAT2.
			string newStato = InvoiceStatus.SetStatus(statoFat, InvoiceStatus.ValoreStato.CONTABILIZZATA, InvoiceStatus.StatoFatturaIndex.FLAG_CONTABILIZZAZIONE);
			fatture[0].SetFieldValue("STATOFAT", newStato );

			// The transaction starts only after every field value is prepared, so the header
			// update and the history insert commit or roll back together.
			tr = MainDllUtl.dataModule.dbTableTestaXml.dbConnection.StartTransaction();

			bErr = false;

			// A negative result means failure; the history insert is then skipped and the rollback
			// path runs. IDTESTATA is placed into the condition unquoted.
			if ( fatture[0].Update("IDTESTATA = " + idTestata, tr) < 0 )
			{
				bErr = true;

				DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento idfattura: " + idTestata + " fallito");
				Trace.WriteLine("InvoiceDisconnect - Aggiornamento idfattura: " + idTestata + " fallito");
			}
			else
			{
				DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Aggiornamento idfattura: " + idTestata + " eseguito");
				Trace.WriteLine("InvoiceDisconnect - Aggiornamento idfattura: " + idTestata + " eseguito");

				// richiedo il nuovo idriga
				dId = (double)MainDllUtl.dataModule.GetNumber(1, tr);

				// righefe
				MainDllUtl.dataModule.dbTableRigheXml.ClearAllFieldsValue();

				// The history row hangs off the header through IDTESTATA, and its IDRIGA comes
				// from the number drawn just above inside the same transaction.
				MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("IDTESTATA", idTestata);
				MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("IDRIGA", dId );

				MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("STATOFAT", statoFat );
				MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("STATOFAT2", newStato );
				// The operation code is written as two uppercase hex digits of the enum value; a
				// value of 10 would be stored as "0A".
				MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Operazioni.CONTABILIZZAZIONE_REV).ToString("X2") );
				// DATA uses yyyyMMdd and ORA uses HH:mm:ss.fff, the same shapes as ULT_AGG and the
				// trace timestamps.
				MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd") );
				MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff") );

				MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
				MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
				MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]{0});
				MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
				MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Dati contabilizzazione eliminati correttamente");

				// The configured user is written as both the operator and the owning user of the
				// history row.
				MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("UTENTEOP", MainDllUtl.dataModule.ConfigData.User );
				MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("UTENTE", MainDllUtl.dataModule.ConfigData.User );
				MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd") );

				// Same negative-means-failure rule as the header update; on success bErr stays
				// false and the commit path follows.
				if ( MainDllUtl.dataModule.dbTableRigheXml.Insert(tr) < 0 )
				{
					bErr = true;

					DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Inserimento riga idriga: " + dId + " per idfattura: " + idTestata + " fallito");
					Trace.WriteLine("InvoiceDisconnect - Inserimento riga idriga: " + dId + " per idfattura: " + idTestata + " fallito");
				}
				else
				{
					DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Inserimento riga idriga: " + dId + " per idfattura: " + idTestata + " eseguito");
					Trace.WriteLine("InvoiceDisconnect - Inserimento riga idriga: " + dId + " per idfattura: " + idTestata + " eseguito");
				}
			}

			if ( bErr )
			{
				// The rollback goes through the header table's connection, the one that opened tr,
				// and undoes the header update even when only the insert failed.
				MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DoRollBack(ref tr);

				DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento dei dati fallito: " + MainDllUtl.dataModule.lastSqlError);
				DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Esecuzione annullata  (RetVal = -3).");

				Trace.WriteLine("InvoiceDisconnect - Aggiornamento dei dati fallito: " + MainDllUtl.dataModule.lastSqlError);

				Trace.Unindent();
				Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InvoiceDisconnect - Esecuzione interrotta  (RetVal = -3).");
				return -3;
			}

			// The commit is reached only when both writes succeeded. From here on the method
			// returns 0 even if the grid refresh below fails.
			MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DoCommit(ref tr);

			DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Aggiornamento testata ed inserimento riga completati con successo.");
			Trace.WriteLine("InvoiceDisconnect - Aggiornamento testata ed inserimento riga completati con successo.");

			// se grid aperto lo aggiorno
			// cerco la griglia in base al menu
			try
			{
				MainForm f = null;
				// Each registered handle is resolved and cast to MainForm. A handle with no live
				// control, or a form of another type, throws and ends the loop in the catch, so
				// later windows are not refreshed.
				foreach ( IntPtr p in openForm )
				{
					f = (MainForm)Control.FromHandle(p);
					if ( f.MenuId == (int)MainForm.Menu.FATTURE_RIC )
					{
						f.RefreshGrid();

						DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Refresh griglia fatture ricevute eseguito con successo.");
						Trace.WriteLine("InvoiceDisconnect - Refresh griglia fatture ricevute eseguito con successo.");
					}
				}
			}
			catch ( Exception err )
			{
				DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione refresh della griglia delle fatture ricevute: " + err.Message);
				Trace.WriteLine("InvoiceDisconnect - Eccezione refresh della griglia delle fatture ricevute: " + err.Message);

				// The database change is already committed, so the user is only asked to refresh
				// the list by hand.
				DashBoard.WinControls.WinControl.DPMessage("Premere il tasto <Applica filtro> per aggiornare la lista delle fatture.", "Fattura Elettronica Pro");
			}

			Trace.Unindent();
			Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InvoiceDisconnect - Esecuzione terminata con successo (RetVal = 0).");

			DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Esecuzione terminata con successo (RetVal = 0).");
			return 0;
		}

		/// <summary>
		/// Reports the number of entries in openForm, duplicates included.
		/// </summary>
		public static int GetOpenWindowsCount()
		{
   		    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] GetOpenWindowsCount - Numero form aperte: " + openForm.Count.ToString());
		    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Numero form aperte: " + openForm.Count.ToString());

			return openForm.Count ;		
		}
		/// <summary>
		/// Appends a handle to openForm. Only a zero handle is refused (-1), and the same handle
		/// added twice is stored twice.
		/// </summary>
		public static int SetOpenedWindowsForm(IntPtr handle)
		{
			DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Inizio esecuzione");
			Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] SetOpenedWindowsForm - Inizio esecuzione");

			DPSLogger.WriteLogIf(handle == IntPtr.Zero, DPSLogger.LogLevel.ERROR, "handle nullo (RetVal = -1).");
			Trace.WriteLineIf(handle == IntPtr.Zero, "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] SetOpenedWindowsForm - handle nullo (RetVal = -1).");
			
			if ( handle == IntPtr.Zero )
				return -1;

			openForm.Add(handle);

		    // The debug line reads the type of the control behind the handle, so the handle is
		    // expected to belong to a control of this process.
		    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Insert handle " + handle.ToString() + " : " + Control.FromHandle(handle).GetType().ToString() );
   		    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Esecuzione completata con successo (RetVal = 0).");

		    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] SetOpenedWindowsForm - Esecuzione completata con successo (RetVal = 0).");
			
			return 0;		
		}
		/// <summary>
		/// Disposes the form behind a handle and drops the handle from openForm. It returns -1 for
		/// a zero handle, -2 if disposing or list handling throws, and 0 otherwise.
		/// </summary>
		public static int CloseWindowsForm(IntPtr handle)
		{
			DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Inizio esecuzione");
			Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] CloseWindowsForm - Inizio esecuzione");

			DPSLogger.WriteLogIf(handle == IntPtr.Zero, DPSLogger.LogLevel.ERROR, "handle nullo (RetVal = -1).");
			Trace.WriteLineIf(handle == IntPtr.Zero, "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] CloseWindowsForm - handle nullo (RetVal = -1).");
			
			if ( handle == IntPtr.Zero )
				return -1;

			try
			{
				// potrebbe essere già stata chiusura in modo programmatico
				Form frm = (Form)Control.FromHandle(handle);
				// A form already closed resolves to null; disposing is then skipped, but the list
				// is still cleaned.
				if ( frm != null )
					frm.Dispose();

				// Remove drops the first matching entry, and the FindIndex/RemoveAt pair then
				// drops a second copy if one exists. A handle registered three times would keep
				// one entry.
				openForm.Remove(handle);

				int indx = openForm.FindIndex(l => (IntPtr)l == handle);

				if ( indx >= 0 )
					openForm.RemoveAt(indx);		
			}
			catch ( Exception e )
			{
				DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in chiusura della form: " + e.Message + "  (RetVal = -2).");
				Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] CloseWindowsForm - Eccezione in chiusura della form: " + e.Message + "  (RetVal = -2).");
				return -2;
			}

		    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Esecuzione completata con successo (RetVal = 0).");
			Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] CloseWindowsForm - Esecuzione completata con successo (RetVal = 0).");
			
			return 0;
		}

		public static int CloseAllWindowsForm()
		{
			DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Inizio esecuzione, numero form aperte: " + openForm.Count.ToString());
			Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] CloseAllWindowsForm - Inizio esecuzione, numero form aperte: " + openForm.Count.ToString());

			try
			{
				Form f = null;

				// The loop body removes only a handle whose form is already gone; any other entry
				// leaves openForm only when closing or disposing its form takes it out.
				while ( openForm.Count > 0 )
				{
					// Entries are taken from the end of the list, so with three handles the form
					// at index 2 is handled first, and RemoveAt needs no shifting.
					f = (Form)Control.FromHandle(openForm[openForm.Count-1]);					
					if ( f == null )
					{
						openForm.RemoveAt(openForm.Count-1);
						continue;
					}
					// Close runs before Dispose on the same form object, and the loop then checks
					// openForm's count again.
					f.Close();
					f.Dispose();
				}
			}
			catch ( Exception e )
			{
				DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in chiusura form: " + e.Message + " (RetVal = -1).");
				Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] CloseAllWindowsForm - Eccezione in chiusura form: " + e.Message + " (RetVal = -1).");
				// On an exception the remaining handles stay in openForm and -1 is returned.
				return -1;
			}

		    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Esecuzione completata con successo (RetVal = 0).");
			Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] CloseAllWindowsForm - Esecuzione completata con successo (RetVal = 0).");
			
			return 0;		
		}	
	}
}
