/*
 * Drives the invoice dashboard window end to end: each test opens a MainForm through the bridge's
 * actions, checks or filters rows in its trees, clicks ribbon items through reflection, and then
 * reads the database or the window's controls. Clicks run synchronously, so any modal window they
 * open blocks inside its own message loop. The Windows Forms timer built in the constructor keeps
 * ticking inside that loop, records each new modal's text in the shown list and hands it to the
 * next queued answer, or closes it. A test must therefore queue its answers before the click, in
 * the order the windows will appear. The constructor seeds every test with freshly stored sample
 * invoices in a folder of its own.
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
using DevExpress.XtraBars;
using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Nodes;
using Xunit;

namespace CsTests
{
  /// <summary>The dashboard window's own jobs, through MainForm as the bridge's actions 50-57 and 61 open it, on a
  /// company with the sample invoices of examples/ErpHost in several states.</summary>
  [Collection("Database")]
  public class DashboardTests : IDisposable
  {
    /// <summary>
    /// xUnit builds a new instance for each test, so every test gets its own folder, company and
    /// timer.
    /// </summary>
    readonly string work = Path.Combine(Path.GetTempPath(), "DashboardTests-" + Guid.NewGuid().ToString("N"));
    /// <summary>
    /// One bridge serves the whole test; the constructor, Save, Open and Dispose all call Execute
    /// on it.
    /// </summary>
    readonly DotNetBridge4 bridge = new DotNetBridge4();
    /// <summary>The texts of the modal windows answered so far, in order.</summary>
    readonly List<string> shown = new List<string>();
    /// <summary>
    /// Answers are consumed first in, first out, one per newly seen modal window; once the queue is
    /// empty, a new modal is simply closed.
    /// </summary>
    readonly Queue<Action<Form>> answers = new Queue<Action<Form>>();
    /// <summary>
    /// A Windows Forms timer raises Tick on the UI thread whenever messages are pumped, including
    /// inside a modal's ShowDialog loop, which is what lets it answer windows while a click is
    /// still blocked.
    /// </summary>
    readonly Timer watch = new Timer { Interval = 200 };
    /// <summary>
    /// Marks modals already handed an answer, so that a window still open on the next tick is not
    /// answered twice and does not consume an answer meant for a later window.
    /// </summary>
    readonly HashSet<Form> answered = new HashSet<Form>();
    /// <summary>
    /// Counts consecutive ticks on which only answered windows are open; it resets as soon as a new
    /// modal shows up.
    /// </summary>
    int stuckTicks;
    /// <summary>
    /// Kept so Dispose can put the environment variable back after the constructor redirects it.
    /// </summary>
    readonly string config = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME");
    readonly string param;

    /// <summary>A company made from the ERP stand-in, its tables made by Configure, opened by Initialize, with
    /// the sample invoices stored as the host does (SaveXML) and put in the states the tests need:
    /// FT-1 not delivered, FT-2 waiting for its notification, FT-3 (PA) and AF-1 (self-invoice) to send,
    /// V-11 (received) to post.</summary>
    public DashboardTests()
    {
      // The folder must exist before the config path below and the sample files are placed under
      // it.
      Directory.CreateDirectory(work);
      // the local settings (last filter, viewer, style sheet) go to a folder of the test's own
      Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(work, "config"));
      // Both bridge calls below must return 0 before Save runs, because Save stores invoices
      // through the opened company and SetStatus updates the rows Save wrote.
      param = BridgeTests.CompanyParam(work);
      Assert.Equal(0, bridge.Execute(3, param, 0));
      Assert.Equal(0, bridge.Execute(0, param, 0));
      // The four samples stored with TIPO V are the issued invoices; the summary test's total of 4
      // counts exactly these.
      foreach (string name in new[] { "IT01234567890_00001", "IT01234567890_00002", "IT01234567890_00003", "IT01234567890_00004" })
        Save(name, "V");
      Save("IT09876543210_00011", "A");
      // Overrides the statuses the stored invoices got, so that the dashboard tests find FT-1 and
      // FT-2 under the expected filters.
      SetStatus("FT-1", "00000100");
      SetStatus("FT-2", "00000400");

      // The handler takes the last visible modal in OpenForms that has not been answered yet.
      watch.Tick += (s, e) =>
      {
        Form modal = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && f.Modal && !answered.Contains(f));
        if (modal == null)
        {
          // a window still open long after its answer is closed, so that a test never hangs on it
          Form stuck = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && f.Modal && answered.Contains(f));
          // With a 200 ms interval, the window is closed on the 26th consecutive tick, about 5.2
          // seconds after its answer left it open; "(left open)" is added to shown so the event
          // can be seen in assertions.
          if (stuck != null && ++stuckTicks > 25) { stuckTicks = 0; shown.Add("(left open)"); stuck.Close(); }
          return;
        }
        // Any new modal resets the counter, so the stuck timeout only applies after answers stop
        // arriving.
        stuckTicks = 0;
        answered.Add(modal);
        // The text is recorded before the answer runs, so shown keeps what the window showed even
        // if the answer changes or closes it.
        shown.Add(Text(modal));
        if (answers.Count > 0) answers.Dequeue()(modal);
        else modal.Close();
      };
      watch.Start();
    }

    /// <summary>
    /// The timer is stopped first, so it cannot answer or count windows that the steps below are
    /// closing.
    /// </summary>
    public void Dispose()
    {
      watch.Dispose();
      Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", config);
      // The extra bridge call runs only while the library still holds an open form.
      if (MainDll.openForm != null)
        bridge.Execute(5, "", 0);
      // The list is copied with ToList because closing a form removes it from OpenForms while the
      // loop runs.
      foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
        form.Close();
      Directory.Delete(work, true);
    }

    /// <summary>FT-1 is stored with one attachment (a small text file).</summary>
    void Save(string name, string tipo)
    {
      // The copy goes into the test folder, so the sample data is never changed; only the _00001
      // invoice gets an Allegati block, added just before its body closes.
      string file = Path.Combine(work, name + ".xml");
      string xml = File.ReadAllText(BridgeTests.Data(name));
      if (name.EndsWith("_00001"))
        xml = xml.Replace("</FatturaElettronicaBody>", "<Allegati><NomeAttachment>nota.txt</NomeAttachment><FormatoAttachment>TXT</FormatoAttachment>" +
          "<DescrizioneAttachment>Nota di consegna</DescrizioneAttachment><Attachment>Y29uc2VnbmEgYWwgbWFnYXp6aW5v</Attachment></Allegati></FatturaElettronicaBody>");
      File.WriteAllText(file, xml);
      BridgeTests.Store(bridge, file, "<TIPO>" + tipo + "</TIPO>");
    }

    /// <summary>
    /// The library's shared data module; it is only usable after the constructor has opened the
    /// company.
    /// </summary>
    static DataModule Data => MainDllUtl.dataModule;

    static void SetStatus(string numfat, string status)
    {
      // ExecuteNoQuery is expected to return 0 on success; an update that matches no invoice
      // number is not detected here.
      Assert.Equal(0, Data.dbTableTestaXml.ExecuteNoQuery("UPDATE TESTAXML SET STATOFAT = '" + status + "' WHERE NUMFAT = '" + numfat + "'"));
    }

    /// <summary>
    /// Row returns null when nothing matches, so asking for an unknown invoice ends in a
    /// NullReferenceException rather than a null status.
    /// </summary>
    static string Status(string numfat) => Row("SELECT STATOFAT FROM TESTAXML WHERE NUMFAT = '" + numfat + "'")[0];

    /// <summary>The first row a query finds, its values as text.</summary>
    static string[] Row(string sql)
    {
      List<string[]> rows = Rows(sql);
      return rows.Count > 0 ? rows[0] : null;
    }

    /// <summary>
    /// Every value is turned into text with ToString, so a database null comes back as an empty
    /// string; the reader is closed only after every row has been read.
    /// </summary>
    static List<string[]> Rows(string sql)
    {
      var found = new List<string[]>();
      System.Data.IDataReader reader = null;
      Assert.Equal(0, Data.dbConnection1.GetDataFromQuery(sql, ref reader));
      while (reader.Read())
        found.Add(Enumerable.Range(0, reader.FieldCount).Select(i => reader[i].ToString()).ToArray());
      reader.Close();
      return found;
    }

    /// <summary>Opens the dashboard of an action as the host does.</summary>
    MainForm Open(int action, int menuId)
    {
      // DoEvents lets the newly shown form finish loading before it is looked up; if several
      // MainForms share the menu id, the last one opened is returned.
      Assert.Equal(0, bridge.Execute(action, "", 0));
      Application.DoEvents();
      return Application.OpenForms.OfType<MainForm>().Last(f => f.MenuId == menuId);
    }

    static T Field<T>(object owner, string name) => WinControlTests.Field<T>(owner, name);

    /// <summary>Clicks a ribbon item; the modal windows it opens are answered meanwhile.</summary>
    static void Click(MainForm form, string item)
    {
      BarItem bar = Field<BarItem>(form, item);
      // OnItemClick is the protected method a real click goes through, so the item's handlers run
      // as they would for a user, through its first link.
      typeof(BarItem).GetMethod("OnItemClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(bar, new object[] { bar.Links[0] });
      Application.DoEvents();
    }

    static TreeList Tree(MainForm form, string name) => Field<TreeList>(form, name);

    /// <summary>
    /// Sorting makes assertions independent of the tree's display order; column 4 is the one that
    /// holds invoice numbers in these trees.
    /// </summary>
    static IEnumerable<string> Numbers(TreeList tree, int column = 4) => tree.Nodes.Select(n => n.GetValue(column).ToString()).OrderBy(s => s);

    /// <summary>
    /// Every node is set, so invoices not listed are unchecked as well, and calling it with no
    /// numbers clears all checks.
    /// </summary>
    static void Check(TreeList tree, params string[] numbers)
    {
      foreach (TreeListNode node in tree.Nodes)
        node.Checked = numbers.Contains(node.GetValue(4).ToString());
    }

    /// <summary>What a window shows: its caption, and the text of a message box or of its controls.</summary>
    static string Text(Form form)
    {
      var texts = new List<string> { form.Text };
      // Private string fields are included because a message box may keep its text in fields
      // rather than in controls; empty texts are dropped before joining with spaces.
      texts.AddRange(form.GetType().GetFields(BindingFlags.NonPublic | BindingFlags.Instance).Where(f => f.FieldType == typeof(string)).Select(f => (string)f.GetValue(form)));
      texts.AddRange(All(form).Select(c => c.Text));
      return string.Join(" ", texts.Where(t => !string.IsNullOrEmpty(t)));
    }

    /// <summary>
    /// Recursive and depth first: each control comes before its own children.
    /// </summary>
    static IEnumerable<Control> All(Control parent) => parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All(c)));

    /// <summary>Presses the button of a modal window that gives this result.</summary>
    static Action<Form> Press(DialogResult result) => form =>
    {
      // Windows without a matching button are closed with the result set directly, so the caller
      // still receives that DialogResult.
      var button = All(form).OfType<IButtonControl>().FirstOrDefault(b => b.DialogResult == result);
      if (button != null) button.PerformClick();
      else { form.DialogResult = result; form.Close(); }
    };

    /// <summary>Answers the search window: searches with no field chosen and double-clicks the row whose first
    /// column shows the text.</summary>
    static Action<Form> Choose(string text) => window =>
    {
      var search = (AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.SearchInTableForm)window;
      // Calling the Leave handler runs the search with an empty search field, which fills
      // treeList1 before a row is picked.
      typeof(AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.SearchInTableForm).GetMethod("edSearchStr_Leave", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(search, new object[] { search, EventArgs.Empty });
      TreeList found = Field<TreeList>(search, "treeList1");
      // the row is double-clicked where the mouse is
      var grid = Field<DataGridView>(found, "Grid");
      // The cell is in the first visible column with a width, on the row of the first node whose
      // column 0 equals the text; First throws if no row matches.
      var cell = grid.GetCellDisplayRectangle(grid.Columns.Cast<DataGridViewColumn>().First(c => c.Visible && c.Width > 0).Index, found.Nodes.IndexOf(found.Nodes.First(n => n.GetValue(0).ToString() == text)), false);
      // The real cursor is moved two pixels inside that cell, because the double-click handler
      // locates the row from the mouse position, not from its arguments.
      Cursor.Position = grid.PointToScreen(new System.Drawing.Point(cell.X + 2, cell.Y + 2));
      typeof(AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.SearchInTableForm).GetMethod("treeList1_DoubleClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(search, new object[] { found, EventArgs.Empty });
    };

    [Fact]
    public void AStatusFilterLeavesOnlyTheMatchingInvoicesAndClearFilterBringsThemBack()
    {
      MainForm form = Open(51, 1);
      TreeList b2b = Tree(form, "treeListInvioFE");
      // Only FT-1 and FT-2 appear on this page of action 51, so the filter check below starts from
      // a known pair.
      Assert.Equal(new[] { "FT-1", "FT-2" }, Numbers(b2b));

      // The status filter text has to match FT-2's status 00000400, set in the constructor, for
      // only FT-2 to remain.
      Field<BarEditItem>(form, "cbStatus").EditValue = "In attesa di notifica";
      Click(form, "btApplyFilter");
      Assert.Equal(new[] { "FT-2" }, Numbers(b2b));

      Click(form, "btClearFilter");
      Assert.Equal(new[] { "FT-1", "FT-2" }, Numbers(b2b));
    }

    [Fact]
    public void TheBoxInTheHeaderChecksAllTheInvoicesAndThenUnchecksThem()
    {
      MainForm form = Open(51, 1);
      TreeList b2b = Tree(form, "treeListInvioFE");
      // The point six pixels left of the middle of the first column's header is where the check
      // box is hit; the second identical mouse-up toggles it back.
      var header = b2b.ViewInfo.ColumnsInfo[b2b.Columns[0]].Bounds;
      var box = new MouseEventArgs(MouseButtons.Left, 1, header.Left + header.Width / 2 - 6, header.Top + header.Height / 2, 0);
      MethodInfo mouseUp = typeof(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic | BindingFlags.Instance);
      mouseUp.Invoke(b2b, new object[] { box });
      // Two is every node on the page, FT-1 and FT-2.
      Assert.Equal(2, b2b.GetAllCheckedNodes().Count);
      mouseUp.Invoke(b2b, new object[] { box });
      Assert.Empty(b2b.GetAllCheckedNodes());
    }

    [Fact]
    public void TheHistoryWindowListsTheRowsOfTheCheckedInvoice()
    {
      MainForm form = Open(51, 1);
      Check(Tree(form, "treeListInvioFE"), "FT-1");
      List<string> operations = null;
      string header = null;
      // The answer reads the header labels and the IDTESTATA column of each history row, then
      // closes the window itself, so no stuck-window timeout applies.
      answers.Enqueue(window =>
      {
        header = Field<Control>(window, "lNumfatt").Text + " " + Field<Control>(window, "lDataFat").Text + " " + Field<Control>(window, "lStatoFat").Text;
        TreeList rows = Field<TreeList>(window, "treeList1");
        operations = rows.Nodes.Select(n => n.GetValue(rows.Columns["IDTESTATA"].AbsoluteIndex).ToString()).ToList();
        window.Close();
      });
      Click(form, "btInvoiceDatails");
      Assert.Equal("FT-1 15/03/2024 mancata consegna", header);
      // Exactly one history row is expected, and it must belong to FT-1's own IDTESTATA.
      Assert.Equal(new[] { Row("SELECT IDTESTATA FROM TESTAXML WHERE NUMFAT = 'FT-1'")[0] }, operations);
    }

    [Fact]
    public void MarkAsDeliveredChangesTheStatusAndAddsAHistoryRow()
    {
      MainForm form = Open(51, 1);
      Check(Tree(form, "treeListInvioFE"), "FT-1");
      Click(form, "btCheckAsOK");
      // FT-1 goes from 00000100 to 00000300.
      Assert.Equal("00000300", Status("FT-1"));
      // The history row with operation 46 keeps the old status in STATOFAT and the new one in
      // STATOFAT2.
      Assert.Equal(new[] { "00000100", "00000300" }, Row("SELECT R.STATOFAT, R.STATOFAT2 FROM RIGHEXML R, TESTAXML T WHERE R.IDTESTATA = T.IDTESTATA AND T.NUMFAT = 'FT-1' AND R.OPERAZIONE = '46'"));
    }

    [Fact]
    public void TheHistoryOfNoCheckedInvoiceIsRefused()
    {
      MainForm form = Open(51, 1);
      Click(form, "btInvoiceDatails");
      // Single also proves that exactly one modal window appeared.
      Assert.Contains("Nessun documento selezionato.", shown.Single());
    }

    [Fact]
    public void MarkAsDeliveredLeavesAnInvoiceThatWasNotUndeliveredAsItWas()
    {
      MainForm form = Open(51, 1);
      Check(Tree(form, "treeListInvioFE"), "FT-2");
      Click(form, "btCheckAsOK");
      // FT-2 keeps 00000400, and one refusal message is the only window shown.
      Assert.Equal("00000400", Status("FT-2"));
      Assert.Contains("record non idonei", shown.Single());
    }

    [Fact]
    public void ResetSendStatusWithoutAReasonChangesNothing()
    {
      // Action 61 opens menu 5; only FT-2 is listed there, so node 0 is FT-2.
      MainForm form = Open(61, 5);
      Tree(form, "treeListInvioFE").Nodes[0].Checked = true;
      // The Yes goes to the first window and the Cancel to the second; the last window shown must
      // contain the refusal text.
      answers.Enqueue(Press(DialogResult.Yes));
      answers.Enqueue(Press(DialogResult.Cancel));
      Click(form, "btResetSendStatus");
      Assert.Equal("00000400", Status("FT-2"));
      Assert.Contains("nessuna motivazione", shown.Last());
    }

    [Fact]
    public void ExportWritesTheCheckedInvoicesXmlFiles()
    {
      MainForm form = Open(51, 1);
      string folder = Path.Combine(work, "export");
      Directory.CreateDirectory(folder);
      // Presetting SelectedPath points the export at the test folder, so the assertion only sees
      // the files written there.
      Field<DevExpress.XtraEditors.XtraFolderBrowserDialog>(form, "xtraFolderBrowserDialog1").SelectedPath = folder;
      Check(Tree(form, "treeListInvioFE"), "FT-1", "FT-2");
      answers.Enqueue(Press(DialogResult.OK));
      Click(form, "btExportXML");
      // Files take the names of the stored samples, not of the invoice numbers.
      Assert.Equal(new[] { "IT01234567890_00001.xml", "IT01234567890_00002.xml" }, Directory.GetFiles(folder).Select(Path.GetFileName).OrderBy(s => s));
      // After a successful export the invoice's XMLEXPYN flag is 'S'.
      Assert.Equal("S", Row("SELECT XMLEXPYN FROM TESTAXML WHERE NUMFAT = 'FT-1'")[0]);
    }
      [Fact]
    public void ChangeBookingStatusTurnsAReceivedInvoiceToNotToPost()
    {
      // Action 54 opens menu 4, the received invoices; only V-11 is there, so checking every node
      // checks V-11 alone.
      MainForm form = Open(54, 4);
      TreeList received = Tree(form, "treeListFattRicevute");
      foreach (TreeListNode node in received.Nodes) node.Checked = true;
      answers.Enqueue(Press(DialogResult.Yes));
      Click(form, "btContabChangeStatus");
      Assert.Equal("00020000", Status("V-11"));
      // The history row with operation 50 shows the change from 00030000 to 00020000, and the
      // final message counts one invoice.
      Assert.Equal(new[] { "00030000", "00020000" }, Row("SELECT R.STATOFAT, R.STATOFAT2 FROM RIGHEXML R WHERE R.OPERAZIONE = '50'"));
      Assert.Contains("E' stato modificato lo stato di 1 fatture", shown.Last());
    }

    [Fact]
    public void ResetSendStatusPutsAWaitingInvoiceBackToSendWithTheReason()
    {
      MainForm form = Open(61, 5);
      TreeList waiting = Tree(form, "treeListInvioFE");
      Assert.Equal(new[] { "FT-2" }, Numbers(waiting));
      waiting.Nodes[0].Checked = true;
      answers.Enqueue(Press(DialogResult.Yes));
      // Pressing OK keeps the reason the dialog already shows; that text is what the assertion
      // below expects in ANNOTAZIONI.
      answers.Enqueue(Press(DialogResult.OK));
      Click(form, "btResetSendStatus");
      // FT-2 returns to all zeros, so it is no longer waiting and drops out of this page's tree.
      Assert.Equal("00000000", Status("FT-2"));
      Assert.Equal("Errata configurazione indirizzo SdI per invio fatture.", Row("SELECT ANNOTAZIONI FROM RIGHEXML WHERE OPERAZIONE = '64'")[0]);
      Assert.Contains("Processata", shown.Last());
      Assert.Empty(waiting.Nodes);
    }

    [Fact]
    public void TheSummaryCountsTheInvoicesByStatusAndABarOpensTheDashboardFilteredToIt()
    {
      MainForm form = Open(55, 6);
      // The date range must include the sample invoices for them to be counted.
      Field<BarEditItem>(form, "edDaDataChart").EditValue = new DateTime(2024, 3, 1);
      Field<BarEditItem>(form, "edADataChart").EditValue = new DateTime(2024, 3, 31);
      Click(form, "btRefreshChart");
      var bars = Field<DevExpress.XtraCharts.ChartControl>(form, "chartControlFE2");
      // Value is read through reflection because the property used is not public; the counts add
      // up, 2 + 1 + 1 + 0 + 0 = 4, the four issued samples.
      Assert.Equal(new[] { "Documenti da inviare:2", "Documenti in attesa notifica:1", "Documenti mancata consegna:1", "Documenti scartate:0", "Documenti emesse:0", "Totale doc.:4" },
        bars.Series[0].Points.Select(p => p.Argument + ":" + typeof(DevExpress.XtraCharts.SeriesPoint).GetProperty("Value", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(p)));

      ClickPoint(bars, "Documenti in attesa notifica");
      // The bar opens a new MainForm, the last one opened, on menu 1 with the status filter
      // already set to that bar.
      MainForm filtered = Application.OpenForms.OfType<MainForm>().Last();
      Assert.NotSame(form, filtered);
      Assert.Equal(1, filtered.MenuId);
      Assert.Equal("In attesa di notifica", Field<BarEditItem>(filtered, "cbStatus").EditValue);
      Assert.Equal(new[] { "FT-2" }, Numbers(Tree(filtered, "treeListInvioFE")));
    }

    [Fact]
    public void OnTheSummaryPageOfTheWholeDashboardViewHistoryAndAttachmentsFindNoDocument()
    {
      MainForm form = Open(55, 6);
      // With the filter off, the total bar opens the whole dashboard, whose MenuId is -1.
      Click(form, "btFilterOffChart");
      ClickPoint(Field<DevExpress.XtraCharts.ChartControl>(form, "chartControlFE2"), "Totale doc.");
      MainForm all = Application.OpenForms.OfType<MainForm>().Last();
      Assert.Equal(-1, all.MenuId);
      var tabs = Field<DevExpress.XtraTab.XtraTabControl>(all, "tabControlMain");
      tabs.SelectedTabPage = Field<DevExpress.XtraTab.XtraTabPage>(all, "xtraTabPageDashBoardSummary");
      Click(all, "barButtonViewFIle");
      Click(all, "btInvoiceDatails");
      Click(all, "barButtonViewAttach");
      // Each of the three buttons refuses on the summary page, so the refusal text is counted
      // three times.
      Assert.Equal(3, shown.Count(t => t.Contains("Nessun documento selezionato.")));
    }

    /// <summary>Clicks a chart where it draws the point of this argument.</summary>
    static void ClickPoint(DevExpress.XtraCharts.ChartControl chart, string argument)
    {
      // The chart is scanned in 2 pixel steps; the first point whose hit test shows the argument
      // gets a left click there, and a chart with no such point fails the test.
      for (int x = 0; x < chart.Width; x += 2)
        for (int y = 0; y < chart.Height; y += 2)
          if (chart.CalcHitInfo(x, y).SeriesPoint?.Argument.ToString() == argument)
          {
            typeof(Control).GetMethod("OnMouseClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(chart, new object[] { new MouseEventArgs(MouseButtons.Left, 1, x, y, 0) });
            Application.DoEvents();
            return;
          }
      Assert.Fail("no " + argument + " on the chart");
    }

    [Fact]
    public void PrintOfTwoCheckedInvoicesShowsOneMergedPdfWithBoth()
    {
      MainForm form = Open(51, 1);
      Check(Tree(form, "treeListInvioFE"), "FT-1", "FT-2");
      // asked once for the style sheet of all: the simplified one
      answers.Enqueue(window =>
      {
        // Choosing value 2 in the style sheet radio group and pressing OK answers the single
        // question for both invoices.
        Field<DevExpress.XtraEditors.RadioGroup>(window, "rgStyleSheet").EditValue = 2;
        Field<DevExpress.XtraEditors.SimpleButton>(window, "btOK").PerformClick();
      });
      Click(form, "barButtonViewFIle");
      PdfViewerFormMT viewer = Application.OpenForms.OfType<PdfViewerFormMT>().Single();
      // The selected tab's Tag holds the PdfViewer of the merged document; two pages means both
      // invoices were merged into it.
      var pages = (DevExpress.XtraPdfViewer.PdfViewer)Field<DevExpress.XtraTab.XtraTabControl>(viewer, "tabPdf").SelectedTabPage.Tag;
      Assert.Equal(2, pages.PageCount);
      string merged = Field<string>(pages, "path");
      viewer.Close();
      // The merged file and its .tmp companion are deleted, because they are written outside the
      // test folder, which Dispose removes.
      File.Delete(merged);
      File.Delete(Path.ChangeExtension(merged, ".tmp"));
    }

    [Fact]
    public void EnglishShowsTheEnglishCaptions()
    {
      MainForm form = Open(51, 1);
      Click(form, "cbEng");
      // The language choice is saved in CFGFATEL under the CFGLANGUAGE code.
      Assert.Equal("English", Row("SELECT SDATA FROM CFGFATEL WHERE CODICE = " + DataModule.CFGLANGUAGE)[0]);
      var captions = new System.Resources.ResourceManager("AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources", typeof(MainForm).Assembly);
      // The Italian and English texts of ConfigPEC must differ, or the caption check below would
      // pass without any switch taking place.
      Assert.NotEqual(captions.GetString("ConfigPEC", new System.Globalization.CultureInfo("it")), captions.GetString("ConfigPEC", new System.Globalization.CultureInfo("en")));
      Assert.Equal(captions.GetString("ConfigPEC", new System.Globalization.CultureInfo("en")), Field<BarItem>(form, "barBTconfigPEC").Caption);
    }

    [Fact]
    public void AboutShowsTheLibraryVersion()
    {
      MainForm form = Open(51, 1);
      Click(form, "btInfo");
      Assert.True(Field<DevExpress.Utils.FlyoutPanel>(form, "flyoutPanelInfo").IsPopupOpen);
      // The label only has to end with the version, so any prefix text is allowed.
      Assert.EndsWith(AlmeDex.OBVARIX.FEP.DPFEPlibrary.GetVersion(), Field<Control>(form, "lApplVer").Text);
    }

    [Fact]
    public void TheLegendShowsTheStatusColoursOfThePage()
    {
      MainForm form = Open(51, 1);
      Click(form, "btLegenda");
      var legend = Field<DevExpress.Utils.FlyoutPanel>(form, "flyoutLegend");
      Assert.True(legend.IsPopupOpen);
      // At least one visible label with text shows that the legend was filled for this page.
      Assert.Contains(All(legend).OfType<DevExpress.XtraEditors.LabelControl>(), l => l.Visible && l.Text.Length > 0);
    }

    [Fact]
    public void SettingsAreSavedInTheLocalConfiguration()
    {
      MainForm form = Open(51, 1);
      Click(form, "btSettings");
      // The check box is changed before the panel's first button is pressed, so the value is
      // written when the settings are saved.
      Field<DevExpress.XtraEditors.CheckEdit>(form, "cbNoSaveLastFilter").Checked = true;
      var settings = Field<DevExpress.Utils.FlyoutPanel>(form, "flyoutSettings");
      Assert.True(settings.IsPopupOpen);
      // The first button of the panel's button panel is found among its WinForms buttons by its
      // caption.
      All(settings).OfType<Button>().First(b => b.Text == settings.OptionsButtonPanel.Buttons[0].Caption).PerformClick();
      Assert.False(settings.IsPopupOpen);
      // The file lands under the config folder the constructor set in XDG_CONFIG_HOME.
      Assert.Contains("<NoSaveLastFilter>true</NoSaveLastFilter>", File.ReadAllText(Path.Combine(work, "config", "siglapp", "DPSDashBoard.cfg")));
    }

    [Fact]
    public void TheImportLogListsTheErrorsNotYetHandled()
    {
      // Two import log rows are added, with RETCOD -3 and 0, both with MOSTRA_SN 'S'.
      foreach (string row in new[] { "'IT01234567890_00009.xml', '-3', 'S'", "'IT01234567890_00008.xml', '0', 'S'" })
        Assert.Equal(0, Data.dbTableTestaXml.ExecuteNoQuery("INSERT INTO FEPIMPFE (IDCOMPANY, NOMEXML, RETCOD, MOSTRA_SN, DATA, ORA) VALUES ('1', " + row + ", '20240315', '10:00:00')"));
      MainForm form = Open(54, 4);
      Click(form, "btShowLogImportFE");
      ShowFEImportSvcForm log = Application.OpenForms.OfType<ShowFEImportSvcForm>().Single();
      TreeList rows = Field<TreeList>(log, "treeList1");
      // Only the -3 row is listed; column 6 holds the file name.
      Assert.Equal(new[] { "IT01234567890_00009.xml" }, rows.Nodes.Select(n => n.GetValue(6).ToString()));
      log.Close();
    }

    [Fact]
    public void TheAttachmentsOfTheCheckedInvoiceShowInTheFlyout()
    {
      MainForm form = Open(51, 1);
      Check(Tree(form, "treeListInvioFE"), "FT-1");
      Click(form, "barButtonViewAttach");
      Assert.True(Field<DevExpress.Utils.FlyoutPanel>(form, "flyoutPanelShowAttachs").IsPopupOpen);
      // FT-1 is the only invoice Save stored with an attachment.
      Assert.Equal(new[] { "nota.txt" }, Field<AttachsFormCtrl>(form, "attachsFormCtrl1").Attachs.Select(a => a.fileName));
    }

    [Fact]
    public void AReceivedInvoiceIsAssignedToTheChosenUser()
    {
      // The CFGFATEL row enables the per-user filter; the company is then opened again with ISUSER
      // so the assign button becomes visible.
      Assert.Equal(0, Data.dbTableTestaXml.ExecuteNoQuery("INSERT INTO CFGFATEL (CODICE, SDATA, NDATA) VALUES (" + DataModule.CFGENABLEFILTERINVOICEFORUSER + ", 'Contabilizzazione per utente', 1)"));
      // the host's user is a user of the company's users (PARAM ISUSER)
      Assert.Equal(0, bridge.Execute(0, param.Replace("</PARAM>", "<ISUSER>1</ISUSER></PARAM>"), 0));
      MainForm form = Open(54, 4);
      Assert.Equal(BarItemVisibility.Always, Field<BarItem>(form, "btAssignFRUser").Visibility);
      foreach (TreeListNode node in Tree(form, "treeListFattRicevute").Nodes) node.Checked = true;
      // the user is searched among the company's users, then confirmed
      Form choice = null;
      answers.Enqueue(window =>
      {
        choice = window;
        var user = Field<DevExpress.XtraEditors.ButtonEdit>(window, "edSPPUser");
        // BeginInvoke lets this answer return before the search window opens, so the timer can
        // answer that window as a new modal.
        window.BeginInvoke((Action)(() => window.GetType().GetMethod("edSPPUser_ButtonClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(window, new object[] { user, null })));
      });
      answers.Enqueue(search =>
      {
        Choose("MARIO")(search);
        // OK is posted to the first window, so it is pressed after Choose returns, once the search
        // window has been answered.
        choice.BeginInvoke((Action)(() => Field<DevExpress.XtraEditors.SimpleButton>(choice, "btOK").PerformClick()));
      });
      Click(form, "btAssignFRUser");
      Assert.Equal("MARIO", Row("SELECT UTENTEFR FROM TESTAXML WHERE NUMFAT = 'V-11'")[0]);
      // The assignment also adds a history row with operation 78.
      Assert.NotNull(Row("SELECT IDRIGA FROM RIGHEXML WHERE OPERAZIONE = '78'"));
    }

    [Fact]
    public void TheNameSearchFillsTheFilterWithTheChosenCustomer()
    {
      MainForm form = Open(51, 1);
      answers.Enqueue(Choose("ROSSI FORNITURE SRL"));
      var edit = Field<DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit>(form, "repositoryItemButtonEdit1");
      // The button's click handler is called directly, so the search window opens as a modal and
      // is answered from the queue.
      typeof(MainForm).GetMethod("repositoryItemButtonEdit1_ButtonClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { edit, null });
      Assert.Equal("ROSSI FORNITURE SRL", Field<BarEditItem>(form, "edRagSoc").EditValue);
    }
  }
}
