/*
 * Drives the bridge's tool windows and the invoice selection on a company built through Execute(3)
 * and Execute(0), optionally over ODBC. User answers dialogs from a 150 ms timer and records what
 * they said, Window pumps messages and takes the newest form of a type, and Field and Call reach
 * private members by reflection. Column and Company read company.db3 directly with SQL, so results
 * are checked in the tables rather than on screen. Dispose removes the storage report and its
 * folder only when they did not exist before the test.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.DotNetBridge4;
using AlmeDex.OBVARIX.Invoice.DashBoard;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using DevExpress.XtraEditors;
using Xunit;

namespace CsTests
{
  /// <summary>The bridge's tool windows (62-66) and the invoice selection (160), opened through DotNetBridge4.Execute
  /// on a company made as BridgeTests makes one, and driven as a user would.</summary>
  [Collection("Database")]
  public class ToolWindowTests : IDisposable
  {
    // the list of the documents sent to storage is written there by the program (ConsSostReport\ID.pdf)
    static readonly string ReportDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "AlmeDexOBVARIX", "DPDashBoard", "ConsSostReport");
    /// <summary>
    /// A fresh GUID per test instance keeps each test's SQLite files and storage folders apart.
    /// </summary>
    readonly string work = Path.Combine(Path.GetTempPath(), "ToolWindowTests-" + Guid.NewGuid().ToString("N"));
    readonly DotNetBridge4 bridge = new DotNetBridge4();
    /// <summary>
    /// Recorded when the instance is built, before the test runs, so Dispose removes only what the
    /// test created.
    /// </summary>
    readonly bool hadReport = File.Exists(Path.Combine(ReportDir, "1.pdf")), hadReportDir = Directory.Exists(ReportDir);

    public ToolWindowTests()
    {
      Directory.CreateDirectory(work);
    }

    public void Dispose()
    {
      if (MainDll.openForm != null)
        bridge.Execute(5, "", 0);
      if (!hadReport)
        File.Delete(Path.Combine(ReportDir, "1.pdf"));
      // The report folder goes only if the test created it and nothing else is left inside.
      if (!hadReportDir && Directory.Exists(ReportDir) && !Directory.EnumerateFileSystemEntries(ReportDir).Any())
        Directory.Delete(ReportDir);
      Directory.Delete(work, true);
    }

    /// <summary>Makes the company (the ERP stand-in's tables), configures it and opens it; odbc: the same SQLite
    /// files through the SQLite ODBC driver.</summary>
    void Open(bool odbc = false)
    {
      string param = BridgeTests.CompanyParam(work);
      // The CONTYPE swap takes effect on the first pass only; each pass turns one file path into a
      // driver string, e.g. work/company.db3 becomes "Driver=SQLite3;Database=work/company.db3;".
      if (odbc)
        foreach (string file in new[] { "common.db3", "company.db3" })
          param = param.Replace("<CONTYPE>SQLITE</CONTYPE>", "<CONTYPE>ODBC</CONTYPE>")
            .Replace(Path.Combine(work, file), "Driver=SQLite3;Database=" + Path.Combine(work, file) + ";");
      Assert.Equal(0, bridge.Execute(3, param, 0));
      Assert.Equal(0, bridge.Execute(0, param, 0));
    }

    /// <summary>A sample invoice of examples/ErpHost/data, copied into the work folder.</summary>
    string Sample(string name) => BridgeTests.Sample(work, name);

    /// <summary>Stores the received sample invoice as the host does (SaveXML, 110), posted to entry 2024000007.</summary>
    void SaveReceived()
    {
      // Entry number 2024000007 is the one action 160 looks up later.
      BridgeTests.Store(bridge, Sample("IT09876543210_00011"), "<TIPO>A</TIPO><NUM>2024000007</NUM><DTRIC>20240320</DTRIC>");
    }

    internal static T Window<T>() where T : Form
    {
      // Pumping messages first lets a form just shown by Execute appear in OpenForms; Last takes
      // the newest.
      Application.DoEvents();
      return Application.OpenForms.OfType<T>().Last();
    }

    static T Field<T>(object owner, string name) => WinControlTests.Field<T>(owner, name);

    static void Call(object owner, string method, params object[] args)
    {
      // Only non-public instance methods are searched; a wrong name gives a null method and the
      // call then throws.
      owner.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(owner, args);
    }

    static List<string> Column(string db, string sql)
    {
      // A separate connection, so reads don't go through the dashboard's own data module.
      var conn = new DBConnection();
      Assert.Equal(0, conn.Connect(DBConnType.SQLite, db));
      var values = new List<string>();
      System.Data.IDataReader r = null;
      // ExecuteQuery hands the reader back through ref; only the first column of each row is kept,
      // as a string.
      new DBTableObj { dbConnection = conn }.ExecuteQuery(sql, ref r);
      while (r.Read())
        values.Add(Convert.ToString(r.GetValue(0)));
      r.Close();
      conn.DisConnect();
      return values;
    }

    List<string> Company(string sql) => Column(Path.Combine(work, "company.db3"), sql);

    /// <summary>
    /// Answers the library's message boxes while it is alive: notes each text and presses Yes where yes(text)
    /// holds, else No or OK; closes the report window (ViewValidateResultForm) and confirms the invoice list.
    /// </summary>
    internal sealed class User : IDisposable
    {
      public readonly List<string> Said = new List<string>();
      /// <summary>
      /// A Windows Forms timer, so its ticks run on the UI thread inside the modal loops of the
      /// window under test.
      /// </summary>
      readonly Timer timer = new Timer { Interval = 150 };

      public User(Func<string, bool> yes = null)
      {
        timer.Tick += (s, e) =>
        {
          // A snapshot, since pressing buttons and closing windows changes OpenForms during the
          // loop.
          foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
          {
            if (form is ViewValidateResultForm || form is InvoiceListForm)
            {
              // For report and list windows only the title is recorded, not their contents.
              Said.Add(form.Text);
              if (form is InvoiceListForm)
                ((Button)form.AcceptButton).PerformClick();
              else
                form.Close();
            }
            else if (form.Text == "Fattura Elettronica Pro" && form.Modal)
            {
              // The box's text is gathered from all its private string fields joined with spaces,
              // because the box form shows it on no public property.
              string text = string.Join(" ", form.GetType().GetFields(BindingFlags.NonPublic | BindingFlags.Instance)
                .Where(f => f.FieldType == typeof(string)).Select(f => f.GetValue(form)));
              Said.Add(text.Trim());
              var buttons = form.Controls.OfType<Button>().ToList();
              // A single-button box gets OK; otherwise Yes only when yes accepts the text, else
              // No, and the button is found by DialogResult or by caption equal to that name.
              DialogResult answer = buttons.Count == 1 ? DialogResult.OK : yes != null && yes(text) ? DialogResult.Yes : DialogResult.No;
              buttons.First(b => b.DialogResult == answer || b.Text == answer.ToString()).PerformClick();
            }
          }
        };
        timer.Start();
      }

      public void Dispose()
      {
        // Stopped before disposal so no tick runs once the using block has ended.
        timer.Stop();
        timer.Dispose();
      }
    }

    [Fact]
    public void ManualImportStoresAnIssuedInvoiceAndItsNotification()
    {
      Open();
      Assert.Equal(0, bridge.Execute(62, "", 0));
      var form = Window<ManualImportXmlForm>();
      var type = Field<ComboBoxEdit>(form, "cbXmlType");
      var file = Field<ButtonEdit>(form, "btXMLName");
      // Only a question mentioning a type change gets Yes; every other question gets No.
      using (var user = new User(text => text.Contains("modificato il tipo")))
      {
        type.SelectedIndex = 1;                                   // Fattura emessa
        file.Text = Sample("IT01234567890_00001");
        // Buttons[1] is the editor's second button, the one that reads the chosen file.
        file.PerformClick(file.Properties.Buttons[1]);            // read the file
        Assert.Equal("FT-1", Field<TextEdit>(form, "edInvioceNum").Text);
        Field<TextEdit>(form, "edRegIva").Text = "V1";
        Field<SimpleButton>(form, "btOK").PerformClick();

        type.SelectedIndex = 2;                                   // Notifica da SdI
        file.Text = Sample("IT01234567890_00001_RC_001");
        file.PerformClick(file.Properties.Buttons[1]);
        Field<TextEdit>(form, "edInvioceNum").Text = "FT-1";
        Field<TextEdit>(form, "edFiscalId").Text = "09876543210";
        Field<SimpleButton>(form, "btOK").PerformClick();
        // Each of the two inserts ends with its own confirmation box.
        Assert.Equal(2, user.Said.Count(t => t.Contains("Documento correttamente inserito")));
      }
      // || is SQLite string concatenation, so each row comes back as one "a|b|c" string.
      Assert.Equal(new[] { "IT01234567890_00001|V|V1" }, Company("SELECT NOMEXML || '|' || TIPOREG || '|' || REGIVA FROM TESTAXML"));
      Assert.Equal(new[] { "IT01234567890_00001_RC_001|RC|4100001" }, Company("SELECT NOMEXML || '|' || CODNOTIF || '|' || IDSDI FROM NOTEXML"));
      Assert.True(File.Exists(Path.Combine(work, "IT01234567890_00001.xml")));   // the user chose to keep the files
    }

    void Check(string csv, string month)
    {
      Assert.Equal(0, bridge.Execute(63, "", 0));
      var form = Window<CheckInvoicesList>();
      Field<DevExpress.XtraBars.BarEditItem>(form, "cbCheckMonth").EditValue = month;
      File.WriteAllText(Path.Combine(work, "check.csv"), csv);
      // Calling the private DoCheck directly skips the file dialog.
      Call(form, "DoCheck", Path.Combine(work, "check.csv"));   // what "Apri file CSV" does with the chosen file
    }

    /// <summary>
    /// Reads a cell's value from the first worksheet of the result spreadsheet.
    /// </summary>
    static object Cell(CheckInvoicesList form, string cell) =>
      Field<DevExpress.XtraSpreadsheet.SpreadsheetControl>(form, "spreadsheetControl1").Document.Worksheets[0].Cells[cell].Value;

    [Fact]
    public void CheckInvoicesListMarksTheInvoicesOfTheCsvThatAreAndAreNotStored()
    {
      Open();
      BridgeTests.Store(bridge, Sample("IT01234567890_00001"), "<TIPO>V</TIPO>");
      // FT-2 stored twice, under two file names, with no notification to tell them apart
      BridgeTests.Store(bridge, Sample("IT01234567890_00002"), "<TIPO>V</TIPO>");
      string again = Path.Combine(work, "IT01234567890_00005.xml");
      File.Copy(BridgeTests.Data("IT01234567890_00002"), again);
      BridgeTests.Store(bridge, again, "<TIPO>V</TIPO>");
      // Header plus three rows separated by ';': FT-1 is stored once and is marked OK with its
      // date 20240315, FT-2 is stored twice and becomes "Non det.", FT-9 is absent and gets KO;
      // result rows 2 to 4 follow the CSV rows in order.
      Check("Tipo documento;Numero fattura / Documento;Data emissione;Identificativo cliente;Identificativo fornitore;Sdi/file;Data consegna;Data ricezione\n" +
            "TD01 - fattura;'FT-1';15/03/2024;'09876543210';;4100001;15/03/2024;\n" +
            "TD01 - fattura;'FT-2';20/03/2024;'11122233344';;4100002;21/03/2024;\n" +
            "TD01 - fattura;'FT-9';20/03/2024;'09876543210';;4100009;21/03/2024;\n", "Marzo");
      var form = Window<CheckInvoicesList>();
      Assert.Equal(new object[] { "OK", "FT-1", "20240315", "Non det.", "FT-2", "KO", "FT-9", "20240320" },
        new[] { "A2", "C2", "D2", "A3", "C3", "A4", "C4", "D4" }.Select(c => Cell(form, c)));
    }

    [Fact]
    public void CheckInvoicesListFindsNothingInACsvWithoutTheExpectedHeader()
    {
      Open();
      using (var user = new User())
      {
        // Without the header row no document is recognised, one message box says so, and the sheet
        // stays empty.
        Check("TD01;FT-1;15/03/2024;09876543210;4100001\nTD01;FT-2;16/03/2024;09876543210;4100002\nTD01;FT-3;17/03/2024;09876543210;4100003\n", "Marzo");
        Assert.Contains("Nessun documento trovato, nel file di controllo, per la selezione immessa", Assert.Single(user.Said));
      }
      Assert.Null(Cell(Window<CheckInvoicesList>(), "A2"));
    }

    /// <summary>The storage folders of the configuration (CFGFATEL 217-219), under the work folder.</summary>
    string StorageFolder(string name)
    {
      string dir = Path.Combine(work, name);
      Directory.CreateDirectory(dir);
      return dir;
    }

    /// <summary>A new send to storage (64) of the received invoices of March 2024.</summary>
    void SendToStorage(User user)
    {
      DataModule dm = MainDllUtl.dataModule;
      // The three storage folders are written to the configuration first and then reloaded into
      // ConfigData, so the storage window reads the new paths.
      Assert.Equal(0, dm.InsertCfgRec(DataModule.CFGVARHUBCONSESOSTOUTPATH, StorageFolder("out"), 0));
      Assert.Equal(0, dm.InsertCfgRec(DataModule.CFGVARHUBCONSESOSTVDIRPATH, StorageFolder("pdv"), 0));
      Assert.Equal(0, dm.InsertCfgRec(DataModule.CFGVARHUBCONSESOSTHDIRPATH, StorageFolder("rdv"), 0));
      dm.ConfigData.GetCfgFromDB(dm);
      SaveReceived();
      Assert.Equal(0, bridge.Execute(64, "", 0));
      var form = Window<MessaInConservazioneForm>();
      Field<RadioGroup>(form, "rgTipoReg").SelectedIndex = 1;   // Fatture ricevute
      Field<DateEdit>(form, "edDaData").EditValue = new DateTime(2024, 3, 1);
      Field<DateEdit>(form, "edAData").EditValue = new DateTime(2024, 3, 31);
      // The send button is found by its caption "Invia".
      form.Controls.OfType<SimpleButton>().First(b => b.Text == "Invia").PerformClick();
      Assert.Contains("Documenti inviati in conservazione.", user.Said);
    }

    [Fact]
    public void StorageSendDepositsThePackageAndRecordsTheBatch()
    {
      Open();
      using (var user = new User())
        SendToStorage(user);
      string pack = Path.Combine(work, "out", "erp_pack_1.zip");
      using (var zip = Ionic.Zip.ZipFile.Read(pack))
        Assert.Equal(new[] { "IT09876543210_00011.xml", "erp_pack_index_1.xml" }, zip.EntryFileNames.OrderBy(n => n, StringComparer.Ordinal));
      // One batch row: id 1, type A, the March range, one invoice, status 4 and the package name.
      Assert.Equal(new[] { "1|A|20240301|20240331|1|4|erp_pack_1.zip" },
        Company("SELECT IDCONSOST || '|' || TIPOREG || '|' || DATAINIZSELEZ || '|' || DATAFINESELEZ || '|' || NUMTOTFAT || '|' || STATOCONS || '|' || NOMEPACK FROM FEPCONSERVH"));
      // The sent invoice carries the batch status 4 and the batch id 1.
      Assert.Equal(new[] { "4|1" }, Company("SELECT CONSOSTSTATO || '|' || IDCONSOST FROM TESTAXML"));
    }

    [Theory]
    [InlineData("erp_pack_index_1.xml")]
    [InlineData("erp_pack_1.zip")]
    public void StorageSummaryShowsTheBatchAndImportsItsDeliveryOutcome(string label)
    {
      Open();
      using (var user = new User())
      {
        SendToStorage(user);
        Assert.Equal(0, bridge.Execute(65, "", 0));
        var form = Window<FormGrigliaConsSost>();
        var grid = Field<DevExpress.XtraTreeList.TreeList>(form, "tlSummaryData");
        Assert.Equal(new[] { "4|1" }, grid.Nodes.Select(n => n.GetValue(grid.Columns["cStatoRiep"].AbsoluteIndex) + "|" + n.GetValue(grid.Columns["cIDRiep"].AbsoluteIndex)));

        // the outcome of the package's validation, as the Var Hub leaves it in the PdV folder
        File.WriteAllText(Path.Combine(work, "pdv", "IdV_erp_pack_1.xml"),
          "<IdV><SelfDescription><SourceIdV><Path>" + label + "</Path></SourceIdV></SelfDescription>" +
          "<VdV><MoreInfo><Result><ReturnCode>00</ReturnCode><ReturnString>Pacchetto accettato</ReturnString></Result></MoreInfo></VdV></IdV>");
        // The click handler is invoked with null sender and arguments, which it does not need
        // here.
        Call(form, "btRiceviVH_ItemClick", null, null);
        Assert.Contains(user.Said, t => t.Contains("Report elaborazione esiti"));
        // Importing the outcome moves batch 1 from status 4 to 3, and the grid shows it without
        // reopening.
        Assert.Equal(new[] { "3|1" }, grid.Nodes.Select(n => n.GetValue(grid.Columns["cStatoRiep"].AbsoluteIndex) + "|" + n.GetValue(grid.Columns["cIDRiep"].AbsoluteIndex)));
      }
      Assert.Equal(new[] { "3|Pacchetto accettato" }, Company("SELECT STATOCONS || '|' || ESITO FROM FEPCONSERVH"));
      Assert.Equal(new[] { "3" }, Company("SELECT CONSOSTSTATO FROM TESTAXML"));
      // The imported outcome file is removed from the PdV folder.
      Assert.Empty(Directory.GetFiles(Path.Combine(work, "pdv")));
    }

    /// <summary>Copies all the tables (66) to the ODBC data source dsn, as the user fills the window.</summary>
    List<string> CopyTables(string dsn)
    {
      // ODBCINI is saved and restored in finally, so the DSN COPIA defined in the temporary
      // odbc.ini exists only while this copy runs.
      string ini = Environment.GetEnvironmentVariable("ODBCINI");
      File.WriteAllText(Path.Combine(work, "odbc.ini"), "[COPIA]\nDriver=SQLite3\nDatabase=" + Path.Combine(work, "copy.db3") + "\n");
      Environment.SetEnvironmentVariable("ODBCINI", Path.Combine(work, "odbc.ini"));
      try
      {
        using (var user = new User())
        {
          Assert.Equal(0, bridge.Execute(66, "", 0));
          var form = Window<TablesCopyForm>();
          Field<TextEdit>(form, "edODBC").Text = dsn;
          Field<TextEdit>(form, "edUid").Text = "utente";
          Field<ButtonEdit>(form, "btPwd").Text = "segreta";
          // Index 0 is the TUTTE entry, which copies every table.
          Field<ListBoxControl>(form, "listTables").SelectedIndex = 0;   // TUTTE
          Field<SimpleButton>(form, "btEsegui").PerformClick();
          // Returned inside the using block, so User is disposed only after its list has been
          // handed back.
          return user.Said;
        }
      }
      finally
      {
        Environment.SetEnvironmentVariable("ODBCINI", ini);
      }
    }

    [Fact]
    public void TableCopyCreatesTheTablesInAnotherDatabaseWithTheirRows()
    {
      Open(odbc: true);
      SaveReceived();
      Assert.Contains("Operazione completata con successo.", CopyTables("COPIA"));
      string copy = Path.Combine(work, "copy.db3");
      Assert.Equal(new[] { "IT09876543210_00011|V-11" }, Column(copy, "SELECT NOMEXML || '|' || NUMFAT FROM TESTAXML"));
      Assert.Equal(Company("SELECT CODICE FROM CFGFATEL ORDER BY CODICE"), Column(copy, "SELECT CODICE FROM CFGFATEL ORDER BY CODICE"));
      // the tables the copy leaves alone are read from the company again
      Assert.Same(MainDllUtl.dataModule.dbConnection1, MainDllUtl.dataModule.dbTableUsers.dbConnection);
    }

    [Fact]
    public void TableCopyToADatabaseThatCannotBeOpenedReportsTheFailure()
    {
      Open(odbc: true);
      // NESSUNO is not defined in the temporary odbc.ini, so the target cannot be opened and no
      // copy file is made.
      Assert.Contains(CopyTables("NESSUNO"), t => t.Contains("Si sono verificati errori nella copia delle tabelle."));
      Assert.False(File.Exists(Path.Combine(work, "copy.db3")));
    }

    [Fact]
    public void InvoiceSelectionReturnsTheChosenInvoiceOfTheAccountingEntry()
    {
      Open();
      SaveReceived();
      using (var user = new User())
      {
        // Action 160 returns the IDTESTATA of the invoice confirmed in the list window, the only
        // window User records here.
        int id = bridge.Execute(160, "<PARAM><NUM>2024000007</NUM><TIPO>A</TIPO></PARAM>", 0);
        Assert.Equal(Company("SELECT IDTESTATA FROM TESTAXML WHERE NUMFAT = 'V-11'"), new[] { id.ToString() });
        Assert.Single(user.Said);
      }
      // -6 is returned for an accounting entry that has no stored invoice.
      Assert.Equal(-6, bridge.Execute(160, "<PARAM><NUM>2099000001</NUM></PARAM>", 0));
    }
  }
}
