/*
 * Holds the helpers the other bridge test classes share and tests the bridge's lifecycle, version
 * and dashboard actions. The helpers locate and copy sample documents, store them through SaveXML
 * (110), and build a company: CompanyParam runs the SQL script into two new SQLite files, then
 * rewrites the sample PARAM's database paths to point at them. Unlike the other classes, the
 * constructor only creates the work folder; each test runs Configure (3) and Initialize (0) itself
 * when it needs them. Dispose closes the dashboard with action 5 only when MainDll.openForm shows
 * that something was opened.
 */
using System;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.DotNetBridge4;
using AlmeDex.OBVARIX.Invoice.DashBoard;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using DevExpress.XtraBars;
using DevExpress.XtraTreeList;
using Xunit;

namespace CsTests
{
  /// <summary>The library as the ERP host drives it: DotNetBridge4.Execute with the host's PARAM, on a company made of
  /// the host tables of stubs/ErpDatabase and the sample invoices of examples/ErpHost.</summary>
  [Collection("Database")]
  public class BridgeTests : IDisposable
  {
    /// <summary>
    /// Three parent levels up from the test assembly's folder; the examples and stubs folders are
    /// resolved from here.
    /// </summary>
    internal static readonly string Root = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..");

    /// <summary>A sample document of examples/ErpHost/data.</summary>
    internal static string Data(string name) => Path.Combine(Root, "examples", "ErpHost", "data", name + ".xml");

    /// <summary>A sample document of examples/ErpHost/data copied into a test's work folder.</summary>
    internal static string Sample(string work, string name)
    {
      string file = Path.Combine(work, name + ".xml");
      // Overwrites an existing copy, so calling it again puts back a file that a store deleted.
      File.Copy(Data(name), file, true);
      return file;
    }

    /// <summary>Stores a document as the host does (SaveXML, 110), with the PARAM's other elements.</summary>
    internal static void Store(DotNetBridge4 bridge, string file, string tags) =>
      Assert.Equal(0, bridge.Execute(110, "<PARAM><FILE>" + file + "</FILE>" + tags + "</PARAM>", 0));
    readonly string work = Path.Combine(Path.GetTempPath(), "BridgeTests-" + Guid.NewGuid().ToString("N"));
    readonly DotNetBridge4 bridge = new DotNetBridge4();

    public BridgeTests()
    {
      Directory.CreateDirectory(work);
    }

    public void Dispose()
    {
      // Tests that never initialize skip the close.
      if (MainDll.openForm != null)
        bridge.Execute(5, "", 0);
    }

    /// <summary>The host's PARAM (examples/ErpHost/param.xml) for a SQLite company in the folder work, its database
    /// files (common.db3 and the company's) made from the ERP stand-in.</summary>
    internal static string CompanyParam(string work, string company = "company.db3")
    {
      foreach (string file in new[] { "common.db3", "company.db3" })
      {
        var conn = new DBConnection();
        // Connecting to a path with no file creates the database, so each company starts empty.
        Assert.Equal(0, conn.Connect(DBConnType.SQLite, Path.Combine(work, file)));
        var table = new DBTableObj { dbConnection = conn };
        // Line comments are removed before splitting on ';', so a chunk holding only a comment
        // trims to empty and is skipped; the same script runs into both files.
        foreach (string statement in Regex.Replace(File.ReadAllText(Path.Combine(Root, "stubs", "ErpDatabase", "erp.sql")), "--.*", "").Split(';'))
          if (statement.Trim().Length > 0)
            table.ExecuteNoQuery(statement, true);
        conn.DisConnect();
      }
      // The company file name defaults to company.db3; passing another name, such as nothing.db3,
      // points the company at a file this loop never built.
      return File.ReadAllText(Path.Combine(Root, "examples", "ErpHost", "param.xml"))
        .Replace("/tmp/erphost/common.db3", Path.Combine(work, "common.db3"))
        .Replace("/tmp/erphost/company01.db3", Path.Combine(work, company));
    }

    string Param(string company = "company.db3") => CompanyParam(work, company);

