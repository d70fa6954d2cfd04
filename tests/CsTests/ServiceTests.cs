using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using AlmeDex.OBVARIX.Rijndael;
using AlmeDex.OBVARIX.SyriRex;
using LorbeLor;
using Xunit;

namespace CsTests
{
  /// <summary>015's import service, driven as mono-service drives it (OnStart, then the timer's tick), and 005's
  /// iLibraryInit / iSetInvoiceToDB beneath it. The service's settings are where it reads them,
  /// %ProgramData%\AlmeDexOBVARIX\LorbeLor: what is there before is put back afterwards.</summary>
  [Collection("Database")]
  public class ServiceTests : IDisposable
  {
    static readonly string SvcDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "AlmeDexOBVARIX", "LorbeLor");
    readonly Dictionary<string, byte[]> saved = new Dictionary<string, byte[]>();
    readonly string work = Path.Combine(Path.GetTempPath(), "ServiceTests-" + Guid.NewGuid().ToString("N"));

    public ServiceTests()
    {
      Directory.CreateDirectory(SvcDir);
      foreach (string f in Directory.GetFiles(SvcDir))
      {
        saved[f] = File.ReadAllBytes(f);
        File.Delete(f);
      }
      Directory.CreateDirectory(work);
      // the release-step log's folder, which a new database's table creation writes into (installed from build/ProgramData)
      Directory.CreateDirectory(Path.Combine(SvcDir, "..", "DPSLogger"));
      RijndaelAlg.eKey = "";
    }

    public void Dispose()
    {
      foreach (string f in Directory.GetFiles(SvcDir))
        File.Delete(f);
      foreach (var f in saved)
        File.WriteAllBytes(f.Key, f.Value);
    }

    static string Invoice(string number) => XmlTests.Invoice.Replace("FT-7", number);

    /// <summary>The service's PARAM (company data only), for a SQLite file.</summary>
    static string SqliteParam(string file) => "<PARAM><CONTYPE>SQLITE</CONTYPE><STRDIT>" + file + "</STRDIT><USER>T</USER><KEY2></KEY2></PARAM>";

    /// <summary>The first column of each row of a query, through the ODBC driver as the service reads.</summary>
    static List<string> Column(string connStr, string sql)
    {
      var c = new DBConnection { ConnectionType = DBConnType.ODBC, ConnectionString = connStr };
      Assert.Equal(0, c.Connect(false));
      IDataReader r = null;
      Assert.Equal(0, new DBTableObj { dbConnection = c }.ExecuteQuery(sql, ref r));
      var values = new List<string>();
      while (r.Read())
        values.Add(Convert.ToString(r.GetValue(0)));
      r.Close();
      c.DisConnect();
      return values;
    }

