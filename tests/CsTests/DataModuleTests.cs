/*
 * Checks the library's data module directly, without the dashboard window: creating and upgrading
 * the tables on SQLite and on a MariaDB server reached by ODBC, reading back configuration,
 * counters, invoice queries and the year list, the invoice status digit rules, user checks, and
 * reading the ERP host tables. Each test opens a fresh SQLite file through Open, which creates the
 * tables, and then adds the rows it needs; only the ODBC case shares a server database, which it
 * drops and recreates first.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text.RegularExpressions;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Database;
using Xunit;
using S = AlmeDex.OBVARIX.DashBoard.Common.InvoiceStatus;

namespace CsTests
{
  /// <summary>DataModule opened as 005's MainDllUtl opens it: a CConfigData from the PARAM values, then OpenConnection.</summary>
  [Collection("Database")]
  public class DataModuleTests
  {
    /// <summary>
    /// The order matches the table objects listed in the release test, which compares the names in
    /// this order.
    /// </summary>
    static readonly string[] Tables = { "CFGFATEL", "PECCFG", "TESTAXML", "RIGHEXML", "NOTEXML", "FEPEMAIL", "FEPIMPFE", "FEPCONSERVH", "FEPTESTANSO", "FEPUSERS" };

    static string NewSqliteFile() => Path.Combine(Path.GetTempPath(), "cstests-dm-" + Guid.NewGuid().ToString("N") + ".db3");

    /// <summary>
    /// OpenConnection must return 0 with table creation on; each call builds a new DataModule on
    /// the connection string it is given.
    /// </summary>
    static DataModule Open(string connStr, DBConnType type = DBConnType.SQLITE, bool standAlone = true)
    {
      // the folder MainDll.LibraryInit makes for the release-step log before it opens the data
      Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\AlmeDexOBVARIX\DPSLogger");
      var dm = new DataModule(new DataModule.CConfigData { ConnType = type, ODBCDitta = connStr, CodDitta = "T1", IsStandAlone = standAlone });
      Assert.Equal(0, dm.OpenConnection(createTables: true, isStandAlone: standAlone));
      return dm;
    }

    /// <summary>
    /// The release number is the NDATA of the CFGFATEL row with CODICE 99999.
    /// </summary>
    static int Release(DataModule dm) => Convert.ToInt32(dm.dbTableCfg.Select2("CODICE = 99999").GetCurrentItem().GetFieldValue("NDATA"));

    [Theory]
    [InlineData(DBConnType.SQLITE)]
    [InlineData(DBConnType.ODBC)]
    public void NewDatabaseGetsEveryTableAtRelease54AndASecondOpenUpgradesNothing(DBConnType type)
    {
      string connStr = type == DBConnType.SQLITE ? NewSqliteFile() : DatabaseFixture.MariaDb;
      // On the shared server every table is dropped first, so the first Open really creates them
      // rather than finding earlier ones.
      if (type == DBConnType.ODBC)
      {
        var c = new DBConnection { ConnectionType = type, ConnectionString = connStr };
        Assert.Equal(0, c.Connect(false));
        new DBTableObj { dbConnection = c }.ExecuteNoQuery("DROP TABLE IF EXISTS " + string.Join(", ", Tables));
      }
      DataModule dm = Open(connStr, type);
      var names = new List<string>();
      foreach (var t in new[] { dm.dbTableCfg, dm.dbTablePECCfg, dm.dbTableTestaXml, dm.dbTableRigheXml, dm.dbTableNoteXml, dm.dbTableFepEml, dm.dbTableFEImpotLog, dm.dbTableConserVH, dm.dbTableTestaNso, dm.dbTableUsers })
        if (t.TableExists() == 0)
          names.Add(t.TableName);
      Assert.Equal(Tables, names.ToArray());
      Assert.Equal(54, Release(dm));
      int cfgRows = dm.dbTableCfg.Select().Count;

      DataModule again = Open(connStr, type);
      // Opening the same database a second time queues no upgrade SQL and adds no configuration
      // rows.
      Assert.Empty(again.dbConnection1.UpdateRelease.UpdRelSql);
      Assert.Equal(54, Release(again));
      Assert.Equal(cfgRows, again.dbTableCfg.Select().Count);
    }

    [Fact]
    public void GetCfgFromDBReadsBackTheStoredConfiguration()
    {
      DataModule dm = Open(NewSqliteFile());
      dm.dbTablePECCfg.SetFieldValue("IMAPSRV1", "imap.example.test");
      dm.dbTablePECCfg.SetFieldValue("IMAPPORT1", 993);
      dm.dbTablePECCfg.SetFieldValue("SRVPWD1", "segreta");
      Assert.Equal(0, dm.dbTablePECCfg.Insert());
      Assert.Equal(0, dm.InsertCfgRec(DataModule.CFGMAXRECORDSHOW, "", 250));
      // UpdateCfgRec with the value 1 is what makes UseVARHUB true when the configuration is read
      // back.
      Assert.Equal(0, dm.UpdateCfgRec(DataModule.CFGENABLEVARHUB, null, 1));

      var cfg = new DataModule.CConfigData();
      cfg.GetCfgFromDB(dm, true);
      Assert.Equal("imap.example.test", cfg.ImapSrv1);
      Assert.Equal(993, cfg.ImapPort1);
      Assert.Equal("segreta", cfg.SrvPwd1);
      Assert.Equal(250, cfg.NumMaxRecordShow);
      Assert.True(cfg.UseVARHUB);
      // CodDitta comes from the configuration the module was opened with, T1.
      Assert.Equal("T1", cfg.CodDitta);
      // the password column is written encrypted
      IDataReader r = null;
      Assert.Equal(0, dm.dbTablePECCfg.ExecuteQuery("SELECT SRVPWD1 FROM PECCFG", ref r));
      Assert.True(r.Read());
      // The stored value must differ from the plain text; GetCfgFromDB gives back the plain text,
      // as asserted above.
      Assert.NotEqual("segreta", r.GetString(0).Trim());
      r.Close();
    }

    [Fact]
    public void GetNumberGivesDistinctGrowingIdsInsideATransaction()
    {
      DataModule dm = Open(NewSqliteFile());
      IDbTransaction tr = dm.dbConnection1.StartTransaction();
      // Both numbers come from counter 1 inside one open transaction; the third is taken after the
      // commit and must be larger still.
      long first = dm.GetNumber(1, tr), second = dm.GetNumber(1, tr);
      dm.dbConnection1.DoCommit(ref tr);
      long third = dm.GetNumber(1);
      Assert.True(first > 0 && second > first && third > second, first + " " + second + " " + third);
      // On a new file counter 0 starts at 1, and the test expects -1 for kind 9.
      Assert.Equal(1, dm.GetNumber(0));
      Assert.Equal(-1, dm.GetNumber(9));
    }

    static void AddInvoice(DataModule dm, string numfat, string tiporeg, string fatpa, string datafat, string dtricfat = "")
    {
      var t = dm.dbTableTestaXml;
      // Fields are cleared first so that values from the previous insert do not carry over to this
      // row.
      t.ClearAllFieldsValue();
      t.SetFieldValue("IDTESTATA", dm.GetNumber(0));
      t.SetFieldValue("NUMFAT", numfat);
      t.SetFieldValue("TIPOREG", tiporeg);
      t.SetFieldValue("FATPA_SN", fatpa);
      t.SetFieldValue("TIPO", "TD01");
      t.SetFieldValue("DATAFAT", datafat);
      t.SetFieldValue("DTRICFAT", dtricfat);
      t.SetFieldValue("STATO", "S");
      t.SetFieldValue("STATOFAT", "00000000");
      Assert.Equal(0, t.Insert());
    }

    static List<string> Numbers(DataModule dm, int tab, int dateType)
    {
      // Only the tab, the date type and a from date are set on the filter; the number is read from
      // the TESTAXMLNUMFAT alias and trimmed.
      string sql = dm.GetSQLInvoice(new CFilterValue { tabselected = tab, selDocRicezType = dateType, fromDate = "20240101" });
      var found = new List<string>();
      IDataReader r = null;
      Assert.Equal(0, dm.dbTableTestaXml.ExecuteQuery(sql, ref r));
      while (r.Read())
        found.Add(r["TESTAXMLNUMFAT"].ToString().Trim());
      r.Close();
      return found;
    }

    [Fact]
    public void GetSQLInvoiceReturnsTheInvoicesOfTheTabAndFilterOnly()
    {
      DataModule dm = Open(NewSqliteFile());
      AddInvoice(dm, "B2B-1", "V", "N", "20240110");
      AddInvoice(dm, "B2B-OLD", "V", "N", "20231231");
      AddInvoice(dm, "PA-1", "V", "S", "20240111");
      AddInvoice(dm, "FR-1", "A", "N", "20231220", "20240115");
      Assert.Equal(new[] { "B2B-1" }, Numbers(dm, 1, (int)KindOfView.Invoice));
      Assert.Equal(new[] { "PA-1" }, Numbers(dm, 2, (int)KindOfView.Invoice));
      // FR-1's invoice date falls before the from date, but its received date does not; with the
      // supplier date type it is still found, so that view filters on DTRICFAT.
      Assert.Equal(new[] { "FR-1" }, Numbers(dm, 4, (int)KindOfView.SupplierInvoice));
    }

    [Fact]
    public void TheStandAloneYearListGivesTheInvoiceYears()
    {
      DataModule dm = Open(NewSqliteFile());
      AddInvoice(dm, "B2B-1", "V", "N", "20240110");
      AddInvoice(dm, "B2B-OLD", "V", "N", "20231231");
      var years = new List<string>();
      Assert.Equal(0, dm.GetYearListStandAlone(ref years));
      // Distinct years come back newest first.
      Assert.Equal(new[] { "2024", "2023" }, years);
    }

    [Fact]
    public void InvoiceStatusSetsOneDigitPerPositionAndJudgesIt()
    {
      string st = "00000000";
      foreach (S.StatoFatturaIndex i in new[] { S.StatoFatturaIndex.Contabilizzata, S.StatoFatturaIndex.Contabilizzazione_Val, S.StatoFatturaIndex.Recapito,
                                                S.StatoFatturaIndex.Trasmissione, S.StatoFatturaIndex.Validazione_Val, S.StatoFatturaIndex.Firma_Val })
      {
        // Setting one position to Positivo puts '3' there and leaves the other seven digits of the
        // eight as they were.
        string set = S.SetStatus(st, S.ValoreStato.Positivo, i);
        Assert.Equal('3', S.GetStatus(set, i));
        Assert.Equal(7, set.Replace("3", "").Length);
      }
      // received: to post, then posted
      string toPost = S.SetStatus("", S.ValoreStato.TrattatoDalSistema, S.StatoFatturaIndex.Contabilizzazione_Val);
      Assert.Equal("00030000", toPost);
      Assert.True(S.IsInvoiceAccountable(toPost));
      Assert.False(S.IsInvoiceAccountable(S.SetStatus(toPost, S.ValoreStato.SetOn, S.StatoFatturaIndex.Contabilizzata)));
      Assert.False(S.IsInvoiceAccountable(S.SetStatus(toPost, S.ValoreStato.StatoContabilizzazione, S.StatoFatturaIndex.Contabilizzazione_Val)));
      // sent: rejected by the exchange system (NS) can be restored, delivered (RC) cannot
      string sent = S.SetStatus(st, S.ValoreStato.ConsegnatoAAruba, S.StatoFatturaIndex.Inviata_Val);
      S.NotificationItem ns = S.Notifications["NS"], rc = S.Notifications["RC"];
      // The first flag change of each notification is applied; after NS the invoice can still be
      // restored, after RC it cannot.
      Assert.True(S.IsInvoiceRestorable(S.SetStatus(sent, (S.ValoreStato)ns.FlagNewValues[0], (S.StatoFatturaIndex)ns.FlagToModifyIndex[0])));
      string delivered = S.SetStatus(sent, (S.ValoreStato)rc.FlagNewValues[0], (S.StatoFatturaIndex)rc.FlagToModifyIndex[0]);
      Assert.False(S.IsInvoiceRestorable(delivered));
      Assert.Equal('3', S.GetSentStatus(delivered));
      Assert.Equal(3, S.GetSignStatus(S.SetStatus(st, S.ValoreStato.TrattatoDalSistema, S.StatoFatturaIndex.Firma_Val)));
    }

    [Fact]
    public void CheckUserAcceptsTheRightPasswordOnly()
    {
      DataModule dm = Open(NewSqliteFile());
      // A new database already holds the FEPADMIN user with that same password; a wrong password
      // or an unknown user is refused.
      Assert.True(dm.CheckUser("FEPADMIN", "FEPADMIN"));
      Assert.False(dm.CheckUser("FEPADMIN", "wrong"));
      Assert.False(dm.CheckUser("NOBODY", "FEPADMIN"));
    }

    [Fact]
    public void TheHostTablesOfTheErpStubAreReadThroughDataModule()
    {
      DataModule dm = Open(NewSqliteFile());
      // The script path is taken three folders above the test binary's base directory.
      string script = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "stubs", "ErpDatabase", "erp.sql"));
      // Line comments are removed before splitting on ';', so that a ';' inside a comment cannot
      // cut a statement; blank pieces are skipped.
      foreach (string statement in Regex.Replace(script, "--.*", "").Split(';'))
        if (statement.Trim().Length > 0)
          Assert.Equal(0, dm.dbTableCliFo.ExecuteNoQuery(statement, true));
      Assert.Equal("C0001", dm.GetCodCliFromMovCo("2024000001"));
      Assert.Equal("VERDI SERVIZI SPA", dm.dbTableCliFo.Select("TIPO = 'F'")[0].GetFieldValue("RAGIONESOC").ToString());
      // The stub script adds two rows to the register table.
      Assert.Equal(2, dm.dbTableRegIva.Select().Count);
    }
  }
}