    /// <summary>Stores a sample invoice as the host does (SaveXML, 110).</summary>
    void Save(string name, string tipo) => Store(bridge, Sample(work, name), "<TIPO>" + tipo + "</TIPO>");

    /// <summary>
    /// The most recently opened dashboard window of that menu.
    /// </summary>
    static MainForm Dashboard(int menuId) => Application.OpenForms.OfType<MainForm>().Last(f => f.MenuId == menuId);

    /// <summary>
    /// Bar buttons count as shown only with Visibility Always; anything else is cast to a ribbon
    /// page, as action 55's summary mode needs, and any other type throws.
    /// </summary>
    static bool Shows(object item) => item is BarItem button ? button.Visibility == BarItemVisibility.Always : ((DevExpress.XtraBars.Ribbon.RibbonPage)item).Visible;

    /// <summary>
    /// Reads the NDATA field of the DBRELEASE configuration row.
    /// </summary>
    static int Release() => Convert.ToInt32(MainDllUtl.dataModule.dbTableCfg.Select2("CODICE = " + DataModule.DBRELEASE).GetCurrentItem().GetFieldValue("NDATA"));

    [Fact]
    public void InitializeOpensTheCompanyOfThePARAMAndMakesTheWorkFolders()
    {
      string param = Param();
      Assert.Equal(0, bridge.Execute(3, param, 0));
      Assert.Equal(0, bridge.Execute(0, param, 0));
      // The company code, connection and temporary folder all come from the PARAM, and the bridge
      // registers itself as MainDll.CanFire.
      Assert.Equal("01", MainDllUtl.dataModule.ConfigData.CodDitta);
      Assert.Equal(Path.Combine(work, "company.db3"), MainDllUtl.dataModule.dbConnection1.ConnectionString);
      Assert.True(MainDll.FetTmpPathExist);
      Assert.Same(bridge, MainDll.CanFire);
    }

    [Fact]
    public void ConfigureCreatesTheTablesOfANewCompanyAtTheExpectedRelease()
    {
      Assert.Equal(0, bridge.Execute(3, Param(), 0));
      // TableExists returns 0 when the table is there.
      Assert.Equal(0, MainDllUtl.dataModule.dbTableTestaXml.TableExists());
      Assert.Equal(DataModule.ExpectedDBRel, Release());
    }

    [Fact]
    public void CreateOrAlterTablesBringsAnOlderCompanyUpToTheRelease()
    {
      Assert.Equal(0, bridge.Execute(3, Param(), 0));
      // Sets the stored release one below the expected one, so action 20 has an upgrade to
      // perform.
      Assert.Equal(0, MainDllUtl.dataModule.UpdateCfgRec(DataModule.DBRELEASE, null, DataModule.ExpectedDBRel - 1));
      Assert.Equal(0, bridge.Execute(20, "", 0));
      Assert.Equal(DataModule.ExpectedDBRel, Release());
    }

    [Fact]
    public void VersionsArePackedAsMajorMinorBuild()
    {
      Version v = typeof(DotNetBridge4).Assembly.GetName().Version;
      // Version 1.2.3 packs to 10000 + 200 + 3 = 10203, which stays unambiguous only while Minor
      // and Build are below 100.
      Assert.Equal(v.Major * 10000 + v.Minor * 100 + v.Build, bridge.Execute(2, "", 0));
      Assert.Equal(10101, bridge.Execute(6, "", 0));
    }