    [Fact]
    public void TickImportsEachCompanysInvoicesOnceAndLeavesOrRejectsTheRest()
    {
      string c1 = Path.Combine(work, "c1"), c2 = Path.Combine(work, "c2");
      Directory.CreateDirectory(c1);
      Directory.CreateDirectory(c2);
      // company 1: a SQLite file through Debian's SQLite ODBC driver; company 2: MariaDB, without the tables yet
      string sqlite = "Driver=SQLite3;Database=" + Path.Combine(work, "c1.db3") + ";";
      var maria = new DBConnection { ConnectionType = DBConnType.ODBC, ConnectionString = DatabaseFixture.MariaDb };
      Assert.Equal(0, maria.Connect(false));
      new DBTableObj { dbConnection = maria }.ExecuteNoQuery("DROP TABLE IF EXISTS CFGFATEL, PECCFG, TESTAXML, RIGHEXML, NOTEXML, FEPEMAIL, FEPIMPFE, FEPCONSERVH, FEPTESTANSO, FEPUSERS");
      maria.DisConnect();
      var cfg = new ServiceCfg { TimerInterval = 60 };
      cfg.CompanyItems.Add(new CompanyItem(1, "Uno", sqlite, c1));
      cfg.CompanyItems.Add(new CompanyItem(2, "Due", DatabaseFixture.MariaDb, c2));
      cfg.Serialize(Path.Combine(SvcDir, Utility.SvcCfgXmlName));
      File.WriteAllText(Path.Combine(c1, "IT01234567890_00001.xml"), Invoice("A-1"));
      File.WriteAllText(Path.Combine(c1, "IT01234567890_00002.xml"), Invoice("A-2"));
      File.WriteAllText(Path.Combine(c1, "fattura.xml"), Invoice("A-3"));
      File.WriteAllText(Path.Combine(c2, "IT09876543210_00001.xml"), Invoice("B-1"));
      // one of company 1's invoices comes with an index file naming its accounting entry, the other with none
      string index = Path.Combine(c1, "IT01234567890_00002.xml.index");
      Assert.True(new AlmeDex.OBVARIX.Utilities.CXmlIndexFileBase { NumMovCo = "2024000002" }.SerializzaBase(index));

      var service = new DashBoardService();
      const BindingFlags Member = BindingFlags.Instance | BindingFlags.NonPublic;
      typeof(DashBoardService).GetMethod("OnStart", Member).Invoke(service, new object[] { new[] { "-d" } });
      // each worker waits this long before each company; a tick then runs as the timer runs it
      typeof(DashBoardService).GetField("m_delay", Member).SetValue(service, TimeSpan.Zero);
      MethodInfo tick = typeof(DashBoardService).GetMethod("TheTimer_Elapsed", Member);
      tick.Invoke(service, new object[] { null, null });

      Assert.Equal(new[] { "IT01234567890_00001|", "IT01234567890_00002|2024000002" },
        Column(sqlite, "SELECT NOMEXML || '|' || COALESCE(TRIM(NUMMOVCO), '') FROM TESTAXML ORDER BY NOMEXML").ToArray());
      Assert.Equal(new[] { "00", "00" }, Column(sqlite, "SELECT R.OPERAZIONE FROM RIGHEXML R JOIN TESTAXML T ON T.IDTESTATA = R.IDTESTATA").ToArray());
      Assert.Equal(new[] { "IT09876543210_00001" }, Column(DatabaseFixture.MariaDb, "SELECT NOMEXML FROM TESTAXML").ToArray());
      Assert.Single(Column(DatabaseFixture.MariaDb, "SELECT IDRIGA FROM RIGHEXML"));
      // imported files are deleted, their index files left; the badly named one is logged (-10) and left where it is
      Assert.Equal(new[] { index, Path.Combine(c1, "fattura.xml") }, Directory.GetFiles(c1).OrderBy(f => f, StringComparer.Ordinal));
      Assert.Equal(new[] { "-10" }, Column(sqlite, "SELECT RETCOD FROM FEPIMPFE WHERE NOMEXML = 'fattura.xml'").ToArray());
      Assert.Contains("non-compliant file name (fattura.xml)", File.ReadAllText(Path.Combine(SvcDir, Utility.SvcErrFileName)));
      ServiceCfgDB versions = new ServiceCfgDB().Deserialize(Path.Combine(SvcDir, Utility.SvcCfgXml2Name));
      Assert.Equal(54, versions.FindElement(1));
      Assert.Equal(54, versions.FindElement(2));

      // the same invoice delivered again to company 2: refused as a duplicate and moved to rejected
      File.WriteAllText(Path.Combine(c2, "IT09876543210_00001.xml"), Invoice("B-1"));
      tick.Invoke(service, new object[] { null, null });
      typeof(DashBoardService).GetMethod("OnStop", Member).Invoke(service, null);

      Assert.Equal(2, Column(sqlite, "SELECT NOMEXML FROM TESTAXML").Count);
      Assert.Single(Column(DatabaseFixture.MariaDb, "SELECT NOMEXML FROM TESTAXML"));
      Assert.Empty(Directory.GetFiles(c2));
      Assert.True(File.Exists(Path.Combine(c2, "rejected", "IT09876543210_00001.xml")));
      Assert.Equal(new[] { "0", "-4" }, Column(DatabaseFixture.MariaDb, "SELECT RETCOD FROM FEPIMPFE ORDER BY IDN").ToArray());
      Assert.Equal(2, Column(sqlite, "SELECT RETCOD FROM FEPIMPFE WHERE NOMEXML = 'fattura.xml'").Count);
    }

    [Fact]
    public void TickWithBothWorkersOnOneCompanyImportsEachFileOnce()
    {
      string c1 = Path.Combine(work, "one");
      Directory.CreateDirectory(c1);
      string sqlite = "Driver=SQLite3;Database=" + Path.Combine(work, "one.db3") + ";";
      var cfg = new ServiceCfg { TimerInterval = 60 };
      cfg.CompanyItems.Add(new CompanyItem(1, "Uno", sqlite, c1));
      cfg.Serialize(Path.Combine(SvcDir, Utility.SvcCfgXmlName));
      File.WriteAllText(Path.Combine(c1, "IT01234567890_00001.xml"), Invoice("A-1"));
      File.WriteAllText(Path.Combine(c1, "IT01234567890_00002.xml"), Invoice("A-2"));

      var service = new DashBoardService();
      const BindingFlags Member = BindingFlags.Instance | BindingFlags.NonPublic;
      typeof(DashBoardService).GetMethod("OnStart", Member).Invoke(service, new object[] { new[] { "-d" } });
      // both workers wait the same time and then reach the one company together
      typeof(DashBoardService).GetField("m_delay", Member).SetValue(service, TimeSpan.FromSeconds(1));
      typeof(DashBoardService).GetMethod("TheTimer_Elapsed", Member).Invoke(service, new object[] { null, null });
      typeof(DashBoardService).GetMethod("OnStop", Member).Invoke(service, null);

      // one worker took the company: each file imported and logged once, its release recorded once, and at most one
      // worker's line for it in the debug log (which may drop a line that two threads write at once)
      Assert.Equal(new[] { "IT01234567890_00001", "IT01234567890_00002" }, Column(sqlite, "SELECT NOMEXML FROM TESTAXML ORDER BY NOMEXML").ToArray());
      Assert.Equal(new[] { "0", "0" }, Column(sqlite, "SELECT RETCOD FROM FEPIMPFE").ToArray());
      Assert.Empty(Directory.GetFileSystemEntries(c1));
      Assert.Single(new ServiceCfgDB().Deserialize(Path.Combine(SvcDir, Utility.SvcCfgXml2Name)).CompanyItemsDB);
      Assert.InRange(File.ReadAllLines(Path.Combine(SvcDir, Utility.SvcLogFileName)).Count(l => l.EndsWith("(1) : VerDB (CfgDB) = -1")), 0, 1);
    }

