/*
 * Builds, as one SQL string, the query that fills the invoice dashboard list from the values in a
 * CFilterValue. Tab 6 reads order headers from dbTableTestaNso. Every other tab reads invoice
 * headers from dbTableTestaXml, and tab 3 joins it with the notification table dbTableNoteXml. The
 * select part and the WHERE part are built in two separate strings. Then come WHERE, ORDER BY and
 * a row cap whose syntax depends on the DBMS name of the table's connection. Status filters test
 * single characters of a status column by position, using SUBSTRING on SQL Server and SUBSTR
 * elsewhere.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.Diagnostics;
using System.Resources;

using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Logger;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
	public partial class DataModule : System.Windows.Forms.UserControl
	{
		// Raddoppia gli apici per inserire il valore in un letterale SQL
		private static string EscapeSqlLiteral(string value)
		{
			// Works only inside a single-quoted SQL literal: each quote is doubled, so abc'd
			// becomes abc''d and the quote stays part of the value instead of closing the literal.
			// A null input comes back as null, which concatenates as an empty string in the
			// callers.
			return value == null ? null : value.Replace("'", "''");
		}

		/// <summary>
		/// Returns the statement text without running it. It reads only the filterValue fields and
		/// the table objects, and it changes the FILEXML select exclusion on whichever table object
		/// it uses. filterValue must not be null, and the connection's DBMS string is lowercased on
		/// every check, so it must be set. numtoshow is written as plain number text in every
		/// row-cap form.
		/// </summary>
		public string GetSQLInvoice(CFilterValue filterValue)
		{
			// Kept as just SELECT plus a space, so that SQL Server's TOP n can be added before the
			// field list is appended.
			string SQL_select = "SELECT ";

			// mostro la tab NSO
			if (filterValue.tabselected == 6)
			{
				// Must run before AllSelectFieldList further down, so that the FILEXML column is
				// left out of the NSO field list.
				dbTableTestaNso.SetSelectExcludedFields("FILEXML", true);

				// Aggiungo la selezione dei primi N che mi interessano
				if (dbTableTestaNso.dbConnection.DBMS.ToLower().Contains("sql server"))
				{   // In Sql Server il number rows si passa prima dei campi
					// The DBMS check is a case-insensitive substring test, so any connection name
					// containing "sql server" matches. With numtoshow 50 the text becomes "SELECT
					// TOP 50 ".
					SQL_select = SQL_select + "TOP " + filterValue.numtoshow.ToString() + " ";
				}

				// Aggiungo la selezione passando i parametri di filtraggio
				string SQL_where = dbTableTestaNso.TableName.ToUpper() + ".STATO = 'S' ";
				// SQL_where already holds the STATO = 'S' clause, so every NSO query keeps only
				// those rows and each later clause starts with AND.
				SQL_select = SQL_select + dbTableTestaNso.AllSelectFieldList() + " FROM " + dbTableTestaNso.TableName.ToUpper() + " ";

				// selDocRicezType picks the date column: 0 filters DATAORD, 1 filters DTRICORD,
				// and any other value adds no date filter. The date strings go into the literal as
				// given, with no parsing in C#.
				if (filterValue.selDocRicezType == 0)
				{
					if (!string.IsNullOrEmpty(filterValue.fromDate))
					{
						SQL_where = SQL_where + "AND " + dbTableTestaNso.TableName.ToUpper() + ".DATAORD >= '" + EscapeSqlLiteral(filterValue.fromDate) + "' ";
					}
					if (!string.IsNullOrEmpty(filterValue.toDate))
					{
						SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
							"AND " + dbTableTestaNso.TableName.ToUpper() + ".DATAORD <= '" + EscapeSqlLiteral(filterValue.toDate) + "' "
							: dbTableTestaNso.TableName.ToUpper() + ".DATAORD <= '" + EscapeSqlLiteral(filterValue.toDate) + "' ");
					}
				}
				else if (filterValue.selDocRicezType == 1)
				{
					// Same range test as above, on the DTRICORD column.
					if (!string.IsNullOrEmpty(filterValue.fromDate))
					{
						SQL_where = SQL_where + "AND " + dbTableTestaNso.TableName.ToUpper() + ".DTRICORD >= '" + EscapeSqlLiteral(filterValue.fromDate) + "' ";
					}

					if (!string.IsNullOrEmpty(filterValue.toDate))
					{
						SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
							"AND " + dbTableTestaNso.TableName.ToUpper() + ".DTRICORD <= '" + EscapeSqlLiteral(filterValue.toDate) + "' "
							: dbTableTestaNso.TableName.ToUpper() + ".DTRICORD <= '" + EscapeSqlLiteral(filterValue.toDate) + "' ");
					}
				}

				// The number range on NUMORD is added whatever the value of selDocRicezType. It
				// compares against a quoted literal, and each bound is optional on its own.
				if (!string.IsNullOrEmpty(filterValue.fromNumber))
				{
					SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
						"AND " + dbTableTestaNso.TableName.ToUpper() + ".NUMORD >= '" + EscapeSqlLiteral(filterValue.fromNumber) + "' "
						: dbTableTestaNso.TableName.ToUpper() + ".NUMORD >= '" + EscapeSqlLiteral(filterValue.fromNumber) + "' ");
				}
				if (!string.IsNullOrEmpty(filterValue.toNumber))
				{
					SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
						"AND " + dbTableTestaNso.TableName.ToUpper() + ".NUMORD <= '" + EscapeSqlLiteral(filterValue.toNumber) + "' "
						: dbTableTestaNso.TableName.ToUpper() + ".NUMORD <= '" + EscapeSqlLiteral(filterValue.toNumber) + "' ");
				}
				// A statusIndex of 0 or below adds no status filter on the order status.
				if (filterValue.statusIndex >= 1)
				{
					// "-1" marks an index with no mapped status character; the check below skips
					// the clause for it.
					string SQL_statusChar = "-1";
					// The dropdown index maps to a status character in reverse for the first three
					// entries: 1→'3', 2→'2', 3→'1', then 4→'5' and 5→'6'. Index 7 goes to default
					// and adds nothing.
					switch (filterValue.statusIndex)
					{
						case 1:
							SQL_statusChar = "3";
							break;
						case 2:
							SQL_statusChar = "2";
							break;
						case 3:
							SQL_statusChar = "1";
							break;
						case 4:
							SQL_statusChar = "5";
							break;
						case 5:
							SQL_statusChar = "6";
							break;
						default:
							SQL_statusChar = "-1";
							break;
					}
					if (SQL_statusChar != "-1")
					{
						// Both SUBSTRING and SUBSTR count from 1, so (STATOORD, 8, 1) is the
						// eighth character. With STATOORD "00000003" and statusIndex 1 the row
						// matches.
						if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))
						{
							SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
								"AND SUBSTRING(" + dbTableTestaNso.TableName.ToUpper() + ".STATOORD, 8, 1) = '" + SQL_statusChar + "' "
								: "SUBSTRING(" + dbTableTestaNso.TableName.ToUpper() + ".STATOORD, 8, 1) = '" + SQL_statusChar + "' ");
						}
						else
						{
							SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
															"AND SUBSTR(" + dbTableTestaNso.TableName.ToUpper() + ".STATOORD, 8, 1) = '" + SQL_statusChar + "' "
															: "SUBSTR(" + dbTableTestaNso.TableName.ToUpper() + ".STATOORD, 8, 1) = '" + SQL_statusChar + "' ");
						}
					}
				}
				// Upper-casing both the column and the value makes the match case-insensitive but
				// still exact. For example, abc spa becomes 'ABC SPA'. The quotes are doubled
				// after upper-casing.
				if (!string.IsNullOrEmpty(filterValue.ragSoc))
				{
					SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
						"AND UPPER(" + dbTableTestaNso.TableName.ToUpper() + ".ENDPDESCR) = '" + EscapeSqlLiteral(filterValue.ragSoc.ToUpper()) + "' "
						: "UPPER(" + dbTableTestaNso.TableName.ToUpper() + ".ENDPDESCR) = '" + EscapeSqlLiteral(filterValue.ragSoc.ToUpper()) + "' ");
				}

				// Aggiungo il parametro di filtraggio
				if (!string.IsNullOrEmpty(SQL_where))
				{
					// In this branch SQL_where always holds at least the STATO clause, so the
					// WHERE keyword is always added.
					SQL_select = SQL_select + "WHERE " + SQL_where;
				}

				// Aggiungo la selezione degli ordinamenti
				if (filterValue.selDocRicezType == 0)
				{
					// The date sort column follows the same selDocRicezType choice as the date
					// filter, newest first.
					SQL_select = SQL_select + "ORDER BY " + dbTableTestaNso.TableName.ToUpper() + ".DATAORD DESC, ";
				}
				else if (filterValue.selDocRicezType == 1)
				{
					SQL_select = SQL_select + "ORDER BY " + dbTableTestaNso.TableName.ToUpper() + ".DTRICORD DESC, ";
				}
				// NUMORD ascending is the second sort key and orders rows that share a date.
				SQL_select = SQL_select + dbTableTestaNso.TableName.ToUpper() + ".NUMORD ASC ";

				// Aggiungo la selezione dei primi N che mi interessano su ulteriori DBMS
				if (dbTableTestaNso.dbConnection.DBMS.ToLower().Contains("mysql") ||
					dbTableTestaNso.dbConnection.DBMS.ToLower().Contains("postgresql") ||
					dbTableTestaNso.dbConnection.DBMS.ToLower().Contains("sqlite") ||
					dbTableTestaNso.dbConnection.DBMS.ToLower().Contains("mariadb"))
				{
					// Son compatibili con LIMIT 
					SQL_select = SQL_select + "LIMIT " + filterValue.numtoshow.ToString() + " ";
				}
				else if (dbTableTestaNso.dbConnection.DBMS.ToLower().Contains("db2"))
				{
					// LIMIT for the four engines above and FETCH FIRST for DB2 are both appended
					// after ORDER BY. Apart from SQL Server's TOP and the Oracle wrapper below, a
					// DBMS name matching none of these checks gets no row cap.
					SQL_select = SQL_select + "FETCH FIRST " + filterValue.numtoshow.ToString() + " ROWS ONLY ";
				}

				// Aggiungo la selezione dei primi N che mi interessano per il DBMS Oracle
				if (dbTableTestaNso.dbConnection.DBMS.ToLower().Contains("oracle"))
				{   // In Oracle il number rows si passa dopo ORDER BY
					// ROWNUM is set before sorting, so the ordered query is wrapped first. With
					// numtoshow 50 the result is SELECT * FROM (SELECT … ORDER BY …) WHERE ROWNUM
					// <= 50, which takes the first 50 rows after sorting.
					SQL_select = "SELECT * FROM (" + SQL_select + ") WHERE ROWNUM <= " + filterValue.numtoshow.ToString() + " ";
				}

			}
			else
			{ // NON mostro la tab NSO
				// recupero l'xml dal database ma senza lo stream del file xml in fattura
				// questo per ridurre i tempi di caricamento visto che va a leggere blob da database e
				// quando è tanto son 1mb di dati
				dbTableTestaXml.SetSelectExcludedFields("FILEXML", true);
				// Aggiungo la selezione dei primi N che mi interessano
				if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))
				{   // In Sql Server il number rows si passa prima dei campi
					// Same TOP placement as in the NSO branch, checked on the invoice table's
					// connection.
					SQL_select = SQL_select + "TOP " + filterValue.numtoshow.ToString() + " ";
				}
				// Aggiungo la selezione passando i parametri di filtraggio
				string SQL_where = "";
				// Tab 3 lists notifications: the field list comes from dbTableJoinNotif, and each
				// note row is joined to its invoice header through IDTESTATA.
				if (filterValue.tabselected == 3)
				{
					// join left con la tabella testaxml per visualizzare le notifiche
					if (dbTableNoteXml.dbConnection.DBMS.ToLower().Contains("oracle") && (dbTableNoteXml.dbConnection.DBMSVER.StartsWith("8") || dbTableNoteXml.dbConnection.DBMSVER.StartsWith("08")))
					{
						// In alcune versioni obsolete di Oracle non sono supportate le join
						SQL_select = SQL_select + dbTableJoinNotif.GetFieldListForSelect() + "FROM " + dbTableNoteXml.TableName.ToUpper() + ", " + dbTableTestaXml.TableName.ToUpper() + " ";
						// Outer-join form for Oracle versions whose DBMSVER starts with 8 or 08.
						// The (+) marks the header side as optional. The clause ends in "AND ", so
						// the STATO clause added below completes it.
						SQL_where = SQL_where + dbTableNoteXml.TableName.ToUpper() + ".IDTESTATA = " + dbTableTestaXml.TableName.ToUpper() + ".IDTESTATA(+) AND ";
					}
					else
					{
						// A LEFT JOIN keeps notes that have no matching header; the header columns
						// of those rows are null.
						SQL_select = SQL_select + dbTableJoinNotif.GetFieldListForSelect() + "FROM " + dbTableNoteXml.TableName.ToUpper() + " LEFT JOIN " + dbTableTestaXml.TableName.ToUpper() + " ON " + dbTableNoteXml.TableName.ToUpper() + ".IDTESTATA = " + dbTableTestaXml.TableName.ToUpper() + ".IDTESTATA ";
					}
				}
				else if (filterValue.tabselected == 2 || filterValue.tabselected == 4 ||
					filterValue.tabselected == 1 || filterValue.tabselected == 5 || filterValue.tabselected == 7)
				{
					// Each field not excluded from the select is written with its table as prefix
					// and given an alias that joins table and field names without a dot. For a
					// table T and field NUMFAT the item is T.NUMFAT AS TNUMFAT.
					foreach (AlmeDex.OBVARIX.Database.FieldClass ogg_field in dbTableTestaXml.Fields)
					{
						if (!ogg_field.ExcludedFromSelect)
						{
							// Ogni campo viene reso con il nome della tabella come prefisso, per distinguere colonne con lo stesso nome
							SQL_select = SQL_select + dbTableTestaXml.TableName.ToUpper() + "." + ogg_field.Name.ToUpper() + " AS " + dbTableTestaXml.TableName.ToUpper() + ogg_field.Name.ToUpper() + ", ";
						}
					}
					// Removes the ", " left after the last field, before FROM is appended.
					SQL_select = SQL_select.Substring(0, SQL_select.Length - 2);
					SQL_select = SQL_select + " FROM " + dbTableTestaXml.TableName.ToUpper() + " ";
				}
				else
				{ // Tutti i campi da tabXml.xml
					// Tab 0 and any tab number not named above take the table's standard field
					// list.
					SQL_select = SQL_select + dbTableTestaXml.AllSelectFieldList() + " FROM " + dbTableTestaXml.TableName.ToUpper() + " ";
				}

				// For tab 3 the STATO = 'S' test applies to the note row; for other tabs it
				// applies to the invoice header. After this, SQL_where is not empty.
				SQL_where = SQL_where +
					(filterValue.tabselected == 3 ?
					  dbTableNoteXml.TableName.ToUpper() + ".STATO = 'S' " : // Stato della notifica
					  dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' ");
				// Tab 1 drops the four TIPO codes TD16 to TD19. Each test starts with " AND "
				// because the STATO clause ends with a space.
				if (filterValue.tabselected == 1)
				{
					SQL_where = SQL_where + " AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPO <> 'TD17' AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPO <> 'TD18' AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPO <> 'TD19' AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPO <> 'TD16' ";
				}
				else if (filterValue.tabselected == 7)
				{// AUTOFATTURE
					// Tab 7 keeps only those four codes. The parentheses keep the ORs from binding
					// with the ANDs around them.
					SQL_where = SQL_where + " AND (" + dbTableTestaXml.TableName.ToUpper() + ".TIPO = 'TD17' OR " + dbTableTestaXml.TableName.ToUpper() + ".TIPO = 'TD18' OR " + dbTableTestaXml.TableName.ToUpper() + ".TIPO = 'TD19' OR " + dbTableTestaXml.TableName.ToUpper() + ".TIPO = 'TD16') ";
				}
				else if (filterValue.tabselected == 4)
				{
					// On tab 4, onlyAutoInvoiceFR switches between keeping only the four codes and
					// excluding them, using the same clauses as tabs 7 and 1.
					if (filterValue.onlyAutoInvoiceFR)
					{
						SQL_where = SQL_where + " AND (" + dbTableTestaXml.TableName.ToUpper() + ".TIPO = 'TD17' OR " + dbTableTestaXml.TableName.ToUpper() + ".TIPO = 'TD18' OR " + dbTableTestaXml.TableName.ToUpper() + ".TIPO = 'TD19' OR " + dbTableTestaXml.TableName.ToUpper() + ".TIPO = 'TD16') ";
					}
					else
					{
						SQL_where = SQL_where + " AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPO <> 'TD17' AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPO <> 'TD18' AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPO <> 'TD19' AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPO <> 'TD16' ";
					}
				}
				// With selDocRicezType 0 the dates filter DATAFAT and the numbers filter NUMFAT.
				// With 1 they filter DTRICFAT and NUMPROT. Any other value filters neither dates
				// nor numbers here, unlike the NSO branch, where the number range is always
				// applied.
				if (filterValue.selDocRicezType == 0)
				{       // Data fattura
					if (!string.IsNullOrEmpty(filterValue.fromDate))
					{
						SQL_where = SQL_where + "AND " + dbTableTestaXml.TableName.ToUpper() + ".DATAFAT >= '" + EscapeSqlLiteral(filterValue.fromDate) + "' ";
					}
					if (!string.IsNullOrEmpty(filterValue.toDate))
					{
						SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
							"AND " + dbTableTestaXml.TableName.ToUpper() + ".DATAFAT <= '" + EscapeSqlLiteral(filterValue.toDate) + "' "
							: dbTableTestaXml.TableName.ToUpper() + ".DATAFAT <= '" + EscapeSqlLiteral(filterValue.toDate) + "' ");
					}
					if (!string.IsNullOrEmpty(filterValue.fromNumber))
					{
						SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
							"AND " + dbTableTestaXml.TableName.ToUpper() + ".NUMFAT >= '" + EscapeSqlLiteral(filterValue.fromNumber) + "' "
							: dbTableTestaXml.TableName.ToUpper() + ".NUMFAT >= '" + EscapeSqlLiteral(filterValue.fromNumber) + "' ");
					}
					if (!string.IsNullOrEmpty(filterValue.toNumber))
					{
						SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
							"AND " + dbTableTestaXml.TableName.ToUpper() + ".NUMFAT <= '" + EscapeSqlLiteral(filterValue.toNumber) + "' "
							: dbTableTestaXml.TableName.ToUpper() + ".NUMFAT <= '" + EscapeSqlLiteral(filterValue.toNumber) + "' ");
					}
				}
				else if (filterValue.selDocRicezType == 1)
				{
					// Same bounds as above, on the DTRICFAT column.
					if (!string.IsNullOrEmpty(filterValue.fromDate))
					{
						SQL_where = SQL_where + "AND " + dbTableTestaXml.TableName.ToUpper() + ".DTRICFAT >= '" + EscapeSqlLiteral(filterValue.fromDate) + "' ";
					}
					if (!string.IsNullOrEmpty(filterValue.toDate))
					{
						SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
							"AND " + dbTableTestaXml.TableName.ToUpper() + ".DTRICFAT <= '" + EscapeSqlLiteral(filterValue.toDate) + "' "
							: dbTableTestaXml.TableName.ToUpper() + ".DTRICFAT <= '" + EscapeSqlLiteral(filterValue.toDate) + "' ");
					}
					// With selDocRicezType 1 the number range applies to NUMPROT instead of
					// NUMFAT.
					if (!string.IsNullOrEmpty(filterValue.fromNumber))
					{
						SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
							"AND " + dbTableTestaXml.TableName.ToUpper() + ".NUMPROT >= '" + EscapeSqlLiteral(filterValue.fromNumber) + "' "
							: dbTableTestaXml.TableName.ToUpper() + ".NUMPROT >= '" + EscapeSqlLiteral(filterValue.fromNumber) + "' ");
					}
					if (!string.IsNullOrEmpty(filterValue.toNumber))
					{
						SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
							"AND " + dbTableTestaXml.TableName.ToUpper() + ".NUMPROT <= '" + EscapeSqlLiteral(filterValue.toNumber) + "' "
							: dbTableTestaXml.TableName.ToUpper() + ".NUMPROT <= '" + EscapeSqlLiteral(filterValue.toNumber) + "' ");
					}
				}

				// Tab 0 keeps TIPOREG 'V' rows, applies its own status mapping, and always
				// requires the first six STATOFAT characters to be "000000".
				if (filterValue.tabselected == 0)
				{
					// Aggiungo le chiamate alle funzioni dei vari filtri
					SQL_where = SQL_where + "AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' ";
					if (filterValue.statusIndex >= 1)
					{
						// Cases 1 to 3 test characters 8 and 7 of STATOFAT; cases 4 and 5 take the
						// fragment from GetExportXmlSql(false) and GetExportXmlSql(true). Other
						// indexes add nothing.
						switch (filterValue.statusIndex)
						{
							case 1:		
								if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))    SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 8, 1) = '3' " : "SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 8, 1) = '3' ");
								else                                                                       SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 8, 1) = '3' " : "SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 8, 1) = '3' ");
								break;
							case 2:	
								if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))    SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 7, 1) = '3' " : "SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 7, 1) = '3' ");
								else                                                                       SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 7, 1) = '3' " : "SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 7, 1) = '3' ");
								break;
							case 3:	
								if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))    SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 7, 1) <> '3' " : "SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 7, 1) <> '3' ");
								else                                                                       SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 7, 1) <> '3' " : "SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 7, 1) <> '3' ");
								break;
							// The next clause appended after this fragment starts with AND, so the
							// text returned by GetExportXmlSql must end with a separator.
							case 4:	SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND " + GetExportXmlSql(false) : GetExportXmlSql(false)); break;
							case 5:	SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND " + GetExportXmlSql(true) : GetExportXmlSql(true)); break;
						}
					}
					// filtro per le sole fatture PA
					if (filterValue.onlyFattPA) SQL_where += "AND FATPA_SN = 'S' ";
					// Example: STATOFAT "00000030" passes this test, because its first six
					// characters are zeros, and with statusIndex 2 it also matches, because
					// character 7 is '3'.
					if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))
					{	// funzione SQLServer
						SQL_where = SQL_where + "AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 1, 6) = '000000' ";
					}
					else
					{	// funzione generica
						SQL_where = SQL_where + "AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 1, 6) = '000000' ";
					}
				}
				else
				{   // Aggiungo le chiamate alle funzioni dei vari filtri
					// Tabs 1, 2, 5 and 7 share the statusIndex switch below, after each adds its
					// own fixed clauses.
					if (filterValue.tabselected == 1 || filterValue.tabselected == 2 || filterValue.tabselected == 5 || filterValue.tabselected == 7)
					{
						// Tab 5 keeps TIPOREG 'V' rows whose sixth STATOFAT character is '4' or
						// '8'. Its status filter below is then ANDed on top, so an index that
						// needs another sixth character, such as 3 ('0'), returns no rows.
						if (filterValue.tabselected == 5)
						{
							SQL_where = SQL_where + "AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' ";
							if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))    SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND (SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '4' OR SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '8') " : "(SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '4' OR SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '8') ");
							else                                                                       SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND (SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '4' OR SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '8') " : "(SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '4' OR SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '8') ");
						}
						else if (filterValue.tabselected == 1)
						{
							// Tab 1 keeps FATPA_SN 'N' and tab 2 keeps 'S', both with TIPOREG 'V'.
							SQL_where = SQL_where + "AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".FATPA_SN = 'N' ";
						}
						else if (filterValue.tabselected == 2)
						{
							SQL_where = SQL_where + "AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".FATPA_SN = 'S' ";
						}
						else if (filterValue.tabselected == 7)
						{
							SQL_where = SQL_where + "AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' ";
						}

						// There is no statusIndex >= 1 guard here: index 0, or any value without a
						// case, simply matches no case. Case 1 tests character 7, and cases 2 to 8
						// test character 6 of STATOFAT.
						switch (filterValue.statusIndex)
						{
							// Character 7 equal to '3'. For example, "00000030" matches.
							case 1:
								if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server")) SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 7, 1) = '3' " : "SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 7, 1) = '3' ");
								else                                                             SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 7, 1) = '3' " : "SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 7, 1) = '3' ");
								break;
							// Any sixth character other than '0'; case 3 below is its exact
							// complement.
							case 2:
								if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server")) SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) <> '0' " : "SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) <> '0' ");
								else                                                             SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) <> '0' " : "SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) <> '0' ");
								break;
							case 3:
								if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server")) SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '0' " : "SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '0' ");
								else                                                             SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '0' " : "SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '0' ");
								break;
							case 4:
								if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server")) SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '3' " : "SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '3' ");
								else                                                             SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '3' " : "SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '3' ");
								break;
							// Either of two sixth-character values. The parentheses keep the OR
							// inside the surrounding AND chain.
							case 5:
								if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server")) SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND (SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '2' OR SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '5') " : "(SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '2' OR SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '5') ");
								else                                                             SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND (SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '2' OR SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '5') " : "(SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '2' OR SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '5')  ");
								break;
							case 6:
								if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server")) SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '1' " : "SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '1' ");
								else                                                             SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '1' " : "SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '1' ");
								break;
							case 7:
								if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server")) SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND ((SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '4') OR (SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '7')) " : "((SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '4')OR (SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '7')) ");
								else                                                             SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND ((SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '4') OR (SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '7')) " : "((SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '4')OR (SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '7')) ");
								break;
							case 8:
								if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server")) SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '8' " : "SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '8' ");
								else                                                             SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '8' " : "SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '8' ");
								break;
							// Index 9 depends on the tab: tab 2 tests character 5 for '3', while
							// tabs 1, 5 and 7 use GetExportXmlSql(false).
							case 9:
								if (filterValue.tabselected == 2)
								{
									if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))  SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND (SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 1) = '3') " : "(SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 1) = '3') ");
									else                                                              SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND (SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 1) = '3') " : "(SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 1) = '3') ");
								}
								else    SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND " + GetExportXmlSql(false) : GetExportXmlSql(false));
								break;
							// Same split as case 9: tab 2 tests character 5 for '2', the other
							// tabs use GetExportXmlSql(true).
							case 10:
								if (filterValue.tabselected == 2)
								{
									if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server")) SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND (SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 1) = '2') " : "(SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 1) = '2') ");
									else                                                             SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND (SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 1) = '2') " : "(SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 1) = '2') ");
								}
								else    SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND " + GetExportXmlSql(true) : GetExportXmlSql(true));
								break;
							// Indexes 11 and 12 filter only on tab 2; on tabs 1, 5 and 7 the break
							// leaves SQL_where unchanged.
							case 11:
								if (filterValue.tabselected != 2) break;
									if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server")) SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND (SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '5') " : "(SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '5') ");
									else                                                             SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND (SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '5') " : "(SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '5') ");
								break;
							case 12:
								if (filterValue.tabselected != 2) break;
									if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server")) SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND (SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 1) = '6') " : "(SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 1) = '6') ");
									else                                                             SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND (SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 1) = '6') " : "(SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 1) = '6') ");
								break;
							// Indexes 13 and 14 call GetExportXmlSql on every tab of this group,
							// including tab 2.
							case 13:	SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND " + GetExportXmlSql(false) : GetExportXmlSql(false)); break;
							case 14:
								SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND " + GetExportXmlSql(true) : GetExportXmlSql(true));
								break;
						}
					}
					// Tab 3 filters on the note status STATONOT: index 1 keeps '0' or '2', index 2
					// keeps '3', and other indexes add nothing.
					if (filterValue.tabselected == 3)
					{
						if (filterValue.statusIndex >= 1)
						{
							if (filterValue.statusIndex == 1)
							{
								SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
									"AND (" + dbTableNoteXml.TableName.ToUpper() + ".STATONOT = '0' OR " + dbTableNoteXml.TableName.ToUpper() + ".STATONOT = '2') " :
									"(" + dbTableNoteXml.TableName.ToUpper() + ".STATONOT = '0' OR " + dbTableNoteXml.TableName.ToUpper() + ".STATONOT = '2') ");
							}
							if (filterValue.statusIndex == 2)
							{
								SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
									"AND " + dbTableNoteXml.TableName.ToUpper() + ".STATONOT = '3' " :
									dbTableNoteXml.TableName.ToUpper() + ".STATONOT = '3' ");
							}
						}
					}
					else if (filterValue.tabselected == 4)
					{
						// Tab 4 keeps TIPOREG 'A' rows, where the other invoice tabs keep 'V'. Its
						// status tests use characters 3 and 4 of STATOFAT.
						SQL_where = SQL_where + "AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'A' ";
						// When SPPuser is set, only rows whose UTENTEFR equals it exactly are
						// kept.
						if (!string.IsNullOrEmpty(filterValue.SPPuser))
						{
							SQL_where = SQL_where + "AND " + dbTableTestaXml.TableName.ToUpper() + ".UTENTEFR = '" + EscapeSqlLiteral(filterValue.SPPuser) + "' ";
						}
						// Each index is tested with its own if, but at most one matches, so only
						// one status clause is added.
						if (filterValue.statusIndex >= 1)
						{
							if (filterValue.statusIndex == 1)
							{
								// da contabilizzare
								if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))
								{
									SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
										"AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '0' AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) <> '2' " :
										"SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '0' AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) <> '2' ");
								}
								else
								{
									SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
										"AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '0' AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) <> '2' " :
										"SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '0' AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) <> '2' ");
								}
							}
							if (filterValue.statusIndex == 2)
							{	// contabilizzata
								if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))
								{
									SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
										"AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '3' " :
										"SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '3' ");
								}
								else
								{
									SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
										"AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '3' " :
										"SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '3' ");
								}
							}
							if (filterValue.statusIndex == 3)
							{	// in presentazione
								if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))
								{
									SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
									"AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '0' AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '3' " :
										"SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '0' AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '3' ");
								}
								else
								{
									SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
										"AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '0' AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '3' " :
										"SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '0' AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '3' ");
								}
							}
							if (filterValue.statusIndex == 4)
							{	// invio in contabilita
								if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))
								{
									SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
										"AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '0' AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '2' " :
										"SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '0' AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '2' ");
								}
								else
								{
									SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
										"AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '0' AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '2' " :
										"SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '0' AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '2' ");
								}

							}
							// Index 5 tests only character 3 = '0', so it also returns the rows
							// that indexes 1, 3 and 4 select.
							if (filterValue.statusIndex == 5)
							{   // confermato per contab
								if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))
								{
									SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
										"AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '0' " :
										"SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '0' ");
								}
								else
								{
									SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
										"AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '0' " :
										"SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '0' ");
								}
							}
							// ConfigData.ConfermaDaContabilizzare shifts the later indexes. When
							// it is true, 6 tests character 4 = '0', 7 uses GetExportXmlSql(false)
							// and 8 uses GetExportXmlSql(true). When it is false, 6 and 7 take
							// those two fragments, and index 8 adds nothing.
							if ((ConfigData.ConfermaDaContabilizzare && filterValue.statusIndex == 6))
							{	// presa in carico
								if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))
								{
									SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
										"AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '0' " :
										"SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '0' ");
								}
								else
								{
									SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
										"AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '0' " :
										"SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '0' ");
								}
							}
							if ((!ConfigData.ConfermaDaContabilizzare && filterValue.statusIndex == 6) ||
								 (ConfigData.ConfermaDaContabilizzare && filterValue.statusIndex == 7))
							{   // in lavorazione
								SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND " + GetExportXmlSql(false) : GetExportXmlSql(false));
							}
							if ((!ConfigData.ConfermaDaContabilizzare && filterValue.statusIndex == 7) ||
								 (ConfigData.ConfermaDaContabilizzare && filterValue.statusIndex == 8))
							{   // lavorate
								SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ? "AND " + GetExportXmlSql(true) : GetExportXmlSql(true));
							}
						}
					}
				}

				// The company name filter always uses the invoice header's RAGIONESOC. On tab 3,
				// notes without a matching header have a null RAGIONESOC, so the equality drops
				// them.
				if (!string.IsNullOrEmpty(filterValue.ragSoc))
				{
					SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
						"AND UPPER(" + dbTableTestaXml.TableName.ToUpper() + ".RAGIONESOC) = '" + EscapeSqlLiteral(filterValue.ragSoc.ToUpper()) + "' "
						: "UPPER(" + dbTableTestaXml.TableName.ToUpper() + ".RAGIONESOC) = '" + EscapeSqlLiteral(filterValue.ragSoc.ToUpper()) + "' ");
				}

				// The VAT number and REGIVA filters use exact, case-sensitive literals as typed,
				// with their quotes doubled.
				if (!string.IsNullOrEmpty(filterValue.PIVA))
				{
					SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
						"AND " + dbTableTestaXml.TableName.ToUpper() + ".PIVA = '" + EscapeSqlLiteral(filterValue.PIVA) + "' "
						: dbTableTestaXml.TableName.ToUpper() + ".PIVA = '" + EscapeSqlLiteral(filterValue.PIVA) + "' ");
				}

				if (!string.IsNullOrEmpty(filterValue.regiva_cod))
				{
					SQL_where = SQL_where + (!(string.IsNullOrEmpty(SQL_where)) ?
						"AND " + dbTableTestaXml.TableName.ToUpper() + ".REGIVA = '" + EscapeSqlLiteral(filterValue.regiva_cod) + "' "
						: dbTableTestaXml.TableName.ToUpper() + ".REGIVA = '" + EscapeSqlLiteral(filterValue.regiva_cod) + "' ");
				}

				// Aggiungo il parametro di filtraggio
				if (!string.IsNullOrEmpty(SQL_where))
				{
					// SQL_where is never empty here, so WHERE is always added. ORDER BY DATAFAT
					// DESC, NUMFAT ASC then follows on every non-NSO tab, including tab 3 and
					// selDocRicezType 1.
					SQL_select = SQL_select + "WHERE " + SQL_where;
				}

				// Aggiungo la selezione degli ordinamenti
				SQL_select = SQL_select + "ORDER BY " + dbTableTestaXml.TableName.ToUpper() + ".DATAFAT DESC, " + dbTableTestaXml.TableName.ToUpper() + ".NUMFAT ASC ";

				// Aggiungo la selezione dei primi N che mi interessano su ulteriori DBMS
				if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("mysql") ||
						 dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("postgresql") ||
						 dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sqlite") ||
						 dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("mariadb"))
				{
					// Son compatibili con LIMIT 
					SQL_select = SQL_select + "LIMIT " + filterValue.numtoshow.ToString() + " ";
				}
				else if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("db2"))
				{
					// The row cap follows the same DBMS rules as in the NSO branch, and is placed
					// after ORDER BY.
					SQL_select = SQL_select + "FETCH FIRST " + filterValue.numtoshow.ToString() + " ROWS ONLY ";
				}

				// Aggiungo la selezione dei primi N che mi interessano per il DBMS Oracle
				if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("oracle"))
				{   // In Oracle il number rows si passa dopo ORDER BY
					// The ordered query is wrapped so that ROWNUM limits the rows after sorting,
					// as in the NSO branch.
					SQL_select = "SELECT * FROM (" + SQL_select + ") WHERE ROWNUM <= " + filterValue.numtoshow.ToString() + " ";
				}
			}//-parte elenco fatture

			// The full statement, with every filter value in it, is written to the log at
			// information level.
			DPSLogger.WriteLog(DPSLogger.LogLevel.INFORMATION, "Selezione fatture per cruscotto, sql = " + SQL_select);
			// Trace line with a millisecond timestamp, for example [05-03-2024 14:07:09.123]; the
			// caller runs the returned string.
			System.Diagnostics.Trace.WriteLine("[" + System.DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - GetSQLInvoice invoice select = " + SQL_select);
			return SQL_select;
		}
	}
}
