/*
 * Drives the invoice dashboard's MainForm through DotNetBridge4 the way a host program would. Each
 * test builds a company in its own temp folder with Company, opens a form with Open, ticks invoice
 * rows with Check and fires a ribbon item with Click, whose timer answers the dialogs that appear
 * meanwhile. Subscribe records each host event as "id parameter" in events and can reply through
 * the bridge, which is how the restore, revision and posting hand-offs are observed. Outcomes are
 * read from what Click collects and from the TESTAXML row that Invoice fetches.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.DotNetBridge4;
using AlmeDex.OBVARIX.Invoice.DashBoard;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using DevExpress.XtraBars;
using DevExpress.XtraRichEdit;
using DevExpress.XtraTreeList;
using Microsoft.Win32;
using Xunit;

namespace CsTests
{
  /// <summary>The dashboard's XML check, signing and the jobs it hands to the host through MainDll.CanFire, clicked on
  /// MainForm as DotNetBridge4.Execute opens it, on a company made as BridgeTests makes it.</summary>
  [Collection("Database")]
  public class SignEventTests : IDisposable
  {
    /// <summary>
    /// Registry key under HKCU that only the licence test creates; Dispose removes it after every
    /// test, and the false argument there keeps a missing key from throwing.
    /// </summary>
    const string CardKey = @"Software\Cyberia\ZapCard\Plugins\StandInCard";
    /// <summary>
    /// A fresh GUID per test instance keeps each test's company files apart; the "N" format has no
    /// dashes.
    /// </summary>
    readonly string work = Path.Combine(Path.GetTempPath(), "SignEventTests-" + Guid.NewGuid().ToString("N"));
    readonly DotNetBridge4 bridge = new DotNetBridge4();
    /// <summary>
    /// Filled by the Subscribe handler in firing order, so tests can compare the whole sequence
    /// with one Assert.Equal.
    /// </summary>
    readonly List<string> events = new List<string>();

    public SignEventTests()
    {
      Directory.CreateDirectory(work);
    }

    public void Dispose()
    {
      // Action 5 runs only while a dashboard form is still registered, so a test that failed
      // before opening one skips it.
      if (MainDll.openForm != null)
        bridge.Execute(5, "", 0);
      // Deleting the key before the work folder means a failed key removal still leaves the
      // per-test folder to be cleaned on the next line only if this one succeeds.
      Registry.CurrentUser.DeleteSubKeyTree(CardKey, false);
      // the files the dashboard writes to the temp folder for the host
      foreach (string name in new[] { "IT01234567890_00002.xml", "IT09876543210_00011.xml" })
        File.Delete(Path.Combine(Path.GetTempPath(), name));
      Directory.Delete(work, true);
    }

    /// <summary>Makes the company (ERP tables, then Configure and Initialize) and stores the invoices as the host does
    /// (SaveXML, 110): each is a sample file name, or name=content.</summary>
    void Company(params string[] invoices)
    {
      // One parameter feeds both calls, so the company is made and then opened on the same SQLite
      // files in work; each must return 0 or the test stops here rather than at a later click.
      string param = BridgeTests.CompanyParam(work);
      Assert.Equal(0, bridge.Execute(3, param, 0));
      Assert.Equal(0, bridge.Execute(0, param, 0));
      foreach (string invoice in invoices)
      {
        // Splitting at the first '|' only (limit 2) keeps any '|' in the stored content intact:
        // "IT01234567890_00002|<TIPO>V</TIPO><TNUM>D0000002</TNUM>" gives the sample name and that
        // tag string, and a bare name falls back to "<TIPO>V</TIPO>".
        string[] parts = invoice.Split(new[] { '|' }, 2);
        BridgeTests.Store(bridge, BridgeTests.Sample(work, parts[0]), parts.Length > 1 ? parts[1] : "<TIPO>V</TIPO>");
      }
    }

    /// <summary>The host: notes each event and answers it with answer, when given.</summary>
    void Subscribe(Action<int, string> answer = null)
    {
      // The answer runs inside the event call, after the event is noted, so a reply such as
      // Execute(130, …) reaches the bridge while the dashboard is still waiting for FireEvent to
      // return.
      bridge.OnFireEvent += (id, parameter, hwnd) =>
      {
        events.Add(id + " " + parameter);
        answer?.Invoke(id, parameter);
      };
    }

    MainForm Open(int action, int menuId)
    {
      Assert.Equal(0, bridge.Execute(action, "", 0));
      // Last picks the newest form for that menu in case an earlier one is still open; it throws,
      // failing the test, when none matches.
      return Application.OpenForms.OfType<MainForm>().Last(f => f.MenuId == menuId);
    }

    static void Check(MainForm form, string tree, string number)
    {
      TreeList list = WinControlTests.Field<TreeList>(form, tree);
      // Single throws unless exactly one row's trimmed Numero equals number, so a missing or
      // duplicated invoice fails here; checking the row is what selects it for the ribbon action.
      list.Nodes.Single(n => n.GetValue(list.Columns["Numero"].AbsoluteIndex).ToString().Trim() == number).Checked = true;
    }

    /// <summary>Clicks a ribbon item; each window that opens meanwhile is noted and answered: a message box with Yes
    /// (or OK), the PIN form with a PIN, a report closed once read. Returns the messages and reports, in order.</summary>
    static List<string> Click(MainForm form, string item)
    {
      var shown = new List<string>();
      // A Windows Forms timer ticks on the UI thread, so its ticks are pumped by the modal loops
      // the click opens and every 200 ms it can answer a dialog while the click is still running.
      var timer = new Timer { Interval = 200 };
      timer.Tick += (s, e) =>
      {
        // A snapshot of the visible forms, because pressing buttons and closing reports changes
        // Application.OpenForms while the loop runs.
        foreach (Form open in Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToList())
        {
          if (open.GetType().Name == "MessageBoxForm")
          {
            shown.Add(WinControlTests.MessageText(open));
            // Yes is preferred; a box without one, such as a single OK box, gets its first button.
            Button yes = open.Controls.OfType<Button>().FirstOrDefault(b => b.DialogResult == DialogResult.Yes || b.Text == "Yes")
                      ?? open.Controls.OfType<Button>().First();
            yes.PerformClick();
          }
          else if (open is SignReqPinStd pin)
          {
            pin.Controls.OfType<TextBox>().Single().Text = "12345678";
            ((Button)pin.AcceptButton).PerformClick();
          }
          else if (open is ViewValidateResultForm report && WinControlTests.Field<RichEditControl>(report, "reResult").Text.Length > 0)
          {
            shown.Add(WinControlTests.Field<RichEditControl>(report, "reResult").Text);
            report.Close();
          }
        }
      };
      timer.Start();
      BarItem bar = WinControlTests.Field<BarItem>(form, item);
      // OnItemClick is non-public, so reflection raises the click through the item's first link;
      // the call returns only when the click handler has finished.
      typeof(BarItem).GetMethod("OnItemClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(bar, new object[] { bar.Links[0] });
      // Dialogs opening after the click returns are no longer answered.
      timer.Dispose();
      return shown;
    }

    static DBTableObj Invoice(string name)
    {
      // The name is pasted into the filter between quotes, and Single requires exactly one stored
      // row with that NOMEXML.
      return MainDllUtl.dataModule.dbTableTestaXml.Select("NOMEXML = '" + name + "'").Single();
    }

    [Fact]
    public void CheckingAValidAndABrokenInvoiceReportsOneError()
    {
      // Built from sample 00001 with the Divisa element removed and renumbered to 00005 and FT-5,
      // so it is stored as a separate invoice that differs by that one element.
      string broken = File.ReadAllText(BridgeTests.Data("IT01234567890_00001"))
        .Replace("<Divisa>EUR</Divisa>", "").Replace(">00001<", ">00005<").Replace("FT-1", "FT-5");
      Company("IT01234567890_00001");
      File.WriteAllText(Path.Combine(work, "IT01234567890_00005.xml"), broken);
      BridgeTests.Store(bridge, Path.Combine(work, "IT01234567890_00005.xml"), "<TIPO>V</TIPO>");
      MainForm form = Open(50, 0);
      Check(form, "treeListFirmaFatt", "FT-1");
      Check(form, "treeListFirmaFatt", "FT-5");

      // Single asserts the check shows only its report and no message box.
      string report = Click(form, "btCheckXML").Single();

      Assert.Contains("Report verifica fatture", report);
      Assert.Single(Regex.Matches(report, "Fattura validata correttamente"));
      Assert.Single(Regex.Matches(report, "Fattura validata con errori"));
      Assert.Contains("Divisa", report);
      // The validation position of STATOFAT ends as '3' for the intact invoice and '1' for the one
      // missing Divisa.
      Assert.Equal('3', InvoiceStatus.GetStatus(Invoice("IT01234567890_00001").GetFieldValue("STATOFAT").ToString(), InvoiceStatus.StatoFatturaIndex.Validazione_Val));
      Assert.Equal('1', InvoiceStatus.GetStatus(Invoice("IT01234567890_00005").GetFieldValue("STATOFAT").ToString(), InvoiceStatus.StatoFatturaIndex.Validazione_Val));
    }

    [Fact]
    public void SigningIsRefusedByTheLicenceAndTheInvoiceStaysUnsigned()
    {
      // The key's default value names the card plugin; Dispose deletes the key again.
      using (RegistryKey key = Registry.CurrentUser.CreateSubKey(CardKey))
        key.SetValue("", "CardPlugin.dll");
      Company("IT01234567890_00001");
      // The stored bytes are kept before signing so the end of the test can show the refused
      // signature left FILEXML untouched.
      byte[] xml = (byte[])Invoice("IT01234567890_00001").GetFieldValue("FILEXML");
      MainForm form = Open(50, 0);
      Check(form, "treeListFirmaFatt", "FT-1");

      string report = Click(form, "barButtonFirma").Single();

      Assert.Contains("Fatture correttamente firmate : 0.", report);
      Assert.Contains("Fatture firmate con errore: 1.", report);
      Assert.Contains("FT-1", report);
      Assert.Contains("Licenza della libreria di firma non attivata: firma non eseguita.", report);
      DBTableObj invoice = Invoice("IT01234567890_00001");
      Assert.Equal("xml", invoice.GetFieldValue("FIRMA").ToString());
      Assert.Equal(xml, (byte[])invoice.GetFieldValue("FILEXML"));
      // a refused signature (-2) is recorded as a signing error, never as signed
      Assert.Equal(1, InvoiceStatus.GetSignStatus(invoice.GetFieldValue("STATOFAT").ToString()));
    }

    [Fact]
    public void RestoringARejectedInvoiceHandsItToTheHostAndSetsItAside()
    {
      Subscribe();
      // The TNUM and NUM tags stored here reappear verbatim in the parameter of event 30 below.
      Company("IT01234567890_00002|<TIPO>V</TIPO><TNUM>D0000002</TNUM><NUM>2024000001</NUM>");
      Reject("IT01234567890_00002");
      MainForm form = Open(51, 1);
      Check(form, "treeListInvioFE", "FT-2");

      List<string> shown = Click(form, "btRiattiva");

      string file = Path.Combine(Path.GetTempPath(), "IT01234567890_00002.xml");
      // Exactly one event, id 30, whose FILE is the copy written to the temp folder, which is why
      // Dispose deletes that file name.
      Assert.Equal(new[] { "30 <PARAM><FILE><![CDATA[" + file + "]]></FILE><PROG>00002</PROG><TNUM>D0000002</TNUM><NUM>2024000001</NUM></PARAM>" }, events);
      Assert.True(File.Exists(file));
      Assert.Contains("Fattura ripristinata con successo!", shown.Last());
      // STATO becomes "N" once the host took the file; the next test shows it stays "S" when no
      // host answers.
      Assert.Equal("N", Invoice("IT01234567890_00002").GetFieldValue("STATO").ToString());
    }

    [Fact]
    public void WithNoHostFireEventReturnsMinusOneAndTheInvoiceIsReportedNotRestored()
    {
      Company("IT01234567890_00002|<TIPO>V</TIPO><TNUM>D0000002</TNUM><NUM>2024000001</NUM>");
      Reject("IT01234567890_00002");
      MainForm form = Open(51, 1);
      Check(form, "treeListInvioFE", "FT-2");

      List<string> shown = Click(form, "btRiattiva");

      // With no OnFireEvent subscriber, FireEvent answers -1, the value the dashboard then reports
      // as a failed restore.
      Assert.Equal(-1, MainDll.CanFire.FireEvent(30, "", 0));
      Assert.Contains("Non è stato possibile ripristinare una fattura!", shown.Last());
      Assert.Equal("S", Invoice("IT01234567890_00002").GetFieldValue("STATO").ToString());
      Assert.False(File.Exists(Path.Combine(Path.GetTempPath(), "IT01234567890_00002.xml")));
    }

    /// <summary>Marks an invoice rejected by the exchange system, as its NS notification does.</summary>
    static void Reject(string name)
    {
      // The NS notification item supplies the flag value and status position that SetStatus
      // applies, mirroring how that notification changes an invoice.
      InvoiceStatus.NotificationItem ns = InvoiceStatus.Notifications["NS"];
      DataModule dm = MainDllUtl.dataModule;
      // The new status string is derived from the invoice's current STATOFAT, with only the
      // position named by the notification changed.
      string status = InvoiceStatus.SetStatus(Invoice(name).GetFieldValue("STATOFAT").ToString(), (InvoiceStatus.ValoreStato)ns.FlagNewValues[0], (InvoiceStatus.StatoFatturaIndex)ns.FlagToModifyIndex[0]);
      // Clearing the field buffer first means the update filtered by NOMEXML carries only the new
      // STATOFAT.
      dm.dbTableTestaXml.ClearAllFieldsValue();
      dm.dbTableTestaXml.SetFieldValue("STATOFAT", status);
      Assert.Equal(0, dm.dbTableTestaXml.Update("NOMEXML = '" + name + "'"));
    }

    [Fact]
    public void RevisingTheDocumentAndTheVatEntriesHandTheirNumbersToTheHost()
    {
      Subscribe();
      Company("IT01234567890_00002|<TIPO>V</TIPO><TNUM>D0000002</TNUM><NUM>2024000001</NUM>");
      MainForm form = Open(51, 1);
      Check(form, "treeListInvioFE", "FT-2");

      // Neither revision shows a dialog; each only fires an event to the host.
      Assert.Empty(Click(form, "btRevisioneDoc"));
      Assert.Empty(Click(form, "btRevisionePNIVA"));

      // The document revision sends event 20 with TNUM and the VAT revision event 10 with NUM, in
      // click order.
      Assert.Equal(new[] { "20 D0000002", "10 2024000001" }, events);
    }

    [Fact]
    public void PostingAReceivedInvoiceFiresItsTagAndTheHostsAnswerPostsIt()
    {
      // Starts at 1 so the last check proves the host's reply really ran and returned 0.
      int answered = 1;
      Subscribe((id, parameter) =>
      {
        var doc = new XmlDocument();
        doc.LoadXml(parameter);
        // The reply echoes FILE and POS from the event and adds the posting data; PNUM 15 is what
        // later appears as NUMPROT.
        answered = bridge.Execute(130, "<PARAM><FILE>" + doc.SelectSingleNode("/PARAM/FILE").InnerText + "</FILE><POS>" + doc.SelectSingleNode("/PARAM/POS").InnerText +
                                       "</POS><NUM>2024000002</NUM><PNUM>15</PNUM><PDAT>20240320</PDAT><REG>A1</REG><TPRG>A</TPRG></PARAM>", 0);
      });
      Company("IT09876543210_00011|<TIPO>A</TIPO><REG>A1</REG>");
      MainForm form = Open(54, 4);
      Check(form, "treeListFattRicevute", "V-11");

      Click(form, "btContabilizza");

      string file = Path.Combine(Path.GetTempPath(), "IT09876543210_00011.xml");
      // The button's Tag is the event id it fires, matching the 40 in events.
      Assert.Equal(40, (int)WinControlTests.Field<BarItem>(form, "btContabilizza").Tag);
      Assert.Equal(new[] { "40 <PARAM><FILE><![CDATA[" + file + "]]></FILE><POS>1</POS></PARAM>" }, events);
      // The file handed to the host is byte for byte the stored FILEXML.
      Assert.Equal((byte[])Invoice("IT09876543210_00011").GetFieldValue("FILEXML"), File.ReadAllBytes(file));
      Assert.Equal(0, answered);
      DBTableObj invoice = Invoice("IT09876543210_00011");
      Assert.Equal("15", invoice.GetFieldValue("NUMPROT").ToString());
      Assert.Equal('3', InvoiceStatus.GetStatus(invoice.GetFieldValue("STATOFAT").ToString(), InvoiceStatus.StatoFatturaIndex.Contabilizzata));

      // InvoiceConnect refreshes the received invoices' dashboard, which lists those not posted yet
      Assert.Empty(WinControlTests.Field<TreeList>(form, "treeListFattRicevute").Nodes);
    }
  }
}