    [Fact]
    public void TickLogsAMissingCompanyFolderAndRestartsTheTimerAfterAFailure()
    {
      string missing = Path.Combine(work, "missing");
      var cfg = new ServiceCfg { TimerInterval = 60 };
      cfg.CompanyItems.Add(new CompanyItem(1, "Uno", "Driver=SQLite3;Database=" + Path.Combine(work, "gone.db3") + ";", missing));
      cfg.Serialize(Path.Combine(SvcDir, Utility.SvcCfgXmlName));
      // the release list cannot be saved: a folder stands where its file goes
      string versions = Path.Combine(SvcDir, Utility.SvcCfgXml2Name);
      Directory.CreateDirectory(versions);
      try
      {
        var service = new DashBoardService();
        const BindingFlags Member = BindingFlags.Instance | BindingFlags.NonPublic;
        typeof(DashBoardService).GetMethod("OnStart", Member).Invoke(service, new object[] { new[] { "-d" } });
        typeof(DashBoardService).GetField("m_delay", Member).SetValue(service, TimeSpan.Zero);
        typeof(DashBoardService).GetMethod("TheTimer_Elapsed", Member).Invoke(service, new object[] { null, null });
        typeof(DashBoardService).GetMethod("OnStop", Member).Invoke(service, null);

        string errors = File.ReadAllText(Path.Combine(SvcDir, Utility.SvcErrFileName));
        Assert.Contains("DoWork error reading folder " + missing, errors);
        Assert.Contains("Errore in fase di esecuzione timer", errors);
        var timer = (System.Timers.Timer)typeof(DashBoardService).GetField("theTimer", Member).GetValue(service);
        Assert.True(timer.Enabled);
        timer.Dispose();
      }
      finally
      {
        Directory.Delete(versions);
      }
    }

    [Fact]
    public void LibraryInitRefusesADatabaseWithoutTheConfigTableOrBehindTheRelease()
    {
      string db = Path.Combine(work, "init.db3");
      Assert.Equal(-4, MainDllUtl.iLibraryInit(SqliteParam(db), isService: true));

      Assert.Equal(0, MainDllUtl.iLibraryInit(SqliteParam(db), createtables: true, isService: true));
      Assert.Equal(0, MainDllUtl.dataModule.UpdateCfgRec(DataModule.DBRELEASE, null, 53));
      Assert.Equal(-3, MainDllUtl.iLibraryInit(SqliteParam(db), isService: true));
      // the configuration program may go on, to bring the tables up
      Assert.Equal(0, MainDllUtl.iLibraryInit(SqliteParam(db), isConfig: true, isService: true));
    }

    [Fact]
    public void SetInvoiceToDBStoresAnInvoiceOnceAndRefusesItsDuplicate()
    {
      Assert.Equal(0, MainDllUtl.iLibraryInit(SqliteParam(Path.Combine(work, "set.db3")), createtables: true, isService: true));
      string file = Path.Combine(work, "IT01234567890_00009.xml");
      string param = "<PARAM><FILE>" + file + "</FILE><TIPO>V</TIPO></PARAM>";
      File.WriteAllText(file, Invoice("C-9"));
      Assert.Equal(0, MainDllUtl.iSetInvoiceToDB(param));
      Assert.False(File.Exists(file));

      File.WriteAllText(file, Invoice("C-9"));
      Assert.Equal(-4, MainDllUtl.iSetInvoiceToDB(param));
      Assert.True(File.Exists(file));
      Assert.Single(MainDllUtl.dataModule.dbTableTestaXml.Select("NOMEXML = 'IT01234567890_00009'"));
    }
  }
}
