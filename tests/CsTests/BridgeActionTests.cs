/*
 * Drives the host's invoice and order actions through DotNetBridge4.Execute against a new company
 * built in a per-test temporary folder. The constructor builds the company's databases, then runs
 * Configure (3) and Initialize (0). Dispose closes what the bridge opened with action 5 and
 * deletes the folder, so no test sees another's rows or files. Tests copy sample documents in with
 * Sample, store them with SaveXML (110), then check the header rows of the XML and order tables
 * and the history rows that History lists in IDRIGA order. The order tests first store an order
 * through the manual import window, and one answers a window the bridge opens by polling for it
 * with a WinForms timer.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.DotNetBridge4;
using AlmeDex.OBVARIX.Invoice.DashBoard;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using DevExpress.XtraEditors;
using DevExpress.XtraTreeList;
using Xunit;

namespace CsTests
{
  /// <summary>The host's invoice and order actions (100-180) through DotNetBridge4.Execute, on a company made of the
  /// host tables of stubs/ErpDatabase and the sample documents of examples/ErpHost/data.</summary>
  [Collection("Database")]
  public class BridgeActionTests : IDisposable
  {
    /// <summary>
    /// A GUID-named folder under the temp path, so each test instance gets its own database files
    /// and sample copies; Dispose deletes it with everything in it.
    /// </summary>
    readonly string work = Path.Combine(Path.GetTempPath(), "BridgeActionTests-" + Guid.NewGuid().ToString("N"));
    readonly DotNetBridge4 bridge = new DotNetBridge4();

    /// <summary>Makes the company's databases from the ERP stand-in, creates its tables (Configure) and opens it (Initialize).</summary>
    public BridgeActionTests()
    {
      Directory.CreateDirectory(work);
      // Configure (3) must come before Initialize (0): BridgeTests shows Initialize on a company
      // without tables returning -4.
      string param = BridgeTests.CompanyParam(work);
      Assert.Equal(0, bridge.Execute(3, param, 0));
      Assert.Equal(0, bridge.Execute(0, param, 0));
    }

    public void Dispose()
    {
      // The return value isn't checked, so the folder is deleted whatever the close reports.
      bridge.Execute(5, "", 0);
      Directory.Delete(work, true);
    }

    /// <summary>A sample document copied into the test's folder.</summary>
    string Sample(string name) => BridgeTests.Sample(work, name);

    /// <summary>
    /// Single throws unless exactly one row matches, so every lookup also asserts that the document
    /// was stored once.
    /// </summary>
    static DBTableObj Row(DBTableObj table, string where) => table.Select(where).Single();

    /// <summary>
    /// Rows of one header are sorted by IDRIGA converted to int, so row 10 follows row 9, and each
    /// is formatted as "OPERAZIONE STATOFAT2", for example "00 00000000"; the id is concatenated
    /// unquoted, as a number.
    /// </summary>
    static string[] History(object idTestata) =>
      MainDllUtl.dataModule.dbTableRigheXml.Select("IDTESTATA = " + idTestata).OrderBy(r => Convert.ToInt32(r.GetFieldValue("IDRIGA")))
        .Select(r => r.GetFieldValue("OPERAZIONE") + " " + r.GetFieldValue("STATOFAT2")).ToArray();

    [Fact]
    public void ValidateXMLChecksTheFileAgainstTheSchema()
    {
      string file = Sample("IT01234567890_00002");
      // The untouched sample validates and returns 0; the second call runs on a copy with the FT-2
      // Numero element removed, and the schema check must fail.
      Assert.Equal(0, bridge.Execute(100, "<PARAM><FILE>" + file + "</FILE><WARN>S</WARN></PARAM>", 0));
      File.WriteAllText(file, File.ReadAllText(file).Replace("<Numero>FT-2</Numero>", ""));
      Assert.Equal(FncRetCodeClass.XmlNotValidatedError, bridge.Execute(100, "<PARAM><FILE>" + file + "</FILE></PARAM>", 0));
    }

    [Fact]
    public void SaveXMLStoresTheInvoiceWithItsHistoryRowAndRemovesTheFile()
    {
      string file = Sample("IT01234567890_00001");
      // Besides the file and type, this call passes the register and entry number that the header
      // row must then hold.
      Assert.Equal(0, bridge.Execute(110, "<PARAM><FILE>" + file + "</FILE><TIPO>V</TIPO><REG>V1</REG><NUM>2024000001</NUM></PARAM>", 0));
      // A successful SaveXML deletes the source file, which SaveXMLRefusesAnInvoiceStoredBefore
      // relies on.
      Assert.False(File.Exists(file));
      DBTableObj row = Row(MainDllUtl.dataModule.dbTableTestaXml, "NOMEXML = 'IT01234567890_00001'");
      // Values are compared trimmed and as strings, so the expected array lists even the date as
      // text.
      Assert.Equal(new object[] { "FT-1", "20240315", "V", "V1", "2024000001", "S" },
        new[] { "NUMFAT", "DATAFAT", "TIPOREG", "REGIVA", "NUMMOVCO", "STATO" }.Select(f => row.GetFieldValue(f).ToString().Trim()));
      // Storing writes exactly one history row for the new header.
      Assert.Equal(new[] { "00 00000000" }, History(row.GetFieldValue("IDTESTATA")));
      // QX answers with 0 here when asked by entry number alone, without a FILE element.
      Assert.Equal(0, bridge.Execute(120, "<PARAM><NUM>2024000001</NUM><TYPE>QX</TYPE></PARAM>", 0));

      // a declaration in single quotes with a further attribute after the encoding
      file = Sample("IT01234567890_00002");
      // Rewrites the XML declaration with single quotes, a lowercase encoding and a standalone
      // attribute; the store must still parse it and read FT-2 as the invoice number.
      File.WriteAllText(file, File.ReadAllText(file).Replace("<?xml version=\"1.0\" encoding=\"UTF-8\"?>", "<?xml version='1.0' encoding='utf-8' standalone='yes'?>"));
      Assert.Equal(0, bridge.Execute(110, "<PARAM><FILE>" + file + "</FILE><TIPO>V</TIPO></PARAM>", 0));
      Assert.Equal("FT-2", Row(MainDllUtl.dataModule.dbTableTestaXml, "NOMEXML = 'IT01234567890_00002'").GetFieldValue("NUMFAT").ToString().Trim());
    }

    [Fact]
    public void SaveXMLRefusesAnInvoiceStoredBefore()
    {
      string param = "<PARAM><FILE>" + Sample("IT09876543210_00011") + "</FILE><TIPO>A</TIPO></PARAM>";
      Assert.Equal(0, bridge.Execute(110, param, 0));
      // The first store deleted the file, so the sample is copied back before the second call,
      // which must be refused only because that name was stored already.
      Sample("IT09876543210_00011");
      Assert.Equal(FncRetCodeClass.DuplicateFileName, bridge.Execute(110, param, 0));
    }

    [Fact]
    public void ViewXMLSavesThePdfBesideTheFile()
    {
      string file = Sample("IT01234567890_00003");
      // TYPE S with XSL 1 writes a PDF named after the document with an upper-case .PDF extension
      // in the same folder; the first four bytes are checked against the PDF signature.
      Assert.Equal(0, bridge.Execute(120, "<PARAM><FILE>" + file + "</FILE><TYPE>S</TYPE><XSL>1</XSL></PARAM>", 0));
      byte[] pdf = File.ReadAllBytes(Path.Combine(work, "IT01234567890_00003.PDF"));
      Assert.Equal("%PDF", System.Text.Encoding.ASCII.GetString(pdf, 0, 4));

      // a stored invoice with an attachment, asked for at POS 0: the first invoice of its file
      file = Sample("IT01234567890_00002");
      // Inserts an attachment block just before the body's closing tag, so the rendered document
      // has an attachment to handle.
      File.WriteAllText(file, File.ReadAllText(file).Replace("</FatturaElettronicaBody>", "<Allegati><NomeAttachment>nota.txt</NomeAttachment>" +
        "<FormatoAttachment>TXT</FormatoAttachment><Attachment>Y29uc2VnbmE=</Attachment></Allegati></FatturaElettronicaBody>"));
      BridgeTests.Store(bridge, file, "<TIPO>V</TIPO>");
      // Asks for the same path again after storing, at POS 0.
      Assert.Equal(0, bridge.Execute(120, "<PARAM><FILE>" + file + "</FILE><TYPE>S</TYPE><POS>0</POS><XSL>1</XSL></PARAM>", 0));
      Assert.True(File.Exists(Path.Combine(work, "IT01234567890_00002.PDF")));
    }

    [Fact]
    public void ViewXMLAnswersWhetherTheInvoiceExists()
    {
      string file = Sample("IT01234567890_00002");
      // The copied sample returns 0 and a path where nothing was copied or stored returns 1.
      Assert.Equal(0, bridge.Execute(120, "<PARAM><FILE>" + file + "</FILE><TYPE>QX</TYPE></PARAM>", 0));
      Assert.Equal(1, bridge.Execute(120, "<PARAM><FILE>" + Path.Combine(work, "IT01234567890_00099.xml") + "</FILE><TYPE>QX</TYPE></PARAM>", 0));
    }

    [Fact]
    public void SaveProtLinksAReceivedInvoiceToItsEntryAndCancelProtUndoesIt()
    {
      // The received invoice is stored first because SaveProt (130) finds it by its file name
      // alone.
      BridgeTests.Store(bridge, Sample("IT09876543210_00011"), "<TIPO>A</TIPO>");
      Assert.Equal(0, bridge.Execute(130, "<PARAM><FILE>IT09876543210_00011.xml</FILE><NUM>2024000050</NUM><PNUM>17</PNUM><PDAT>20240312</PDAT><REG>A1</REG></PARAM>", 0));
      DBTableObj row = Row(MainDllUtl.dataModule.dbTableTestaXml, "NOMEXML = 'IT09876543210_00011'");
      Assert.Equal(new object[] { "2024000050", "17", "20240312", "A1", "00330000" },
        new[] { "NUMMOVCO", "NUMPROT", "DATAPROT", "REGIVA", "STATOFAT" }.Select(f => row.GetFieldValue(f).ToString().Trim()));
      // A second link with another entry and protocol number is refused with -3.
      Assert.Equal(-3, bridge.Execute(130, "<PARAM><FILE>IT09876543210_00011.xml</FILE><NUM>2024000051</NUM><PNUM>18</PNUM></PARAM>", 0));

      // CancelProt (140) is given the file and the entry number it was linked with.
      Assert.Equal(0, bridge.Execute(140, "<PARAM><FILE>IT09876543210_00011.xml</FILE><NUM>2024000050</NUM></PARAM>", 0));
      row = Row(MainDllUtl.dataModule.dbTableTestaXml, "NOMEXML = 'IT09876543210_00011'");
      // Entry, protocol and register are emptied and STATOFAT goes back to the value recorded in
      // the first history row.
      Assert.Equal(new object[] { "", "", "", "", "00030000" },
        new[] { "NUMMOVCO", "NUMPROT", "DATAPROT", "REGIVA", "STATOFAT" }.Select(f => row.GetFieldValue(f).ToString().Trim()));
      // Store, link and cancel each add one row in that order; the refused second link added none.
      Assert.Equal(new[] { "05 00030000", "32 00330000", "50 00030000" }, History(row.GetFieldValue("IDTESTATA")));
      // Cancelling again is refused with -2.
      Assert.Equal(-2, bridge.Execute(140, "<PARAM><FILE>IT09876543210_00011.xml</FILE><NUM>2024000050</NUM></PARAM>", 0));
    }

    [Fact]
    public void RestoreXMLWritesARejectedInvoiceBackToItsFile()
    {
      string file = Sample("IT01234567890_00002");
      string original = File.ReadAllText(file);
      // Stored with a TNUM, a number and an explicit STATUS, which the first history row then
      // carries.
      Assert.Equal(0, bridge.Execute(110, "<PARAM><FILE>" + file + "</FILE><TNUM>FT2</TNUM><NUM>00002</NUM><STATUS>00000200</STATUS></PARAM>", 0));
      // A TNUM that differs from the stored one is refused with -6.
      Assert.Equal(-6, bridge.Execute(150, "<PARAM><FILE>" + file + "</FILE><TNUM>FT9</TNUM></PARAM>", 0));

      Assert.Equal(0, bridge.Execute(150, "<PARAM><FILE>" + file + "</FILE><TNUM>FT2</TNUM></PARAM>", 0));
      // The restore writes the document back with the same text as the sample before it was
      // stored.
      Assert.Equal(original, File.ReadAllText(file));
      DBTableObj row = Row(MainDllUtl.dataModule.dbTableTestaXml, "NOMEXML = 'IT01234567890_00002'");
      Assert.Equal("N", row.GetFieldValue("STATO").ToString());
      // The restore adds one history row to the stored one, keeping STATOFAT2.
      Assert.Equal(new[] { "00 00000200", "1E 00000200" }, History(row.GetFieldValue("IDTESTATA")));
      // A third call, without TNUM, is refused with -2.
      Assert.Equal(-2, bridge.Execute(150, "<PARAM><FILE>" + file + "</FILE></PARAM>", 0));
    }

    /// <summary>Stores the sample NSO order as the user does in the manual import window (62): the type, the file,
    /// ">" to read it, a reception date, "Salva" (keeping the file); gives its IDTESTATA.</summary>
    object StoreOrder()
    {
      // Action 62 opens the manual import window; ToolWindowTests.Window then fetches it.
      Assert.Equal(0, bridge.Execute(62, "", 0));
      var form = ToolWindowTests.Window<ManualImportXmlForm>();
      var file = WinControlTests.Field<ButtonEdit>(form, "btXMLName");
      // The User scope records the messages the window shows in Said, which the success check
      // below reads.
      using (var user = new ToolWindowTests.User())
      {
        WinControlTests.Field<ComboBoxEdit>(form, "cbXmlType").SelectedIndex = 3;      // Ordine NSO
        file.Text = Sample("IT01234567890_ORD1_A1");
        // The second button of the file field is the one that reads the file into the window.
        file.PerformClick(file.Properties.Buttons[1]);
        WinControlTests.Field<DateEdit>(form, "edReceivedDate").EditValue = new DateTime(2024, 3, 19);
        WinControlTests.Field<SimpleButton>(form, "btOK").PerformClick();
        Assert.Contains(user.Said, t => t.Contains("Documento correttamente inserito"));
      }
      DBTableObj row = Row(MainDllUtl.dataModule.dbTableTestaNso, "NUMORD = 'ORD-1'");
      // The order date comes from the document and the reception date from the date edit set
      // above.
      Assert.Equal("20240318 20240319", row.GetFieldValue("DATAORD") + " " + row.GetFieldValue("DTRICORD"));
      return row.GetFieldValue("IDTESTATA");
    }

    /// <summary>
    /// The order's state and the host-document fields that SaveNumOrder (170) fills and
    /// CancelProtNSO (180) empties, trimmed.
    /// </summary>
    static string[] OrderFields(object idTestata)
    {
      DBTableObj row = Row(MainDllUtl.dataModule.dbTableTestaNso, "IDTESTATA = " + idTestata);
      return new[] { "STATOORD", "NUMTEDOC", "TIPOPROT", "NUMPROT", "DATAPROT" }.Select(f => row.GetFieldValue(f).ToString().Trim()).ToArray();
    }

    [Fact]
    public void SaveNumOrderLinksAnOrderToAHostDocumentAndCancelProtNSOUndoesIt()
    {
      object id = StoreOrder();
      // another order, whose update counter neither action touches
      DBTableObj orders = MainDllUtl.dataModule.dbTableTestaNso;
      // A second order inserted directly with UPDCOUNT 0; the last assertion checks it is still 0,
      // so both actions changed only the matched order.
      Assert.Equal(0, orders.ExecuteNoQuery("INSERT INTO " + orders.TableName + " (IDTESTATA, UPDCOUNT) VALUES (999, 0)", true));
      // NUMNSO and DTNSO name the stored order (ORD-1 of 20240318), so the link needs no window.
      string link = "<PARAM><NUM>DOC-77</NUM><PNUM>12</PNUM><PDAT>20240320</PDAT><TPROT>OV</TPROT><EPSC>0201</EPSC><EPIPA>UFABCD</EPIPA><NUMNSO>ORD-1</NUMNSO><DTNSO>20240318</DTNSO></PARAM>";
      Assert.Equal(0, bridge.Execute(170, link, 0));
      Assert.Equal(new[] { "00000006", "DOC-77", "OV", "12", "20240320" }, OrderFields(id));
      // Sending the same link again is refused with -3.
      Assert.Equal(-3, bridge.Execute(170, link, 0));

      // The cancel finds the order by the host document number alone.
      Assert.Equal(0, bridge.Execute(180, "<PARAM><NUM>DOC-77</NUM></PARAM>", 0));
      Assert.Equal(new[] { "00000003", "", "", "", "" }, OrderFields(id));
      // Store, link and cancel each add one history row; the refused second link added none.
      Assert.Equal(new[] { "82 00000003", "8C 00000003", "96 00000003" }, History(id));
      // A second cancel is refused with -2.
      Assert.Equal(-2, bridge.Execute(180, "<PARAM><NUM>DOC-77</NUM></PARAM>", 0));
      Assert.Equal("0", Row(orders, "IDTESTATA = 999").GetFieldValue("UPDCOUNT").ToString());
    }

    [Fact]
    public void SaveNumOrderWithoutAMatchLinksTheOrderPickedInTheWindow()
    {
      object id = StoreOrder();
      // The tick runs while Execute(170) below has the association window open; it polls every 300
      // ms because the window and its rows appear only after the call has begun.
      var timer = new Timer { Interval = 300 };
      timer.Tick += (s, e) =>
      {
        FormAssociaOrdineNSO form = Application.OpenForms.OfType<FormAssociaOrdineNSO>().FirstOrDefault();
        TreeList orders = form == null ? null : WinControlTests.Field<TreeList>(form, "treeListOrder");
        // Returns without stopping the timer while the window or its order rows are missing, so
        // the next tick tries again.
        if (orders == null || orders.Nodes.Count == 0) return;
        timer.Stop();
        // Single asserts that the stored order is the only candidate listed, and checking it picks
        // it.
        orders.Nodes.Single().Checked = true;
        // The private click handler is called through reflection, with a null sender and empty
        // event arguments.
        typeof(FormAssociaOrdineNSO).GetMethod("btOK_Click", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, EventArgs.Empty });
      };
      timer.Start();
      // With no NUMNSO and SHOW S, the order to link comes from the window answered above.
      Assert.Equal(0, bridge.Execute(170, "<PARAM><NUM>DOC-78</NUM><PNUM>13</PNUM><PDAT>20240321</PDAT><TPROT>OV</TPROT><EPSC>0201</EPSC><EPIPA>UFABCD</EPIPA><SHOW>S</SHOW></PARAM>", 0));
      Assert.Equal(new[] { "00000006", "DOC-78", "OV", "13", "20240321" }, OrderFields(id));
      // Only the import and the link wrote history, and the link row carries the new state.
      Assert.Equal(new[] { "82 00000003", "8C 00000006" }, History(id));
      // Exactly one link row exists in the whole history table, so the pick linked one order once.
      Assert.Single(MainDllUtl.dataModule.dbTableRigheXml.Select("OPERAZIONE = '8C'"));
    }

    [Theory]
    [InlineData(100)]
    [InlineData(110)]
    [InlineData(120)]
    [InlineData(130)]
    [InlineData(140)]
    [InlineData(150)]
    [InlineData(170)]
    [InlineData(180)]
    public void AnEmptyOrUnreadableParameterIsRefused(int action)
    {
      // An empty PARAM returns -1101 and an unclosed one -1100 for each action in the list.
      Assert.Equal(-1101, bridge.Execute(action, "", 0));
      Assert.Equal(-1100, bridge.Execute(action, "<PARAM><FILE>", 0));
    }
  }
}
