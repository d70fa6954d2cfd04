/*
 * Checks the database layer on SQLite and on MariaDB over ODBC with the same table definitions.
 * DatabaseFixture builds each connection once for the test class. It empties the database, queues
 * the CREATE statements of three tables by update step, runs them with DoUpdateRel, and keeps the
 * queue and the result for the tests to inspect. Each test works on the shared connections and
 * inserts rows whose NOMEXML is its own, so its WHERE clauses match only those rows. The class
 * runs in the Database collection, never beside other tests, because it shares connections, the
 * static encryption key and the static logger.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Rijndael;
using Xunit;

namespace CsTests
{
  /// <summary>
  /// One SQLite file and the MariaDB database of .ci/start-mariadb.sh (through ODBC), each opened and
  /// given its tables once, the way DataModule does: table objects with their Fields, CreateTable at the
  /// stored release, then DoUpdateRel.
  /// </summary>
  public class DatabaseFixture
  {
    /// <summary>
    /// MariaDB through its ODBC driver on port 3316. The same database is used on every run, which
    /// is why the constructor drops the test tables first.
    /// </summary>
    public const string MariaDb = "Driver={MariaDB Unicode};Server=127.0.0.1;Port=3316;Database=almedextest;Uid=almedex;Pwd=almedex;";
    /// <summary>
    /// One open connection per engine, filled by the constructor and shared by every test of the
    /// class.
    /// </summary>
    public readonly Dictionary<DBConnType, DBConnection> Conn = new Dictionary<DBConnType, DBConnection>();
    /// <summary>
    /// What DoUpdateRel returned for each engine during setup. It is kept here rather than asserted
    /// in the constructor, so a nonzero value fails only the test that checks it.
    /// </summary>
    public readonly Dictionary<DBConnType, int> UpdateRelResult = new Dictionary<DBConnType, int>();
    /// <summary>
    /// A copy of the update queue (step to SQL) as the three CreateTable calls left it. It is taken
    /// before DoUpdateRel runs, so the tests see those keys and texts whatever DoUpdateRel does to
    /// the live queue.
    /// </summary>
    public readonly Dictionary<DBConnType, SortedDictionary<int, string>> Queued = new Dictionary<DBConnType, SortedDictionary<int, string>>();

    public DatabaseFixture()
    {
      string dir = Path.Combine(Path.GetTempPath(), "cstests-db");
      Directory.CreateDirectory(dir);
      // Deleting the SQLite file makes Connect start from an empty database. File.Delete does
      // nothing when the file is absent, so the first run works too.
      File.Delete(Path.Combine(dir, "tables.db3"));
      foreach (var engine in new[] { DBConnType.SQLite, DBConnType.ODBC })
      {
        // SQLite takes the file path as its connection string; ODBC takes the MariaDB string.
        var c = new DBConnection { ConnectionType = engine, ConnectionString = engine == DBConnType.SQLite ? Path.Combine(dir, "tables.db3") : MariaDb };
        Assert.Equal(0, c.Connect(false));
        if (engine == DBConnType.ODBC)
        {
          // MariaDB keeps its tables between runs, so the three test tables are dropped before
          // anything is queued.
          new DBTableObj { dbConnection = c }.ExecuteNoQuery("DROP TABLE IF EXISTS DBTCFG, DBTTESTA, DBTRIGHE");
          // The schema read by Connect still lists the dropped tables, so it is reloaded.
          c.RefreshSchema();
        }
        // These settings point release tracking at DBTCFG. The row whose CODICE is 99999 holds the
        // last step applied in NDATA; after setup it reads 26, the highest queued step.
        c.UpdateRelease.ConfigTableName = "DBTCFG";
        c.UpdateRelease.CfgTlbKeyFieldName = "CODICE";
        c.UpdateRelease.CfgTlbValueFieldName = "NDATA";
        c.UpdateRelease.CfgTlbReleaseFieldKeyValue = 99999;
        c.UpdateRelease.PathToLog = dir;
        var cfg = Cfg(c);
        // When the config table's CREATE is generated, the handler queues an insert of the release
        // row with NDATA 1. Its key is one above cfg.TableUpdStep as read when the event fires, so
        // the row is created by the update run itself.
        cfg.OnAfterCreateSQLExecute += (s, e) => c.UpdateRelease.UpdRelSql.Add(cfg.TableUpdStep + 1, "INSERT INTO DBTCFG(CODICE, SDATA, NDATA) VALUES(99999, 'Livello di aggiornamento base dati', 1)");
        // The stored release -1 means nothing is applied yet, so each table queues its CREATE at
        // its own step (DBTCFG 1, DBTTESTA 20, DBTRIGHE 26) and the index at 21. The calls' order
        // doesn't matter because the queue is keyed by step.
        Assert.Equal(0, Testa(c).CreateTable(-1));
        Assert.Equal(0, Righe(c).CreateTable(-1));
        Assert.Equal(0, cfg.CreateTable(-1));
        Queued[engine] = new SortedDictionary<int, string>(c.UpdateRelease.UpdRelSql);
        UpdateRelResult[engine] = c.DoUpdateRel(false);
        // Reloaded so that dbSchema lists the three new tables, which two tests count.
        c.RefreshSchema();
        Conn[engine] = c;
      }
    }

    /// <summary>
    /// Builds a table object bound to c, adding the fields in the order given.
    /// </summary>
    static DBTableObj Table(DBConnection c, string name, int step, params FieldClass[] fields)
    {
      var t = new DBTableObj { dbConnection = c, TableName = name, TableUpdStep = step };
      foreach (var f in fields)
        t.Fields.Add(f);
      return t;
    }

    /// <summary>
    /// Cfg, Testa and Righe return a new object with no values on every call, so no field value
    /// carries from one test to another. The step passed to Table is where that table's CREATE is
    /// queued.
    /// </summary>
    public static DBTableObj Cfg(DBConnection c) => Table(c, "DBTCFG", 1,
      new FieldClass { Name = "CODICE", FieldType = FieldTypeEnum.Integer },
      new FieldClass { Name = "SDATA", FieldType = FieldTypeEnum.String, StringSize = 250, IsVarChar = true },
      new FieldClass { Name = "NDATA", FieldType = FieldTypeEnum.Double });

    public static DBTableObj Testa(DBConnection c)
    {
      var t = Table(c, "DBTTESTA", 20,
        new FieldClass { Name = "IDTESTATA", FieldType = FieldTypeEnum.Integer, IsPrimaryKey = true, IsAutoIncrementable = true },
        new FieldClass { Name = "NOMEXML", FieldType = FieldTypeEnum.String, StringSize = 50, IsVarChar = true },
        new FieldClass { Name = "STATO", FieldType = FieldTypeEnum.String, StringSize = 2, DefaultValue = "00" },
        new FieldClass { Name = "IMPORTO", FieldType = FieldTypeEnum.Double },
        new FieldClass { Name = "DATAFAT", FieldType = FieldTypeEnum.DateTime },
        new FieldClass { Name = "NOTE", FieldType = FieldTypeEnum.Text },
        new FieldClass { Name = "PEC", FieldType = FieldTypeEnum.String, StringSize = 200, IsVarChar = true, IsCrypted = true },
        new FieldClass { Name = "FILEXML", FieldType = FieldTypeEnum.Blob });
      // The index has its own step, 21, one above the table's 20, so it is queued after the
      // table's CREATE.
      t.TableIndexs.Add(new CTableIndex("IDX_DBTTESTA_NOME", 21, new List<CIndexDef> { new CIndexDef("NOMEXML", OrderType.Asc) }));
      return t;
    }

    /// <summary>
    /// No key or auto-increment here: the caller sets IDRIGA, as the join test does.
    /// </summary>
    public static DBTableObj Righe(DBConnection c) => Table(c, "DBTRIGHE", 26,
      new FieldClass { Name = "IDRIGA", FieldType = FieldTypeEnum.Integer },
      new FieldClass { Name = "IDTESTATA", FieldType = FieldTypeEnum.Integer },
      new FieldClass { Name = "OPERAZIONE", FieldType = FieldTypeEnum.String, StringSize = 20, IsVarChar = true });
  }

  /// <summary>
  /// Every 006 call writes to the static DPSLogger, which LoggerInit sets up without a lock: the
  /// database tests run when no other test class does.
  /// </summary>
  [CollectionDefinition("Database", DisableParallelization = true)]
  public class DatabaseCollection { }

  /// <summary>
  /// Joins the non-parallel Database collection. IClassFixture builds one DatabaseFixture for all
  /// the tests below.
  /// </summary>
  [Collection("Database")]
  public class DatabaseTests : IClassFixture<DatabaseFixture>
  {
    readonly DatabaseFixture db;
    public DatabaseTests(DatabaseFixture fixture) { db = fixture; }

    /// <summary>
    /// Both engines for every Theory that uses it, so each data test runs once on SQLite and once
    /// on MariaDB.
    /// </summary>
    public static IEnumerable<object[]> Engines => new[] { new object[] { DBConnType.SQLite }, new object[] { DBConnType.ODBC } };

    /// <summary>
    /// Inserts a DBTTESTA row with only NOMEXML set, so the other columns get their defaults or
    /// NULL. Returns the object for further Update or Delete calls.
    /// </summary>
    DBTableObj NewTesta(DBConnType engine, string nome)
    {
      var t = DatabaseFixture.Testa(db.Conn[engine]);
      t.SetFieldValue("NOMEXML", nome);
      Assert.Equal(0, t.Insert());
      return t;
    }

    /// <summary>
    /// Returns the matching rows as separate objects, each holding its own field values, or an
    /// empty list when nothing matches. IDTESTATA is passed as Select2's second argument.
    /// </summary>
    static List<DBTableObj> Rows(DBTableObj t, string where) => t.Select2(where, "IDTESTATA").retList;

    [Theory, InlineData(DBConnType.SQLite, "SQLite"), InlineData(DBConnType.ODBC, "MariaDB")]
    public void ConnectReadsTheDbmsInfoAndTheTables(DBConnType engine, string dbms)
    {
      DBConnection c = db.Conn[engine];
      Assert.True(c.IsConnected);
      Assert.Contains(dbms, c.DBMS);
      Assert.NotEqual("", c.DBMSVER);
      // Only the ODBC connection fills in a driver name and a collation.
      Assert.Equal(engine == DBConnType.ODBC, c.DBInfo.DriverName != "" && c.DBInfo.CollateSeq != "");
      // DataTable.Select uses * as its LIKE wildcard. DBTCFG, DBTTESTA and DBTRIGHE make 3, so the
      // schema holds no other DBT table.
      Assert.Equal(3, c.dbSchema.Select("TABLE_NAME LIKE 'DBT*'").Length);
    }

    [Theory, MemberData(nameof(Engines))]
    public void CreateTableQueuesCreateAndIndexByStepThenAlterAddsTheNewFieldsColumn(DBConnType engine)
    {
      DBConnection c = db.Conn[engine];
      Assert.Equal(0, db.UpdateRelResult[engine]);
      var cfg = DatabaseFixture.Cfg(c);
      // Setup's queue reached step 26, and DoUpdateRel recorded that last step in NDATA of release
      // row 99999.
      Assert.Equal(26d, Convert.ToDouble(cfg.Select2("CODICE = 99999").GetCurrentItem().GetFieldValue("NDATA")));
      // The copy is a SortedDictionary, so its keys come in ascending order whatever order
      // CreateTable queued them in.
      Assert.Equal(new[] { 1, 4, 20, 21, 26 }, db.Queued[engine].Keys);
      Assert.StartsWith("CREATE TABLE DBTTESTA ( IDTESTATA ", db.Queued[engine][20]);
      Assert.Equal("CREATE INDEX IDX_DBTTESTA_NOME ON DBTTESTA(NOMEXML ASC)", db.Queued[engine][21]);

      var testa = DatabaseFixture.Testa(c);
      // The extra field has UpdRelStep 30. With the stored release at 26, CreateTable queues only
      // that field's ALTER TABLE at step 30, and nothing for the existing table or index.
      testa.Fields.Add(new FieldClass { Name = "ESITO", FieldType = FieldTypeEnum.String, StringSize = 10, IsVarChar = true, DefaultValue = "NO", UpdRelStep = 30 });
      // Cleared first so that only what this CreateTable call queues is left.
      c.UpdateRelease.UpdRelSql.Clear();
      Assert.Equal(0, testa.CreateTable(26));
      Assert.Equal(new[] { 30 }, c.UpdateRelease.UpdRelSql.Keys);
      Assert.StartsWith("ALTER TABLE DBTTESTA ADD ESITO", c.UpdateRelease.UpdRelSql[30]);
      // Running the queue adds ESITO to the shared table and moves the release to 30. Later tests
      // insert through Testa without ESITO, so they never set that column.
      Assert.Equal(0, c.DoUpdateRel(false));
      Assert.Equal(30d, Convert.ToDouble(cfg.Select2("CODICE = 99999").GetCurrentItem().GetFieldValue("NDATA")));
      testa.SetFieldValue("NOMEXML", "alter.xml");
      Assert.Equal(0, testa.Insert());
      testa.SetFieldValue("ESITO", "SI");
      Assert.Equal(0, testa.Update("NOMEXML = 'alter.xml'"));
      Assert.Equal("SI", Rows(testa, "NOMEXML = 'alter.xml'")[0].GetFieldValue("ESITO"));
    }

    [Theory, MemberData(nameof(Engines))]
    public void InsertThenSelectWithWhereReadsEveryTypeBack(DBConnType engine)
    {
      var t = DatabaseFixture.Testa(db.Conn[engine]);
      t.SetFieldValue("NOMEXML", "insert.xml");
      t.SetFieldValue("IMPORTO", 122.5);
      t.SetFieldValue("DATAFAT", new DateTime(2026, 12, 1, 10, 30, 0));
      t.SetFieldValue("NOTE", "nota lunga");
      t.SetFieldValue("FILEXML", new byte[] { 60, 70, 47, 62 });
      Assert.Equal(0, t.Insert());
      // A second row that the WHERE below must leave out; Single then shows the filter worked.
      NewTesta(engine, "other.xml");

      List<DBTableObj> rows = Rows(t, "NOMEXML = 'insert.xml'");
      Assert.Single(rows);
      DBTableObj r = rows[0];
      // IDTESTATA was never set, so the positive value comes from the auto-increment key.
      Assert.True(Convert.ToInt32(r.GetFieldValue("IDTESTATA")) > 0);
      // STATO was not set either, so it reads back its default, "00".
      Assert.Equal("00", r.GetFieldValue("STATO"));
      Assert.Equal(122.5, Convert.ToDouble(r.GetFieldValue("IMPORTO")));
      Assert.Equal(new DateTime(2026, 12, 1, 10, 30, 0), Convert.ToDateTime(r.GetFieldValue("DATAFAT")));
      Assert.Equal("nota lunga", r.GetFieldValue("NOTE"));
      Assert.Equal(new byte[] { 60, 70, 47, 62 }, r.GetFieldValue("FILEXML"));
    }

    [Theory, MemberData(nameof(Engines))]
    public void UpdateChangesOnlyTheRowsOfItsWhere(DBConnType engine)
    {
      NewTesta(engine, "upd1.xml");
      var t = NewTesta(engine, "upd2.xml");
      t.SetFieldValue("STATO", "05");
      // t holds upd2.xml and STATO "05"; Update must apply them only to the rows of its WHERE, so
      // upd1.xml keeps "00".
      Assert.Equal(0, t.Update("NOMEXML = 'upd2.xml'"));
      Assert.Equal("00", Rows(t, "NOMEXML = 'upd1.xml'")[0].GetFieldValue("STATO"));
      Assert.Equal("05", Rows(t, "NOMEXML = 'upd2.xml'")[0].GetFieldValue("STATO"));
    }

    [Theory, MemberData(nameof(Engines))]
    public void DeleteRemovesOnlyTheRowsOfItsWhere(DBConnType engine)
    {
      NewTesta(engine, "del1.xml");
      var t = NewTesta(engine, "del2.xml");
      // The WHERE, not the row the object last inserted, chooses what goes: t holds del2.xml, yet
      // del1.xml is deleted.
      Assert.Equal(0, t.Delete("NOMEXML = 'del1.xml'"));
      Assert.Empty(Rows(t, "NOMEXML = 'del1.xml'"));
      Assert.Single(Rows(t, "NOMEXML = 'del2.xml'"));
    }

    [Theory, MemberData(nameof(Engines))]
    public void RolledBackTransactionLeavesNoRow(DBConnType engine)
    {
      DBConnection c = db.Conn[engine];
      var t = DatabaseFixture.Testa(c);
      // Insert and Select2 given this transaction see the uncommitted row. The later Rows call
      // uses no transaction and runs after the rollback.
      IDbTransaction trans = c.StartTransaction();
      t.SetFieldValue("NOMEXML", "rollback.xml");
      Assert.Equal(0, t.Insert(trans));
      Assert.Single(t.Select2("NOMEXML = 'rollback.xml'", null, false, trans).retList);
      // DoRollBack takes the transaction by ref and sets it to null once rolled back.
      c.DoRollBack(ref trans);
      Assert.Null(trans);
      Assert.Empty(Rows(t, "NOMEXML = 'rollback.xml'"));
    }

    [Theory, MemberData(nameof(Engines))]
    public void CryptedFieldIsStoredEncryptedAndReadBackPlain(DBConnType engine)
    {
      // The key is static and global, and it is set before any crypted field is written or read.
      // The other crypted test sets the same key, so the order of the two tests doesn't matter.
      RijndaelAlg.eKey = "0123456789ABCDEF0123456789ABCDEF";
      var t = DatabaseFixture.Testa(db.Conn[engine]);
      t.SetFieldValue("NOMEXML", "crypt.xml");
      t.SetFieldValue("PEC", "fatture@pec.example.it");
      Assert.Equal(0, t.Insert());

      IDataReader raw = null;
      // A raw query skips the table's decryption. The stored text must equal EncryptData of the
      // plain value, so encryption gives the same output for the same text and key.
      Assert.Equal(0, t.ExecuteQuery("SELECT PEC FROM DBTTESTA WHERE NOMEXML = 'crypt.xml'", ref raw));
      Assert.True(raw.Read());
      Assert.Equal(RijndaelAlg.EncryptData("fatture@pec.example.it"), raw.GetString(0));
      // Closed before Rows runs another query on the same connection.
      raw.Close();
      // Select2 decrypts PEC back to the plain address.
      Assert.Equal("fatture@pec.example.it", Rows(t, "NOMEXML = 'crypt.xml'")[0].GetFieldValue("PEC"));
    }

    [Theory, MemberData(nameof(Engines))]
    public void AnEmptyBlobIsInsertedAndUpdatedAndSelectBySqlReadsTheRowAsSelectDoes(DBConnType engine)
    {
      RijndaelAlg.eKey = "0123456789ABCDEF0123456789ABCDEF";
      var t = DatabaseFixture.Testa(db.Conn[engine]);
      t.SetFieldValue("NOMEXML", "empty.xml");
      t.SetFieldValue("PEC", "fatture@pec.example.it");
      t.SetFieldValue("FILEXML", null);
      Assert.Equal(0, t.Insert());
      // Clearing every value means the Update below sets only FILEXML and leaves NOMEXML and the
      // encrypted PEC as inserted.
      t.ClearAllFieldsValue();
      // An empty string written to a blob reads back through Select2 as a zero-length byte array,
      // not as NULL.
      t.SetFieldValue("FILEXML", "");
      Assert.Equal(0, t.Update("NOMEXML = 'empty.xml'"));

      DBTableObj read = Rows(t, "NOMEXML = 'empty.xml'")[0];
      Assert.Empty((byte[])read.GetFieldValue("FILEXML"));
      // the columns left NULL, and the crypted one, read through an SQL text
      DBTableObj bySql = t.SelectBySql("SELECT * FROM DBTTESTA WHERE NOMEXML = 'empty.xml'")[0];
      foreach (string field in new[] { "IMPORTO", "DATAFAT", "NOTE", "PEC" })
        Assert.Equal(read.GetFieldValue(field), bySql.GetFieldValue(field));
    }

    [Theory, MemberData(nameof(Engines))]
    public void JoinReadsTheFieldsOfBothTablesUnderTheirAliases(DBConnType engine)
    {
      DBConnection c = db.Conn[engine];
      // The key the database gave to join.xml, found again through its NOMEXML.
      int id = Convert.ToInt32(Rows(NewTesta(engine, "join.xml"), "NOMEXML = 'join.xml'")[0].GetFieldValue("IDTESTATA"));
      var righe = DatabaseFixture.Righe(c);
      string[] ops = { "INVIO", "ESITO" };
      for (int i = 0; i < ops.Length; i++)
      {
        // IDRIGA is id*10+i; for IDTESTATA 7 that gives 70 and 71. Rows of different headers never
        // collide, and ORDER BY IDRIGA returns INVIO before ESITO.
        righe.SetFieldValue("IDRIGA", id * 10 + i);
        righe.SetFieldValue("IDTESTATA", id);
        righe.SetFieldValue("OPERAZIONE", ops[i]);
        Assert.Equal(0, righe.Insert());
      }
      // The join reads the fields of the table objects in Tables. In its results each field name
      // is the table name followed by the field name, as in DBTTESTANOMEXML.
      var join = new DBTableJoin { Tables = new[] { DatabaseFixture.Testa(c), righe, null } };

      CDataCursor cur = join.SelectBySql2("SELECT " + join.GetFieldListForSelect() + "FROM DBTTESTA, DBTRIGHE WHERE DBTRIGHE.IDTESTATA = DBTTESTA.IDTESTATA AND DBTTESTA.NOMEXML = 'join.xml' ORDER BY DBTRIGHE.IDRIGA");
      Assert.Equal(2, cur.retList.Count);
      // GetCurrentItem is the first row; both rows carry the same header values.
      Assert.Equal("join.xml", cur.GetCurrentItem().GetFieldValue("DBTTESTANOMEXML"));
      Assert.Equal("INVIO", cur.retList[0].GetFieldValue("DBTRIGHEOPERAZIONE"));
      Assert.Equal("ESITO", cur.retList[1].GetFieldValue("DBTRIGHEOPERAZIONE"));
    }

    [Fact]
    public void EmptyConnectionStringReturnsMinus3()
    {
      string error = null;
      var c = new DBConnection();
      c.OnError += (s, e) => error = e.Message;
      // An empty string fails before any connection is made. Connect returns -3, reports the error
      // through OnError and leaves the connection closed.
      Assert.Equal(-3, c.Connect(DBConnType.SQLite, ""));
      Assert.False(c.IsConnected);
      Assert.NotNull(error);
    }

    [Fact]
    public void ConnectThroughADataSourceNameReadsTheUserIdThatEndsTheString()
    {
      string dir = Path.Combine(Path.GetTempPath(), "cstests-db"), ini = Environment.GetEnvironmentVariable("ODBCINI");
      // Defines an ODBC data source named TABELLE over the fixture's SQLite file, in an odbc.ini
      // inside the test folder. ODBCINI points the driver manager to it until finally restores the
      // old value, null included.
      File.WriteAllText(Path.Combine(dir, "odbc.ini"), "[TABELLE]\nDriver=SQLite3\nDatabase=" + Path.Combine(dir, "tables.db3") + "\n");
      Environment.SetEnvironmentVariable("ODBCINI", Path.Combine(dir, "odbc.ini"));
      try
      {
        var c = new DBConnection();
        // UID comes last, with no trailing semicolon, and DBInfo.User must still pick it up.
        Assert.Equal(0, c.Connect(DBConnType.ODBC, "DSN=TABELLE;UID=utente"));
        Assert.Equal("utente", c.DBInfo.User);
        // The three tables the fixture created, now seen through ODBC.
        Assert.Equal(3, c.dbSchema.Select("TABLE_NAME LIKE 'DBT*'").Length);
        c.DisConnect();
      }
      finally
      {
        Environment.SetEnvironmentVariable("ODBCINI", ini);
      }
    }

    [Fact]
    public void TheUpdateLogOfAMissingFolderIsGivenUp()
    {
      var c = new DBConnection();
      c.UpdateRelease.PathToLog = Path.Combine(Path.GetTempPath(), "cstests-db", "nessuna");
      // The log folder is never created. WriteUpdateInLog must return within 10 seconds, and
      // running it on a task turns a hang into a failed Wait rather than a stuck test run.
      Assert.True(System.Threading.Tasks.Task.Run(() => c.WriteUpdateInLog("Inizio esecuzione passo 1", true)).Wait(10000));
    }

    [Theory, MemberData(nameof(Engines))]
    public void BadSqlSetsLastSqlError(DBConnType engine)
    {
      var t = DatabaseFixture.Testa(db.Conn[engine]);
      string cwd = Environment.CurrentDirectory;
      Environment.CurrentDirectory = Path.GetTempPath(); // the SQL error file is written from any folder
      // NOCOLUMN doesn't exist, so ExecuteNoQuery returns -4.
      try { Assert.Equal(-4, t.ExecuteNoQuery("UPDATE DBTTESTA SET NOCOLUMN = 1")); }
      finally { Environment.CurrentDirectory = cwd; }
      Assert.StartsWith("SQL error : ", t.GetLastSqlError());
      // A failing Select2 gives an empty cursor with Eof set instead of throwing, and it sets the
      // last SQL error again.
      Assert.True(t.Select2("NOCOLUMN = 1").Eof);
      Assert.StartsWith("SQL error : ", t.GetLastSqlError());
    }
  }
}