    [Fact]
    public void TheDashboardListsTheInvoicesOfItsPageAndItsWindowsAreCountedAndClosed()
    {
      string param = Param();
      Assert.Equal(0, bridge.Execute(3, param, 0));
      Assert.Equal(0, bridge.Execute(0, param, 0));
      Save("IT01234567890_00001", "V");
      Save("IT01234567890_00002", "V");
      Save("IT01234567890_00003", "V");
      Save("IT09876543210_00011", "A");

      // Stores three sales invoices and one received invoice, then opens menu 1, whose list must
      // show only FT-1 and FT-2.
      Assert.Equal(0, bridge.Execute(51, "", 0));
      var b2b = WinControlTests.Field<TreeList>(Dashboard(1), "treeListInvioFE");
      Assert.Equal(new[] { "FT-1", "FT-2" }, b2b.Nodes.Select(n => n.GetValue(4).ToString()).OrderBy(s => s));
      Assert.Equal(0, bridge.Execute(54, "", 0));
      var received = WinControlTests.Field<TreeList>(Dashboard(4), "treeListFattRicevute");
      // The received list's Numero column is located by name, not by a fixed index.
      Assert.Equal(new[] { "V-11" }, received.Nodes.Select(n => n.GetValue(received.Columns["Numero"].AbsoluteIndex).ToString()));

      // Action 4 counts the two dashboards opened above; after action 5 closes them it counts 0.
      Assert.Equal(2, bridge.Execute(4, "", 0));
      Assert.Equal(0, bridge.Execute(5, "", 0));
      Assert.Equal(0, bridge.Execute(4, "", 0));
      Assert.Empty(Application.OpenForms.OfType<MainForm>());
    }

    [Theory]
    [InlineData(50, 0, "xTabFirmaFatt", "btCheckXML", "btSendEmail")]
    [InlineData(51, 1, "xTabInviaFatt", "btSendEmail", "btCheckXML")]
    [InlineData(52, 2, "xtraTabFattInviareB2G", "btSendEmail", "btCheckAsOK")]
    [InlineData(53, 3, "xtraTabNotifiche", "btRiceviEmail", "btSendEmail")]
    [InlineData(54, 4, "xtraTabFattRicevute", "btContabilizza", "btSendEmail")]
    [InlineData(55, 6, "xtraTabPageDashBoardSummary", "ribbonPageChart", "ribbonPageFncSelect")]
    [InlineData(56, 7, "xtraTabOrdNSO", "btNsoToOBVARIX", "btSendEmail")]
    [InlineData(57, 8, "xtraTabAutoFatture", "btSendEmail", "btCheckXML")]
    [InlineData(61, 5, "xTabInviaFatt", "btResetSendStatus", "btSendEmail")]
    public void EachModeOpensOnItsPageWithItsButtons(int action, int menuId, string page, string shown, string hidden)
    {
      string param = Param();
      Assert.Equal(0, bridge.Execute(3, param, 0));
      Assert.Equal(0, bridge.Execute(0, param, 0));
      Assert.Equal(0, bridge.Execute(action, "", 0));
      MainForm form = Dashboard(menuId);
      var tabs = WinControlTests.Field<DevExpress.XtraTab.XtraTabControl>(form, "tabControlMain");
      // Exactly one tab page is visible, the mode's own, and it is the selected one.
      Assert.Equal(new[] { page }, tabs.TabPages.Where(p => p.PageVisible).Select(p => p.Name));
      Assert.Equal(page, tabs.SelectedTabPage.Name);
      Assert.True(Shows(WinControlTests.Field<object>(form, shown)));
      Assert.False(Shows(WinControlTests.Field<object>(form, hidden)));
    }

    [Fact]
    public void InitializeOnACompanyWithoutTablesReportsThemMissing()
    {
      // The timer finds the message box by its caption, keeps its text and closes it; shown stays
      // null if no box appears, and the final assertion then fails.
      string shown = null;
      var timer = new Timer { Interval = 300 };
      timer.Tick += (s, e) =>
      {
        Form box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Text == "Fattura Elettronica Pro");
        if (box == null) return;
        timer.Stop();
        shown = WinControlTests.MessageText(box);
        box.Close();
      };
      timer.Start();
      // nothing.db3 was never built, so Initialize finds no tables and returns -4.
      Assert.Equal(-4, bridge.Execute(0, Param("nothing.db3"), 0));
      Assert.Contains("non esistenti", shown);
    }

    [Fact]
    public void ExitAndAnUnknownActionReturnZero()
    {
      // Exit (1) and the unlisted action 99 both return 0.
      Assert.Equal(0, bridge.Execute(1, "", 0));
      Assert.Equal(0, bridge.Execute(99, "", 0));
    }
  }
}
