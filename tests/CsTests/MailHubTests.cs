/*
 * Runs the dashboard's mail and hub jobs end to end. Each test opens a company through the bridge,
 * stores invoices, and writes configuration and PEC rows to the database. It then opens MainForm
 * and clicks its bar items and grid through reflection, as a user would. A WinForms timer closes
 * every modal dialog the dashboard shows and records its text, which the tests inspect along with
 * the invoice tables, the mailbox over IMAP and the hub folders. Dispose stops the hub, deletes
 * this run's mails and removes the test's folders.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.DotNetBridge4;
using AlmeDex.OBVARIX.Invoice.DashBoard;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraTreeList;
using MailKit;
using MailKit.Net.Imap;
using MailKit.Net.Smtp;
using MailKit.Search;
using MailKit.Security;
using MimeKit;
using Xunit;
using Timer = System.Windows.Forms.Timer;

namespace CsTests
{
  /// <summary>
  /// The dashboard's mail and hub jobs, through MainForm as the host opens it (DotNetBridge4.Execute), against the
  /// mail servers of .ci/start-mail.sh (mailbox fep@pec.test) and the Var Hub stand-in (build/VarHub.exe, started here).
  /// Every mail these tests send, or make the dashboard send, has this run's id in its sender, and only those are
  /// deleted afterwards. The company is "19", so that its work folders under the temp folder are its own.
  /// </summary>
  [Collection("Mail")]
  public class MailHubTests : IDisposable
  {
    /// <summary>
    /// Invoice is the issued sample that Company stores; Received is the supplier invoice the
    /// receive tests bring in.
    /// </summary>
    const string Host = "127.0.0.1", Mailbox = "fep@pec.test", Password = "fep-pass", Invoice = "IT01234567890_00001", Received = "IT09876543210_00011";
    /// <summary>
    /// Eight hex characters of a GUID. xUnit builds a new instance for each test, so each test has
    /// its own id, work folder and sender addresses, and Dispose deletes only its own mails.
    /// </summary>
    readonly string run = Guid.NewGuid().ToString("N").Substring(0, 8);
    readonly string work;
    readonly DotNetBridge4 bridge = new DotNetBridge4();
    /// <summary>The message boxes and reports the dashboard showed, each closed once noted.</summary>
    readonly List<string> shown = new List<string>();
    /// <summary>
    /// A WinForms timer ticks on the UI thread's message loop, which keeps running while a modal
    /// dialog is open. So it can close dialogs that would otherwise block a Click until a user
    /// answered.
    /// </summary>
    readonly Timer watch = new Timer { Interval = 200 };
    /// <summary>
    /// Set only by the test that starts the hub, and killed in Dispose.
    /// </summary>
    Process hub;

    static MailHubTests()
    {
      // Runs once, before the first instance, so it takes effect before any test connects.
      MailTests.TrustTestServers();
    }

    public MailHubTests()
    {
      work = Path.Combine(Path.GetTempPath(), "mailhub-" + run);
      Directory.CreateDirectory(work);
      watch.Tick += (s, e) =>
      {
        // ToList takes a snapshot, because closing a form changes Application.OpenForms while it
        // is being enumerated.
        foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.Modal && f.Visible).ToList())
        {
          // Report forms keep their text in the private repStr field; for other dialogs, every
          // private string field is joined.
          object report = box.GetType().GetField("repStr", BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(box);
          // a message box keeps its text in a field of its own
          shown.Add(box.Text + ": " + (report ?? string.Join(" ", box.GetType().GetFields(BindingFlags.NonPublic | BindingFlags.Instance)
            .Where(f => f.FieldType == typeof(string)).Select(f => f.GetValue(box)))));
          box.Close();
        }
      };
      watch.Start();
    }

    public void Dispose()
    {
      watch.Dispose();
      if (MainDll.openForm != null)
        bridge.Execute(5, "", 0);
      if (hub != null && !hub.HasExited)
        hub.Kill();
      using (ImapClient imap = Imap())
      {
        // Only mails whose sender contains this run's id, so those of other tests and runs stay.
        IList<UniqueId> mine = imap.Inbox.Search(SearchQuery.FromContains("mailhub-" + run));
        if (mine.Count > 0)
        {
          // Flagged as deleted, then expunged by uid, so only these messages are removed.
          imap.Inbox.AddFlags(mine, MessageFlags.Deleted, true);
          imap.Inbox.Expunge(mine);
        }
        imap.Disconnect(true);
      }
      Directory.Delete(work, true);
      // the company's work folders under the temp folder (MainDll.CreateTmpPath4DownlMail)
      foreach (string folder in Directory.GetDirectories(Path.GetTempPath(), "Fep*"))
        if (Directory.Exists(Path.Combine(folder, "19")))
          Directory.Delete(Path.Combine(folder, "19"), true);
    }

    /// <summary>
    /// A company of this test (its database from the ERP stand-in, the PARAM of examples/ErpHost), configured and
    /// opened, with invoice IT01234567890_00001 stored as the host stores it (SaveXML).
    /// </summary>
    void Company()
    {
      // The bridge tests' company, with CODDIT changed to 19.
      string param = BridgeTests.CompanyParam(work)
        .Replace("<CODDIT>01</CODDIT>", "<CODDIT>19</CODDIT>");
      Assert.Equal(0, bridge.Execute(3, param, 0));
      Assert.Equal(0, bridge.Execute(0, param, 0));
      Store(Invoice);
      // unsigned B2B invoices may be sent, and each notification stored is applied to its invoice
      Setting(DataModule.CFGSENDB2BNOSIGN, null, 1);
      Setting(DataModule.CFGENABLEPROCESSESNOTIF, null, 1);
    }

    /// <summary>Stores a sample issued invoice as the host does (SaveXML).</summary>
    void Store(string name) => BridgeTests.Store(bridge, BridgeTests.Sample(work, name), "<TIPO>V</TIPO>");

    /// <summary>A row of the company configuration (CFGFATEL), then the configuration read again as Initialize reads it.</summary>
    static void Setting(int code, string sdata, double ndata)
    {
      DataModule dm = MainDllUtl.dataModule;
      // Inserts the row when none has that CODICE, otherwise updates it. A null sdata is written
      // as an empty string on insert but passed on as null on update.
      Assert.Equal(0, dm.dbTableCfg.Select2("CODICE = " + code).Eof ? dm.InsertCfgRec(code, sdata ?? "", ndata) : dm.UpdateCfgRec(code, sdata, ndata));
      // Reloads the configuration so the open company sees the new value.
      dm.ConfigData.GetCfgFromDB(dm);
    }

    /// <summary>The PEC mailbox of the company (PECCFG, as the company configuration writes it): the local servers,
    /// this run's sender address, and the exchange system's addresses.</summary>
    void Pec(string sdi1Send, string sdiStdn, string password = Password)
    {
      DataModule dm = MainDllUtl.dataModule;
      // Emptied first so that no value of a previous row goes into the insert.
      dm.dbTablePECCfg.ClearAllFieldsValue();
      foreach (var field in new Dictionary<string, object> {
        { "IMAPSRV1", Host }, { "IMAPPORT1", 10143 }, { "SMTPSRV1", Host }, { "SMTPPORT1", 10025 }, { "SRVUSER1", Mailbox }, { "SRVPWD1", password },
        { "EMAILUSR1", "azienda-mailhub-" + run + "@pec.test" }, { "DELMSG1", "N" }, { "MAILFOLDER1", "INBOX" }, { "PROTOCOLSRV1", "TLS12" },
        { "SDI1SEND", sdi1Send }, { "SDISTDN", sdiStdn }, { "UTENTE", "MARIO" }, { "ULT_AGG", "20240315" } })
        dm.dbTablePECCfg.SetFieldValue(field.Key, field.Value);
      // Inserted without a transaction. The reload below makes the mail jobs use this mailbox.
      Assert.Equal(0, dm.dbTablePECCfg.Insert(null));
      dm.ConfigData.GetCfgFromDB(dm);
    }

    /// <summary>The dashboard as the host opens it (51: the B2B invoices to send, 54: the received ones).</summary>
    MainForm Dashboard(int action = 51)
    {
      Assert.Equal(0, bridge.Execute(action, "", 0));
      // The form just opened is the last MainForm among the open forms.
      return Application.OpenForms.OfType<MainForm>().Last();
    }

    static void Click(MainForm form, string item)
    {
      BarItem bar = WinControlTests.Field<BarItem>(form, item);
      // Calls BarItem's non-public OnItemClick with the item's first link, as a click on that link
      // would; an item with no link fails here.
      typeof(BarItem).GetMethod("OnItemClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(bar, new object[] { bar.Links[0] });
    }

    static void Check(MainForm form, string number)
    {
      TreeList grid = WinControlTests.Field<TreeList>(form, "treeListInvioFE");
      // Column 4 of the send grid holds the invoice number; Single fails unless exactly one node
      // matches.
      grid.Nodes.Single(n => n.GetValue(4).ToString() == number).Checked = true;
    }

    static DBTableObj Row(DBTableObj table, string where)
    {
      CDataCursor cursor = table.Select2(where, null, false);
      // The first matching row, or null when none matches.
      return cursor.Eof ? null : cursor.GetCurrentItem();
    }

    /// <summary>
    /// STATO 'S' picks the stored invoice row. STATOFAT is its status string, which
    /// InvoiceStatus.GetStatus reads one position at a time.
    /// </summary>
    static string Status(string name) => Row(MainDllUtl.dataModule.dbTableTestaXml, "NOMEXML = '" + name + "' AND STATO = 'S'").GetFieldValue("STATOFAT").ToString();

    static List<string> History(string name)
    {
      DataModule dm = MainDllUtl.dataModule;
      object id = Row(dm.dbTableTestaXml, "NOMEXML = '" + name + "' AND STATO = 'S'").GetFieldValue("IDTESTATA");
      // The ORDER BY rides inside the WHERE text, so rows come in IDRIGA order. Each is turned
      // into "OPERAZIONE ANNOTAZIONI", trimmed, e.g. "28 Invio tramite email eseguito
      // correttamente".
      return dm.dbTableRigheXml.Select2("IDTESTATA = " + id + " ORDER BY IDRIGA", null, false).retList
        .Select(r => r.GetFieldValue("OPERAZIONE").ToString().Trim() + " " + r.GetFieldValue("ANNOTAZIONI").ToString().Trim()).ToList();
    }

    static ImapClient Imap()
    {
      var imap = new ImapClient();
      // STARTTLS on port 10143. The inbox is opened read-write so Dispose can flag and expunge.
      imap.Connect(Host, 10143, SecureSocketOptions.StartTls);
      imap.Authenticate(Mailbox, Password);
      imap.Inbox.Open(FolderAccess.ReadWrite);
      return imap;
    }

    /// <summary>The messages of the mailbox from this sender, once postfix has delivered them.</summary>
    static List<MimeMessage> Delivered(string from, int count)
    {
      using (ImapClient imap = Imap())
        for (int i = 0; ; i++, Thread.Sleep(200))
        {
          IList<UniqueId> uids = imap.Inbox.Search(SearchQuery.FromContains(from));
          if (uids.Count >= count || i == 50)
            return uids.Select(u => imap.Inbox.GetMessage(u)).ToList();
          imap.Inbox.Check();
        }
    }

    static string Copy(string file, string folder)
    {
      string copy = Path.Combine(folder, Path.GetFileName(file));
      // File.Copy doesn't overwrite, so copying the same file into a folder twice throws.
      File.Copy(file, copy);
      return copy;
    }

    [Fact]
    public void ThePecSettingsSavedInTheFlyoutReadBack()
    {
      Company();
      MainForm form = Dashboard();
      Click(form, "barBTconfigPEC");
      var panel = WinControlTests.Field<FlyoutPanel>(form, "panelCfgPEC");
      Assert.True(panel.IsPopupOpen);
      WinControlTests.Field<TextEdit>(form, "edImap1").Text = "imap.pec.test";
      WinControlTests.Field<SpinEdit>(form, "edImapPort1").Value = 10143;
      WinControlTests.Field<TextEdit>(form, "edSmtp1").Text = "smtp.pec.test";
      WinControlTests.Field<TextEdit>(form, "edMailUser1").Text = Mailbox;
      WinControlTests.Field<TextEdit>(form, "edMailPwd1").Text = Password;
      WinControlTests.Field<TextEdit>(form, "edSDIPec1Invio").Text = "sdi01@pec.fatturapa.it";
      // The Salva button is found by its text inside the flyout's FlowLayoutPanel; saving closes
      // the flyout.
      panel.Controls.OfType<FlowLayoutPanel>().Single().Controls.OfType<Button>().Single(b => b.Text == "Salva").PerformClick();
      Assert.False(panel.IsPopupOpen);

      // Opening the flyout again must show the saved values.
      Click(form, "barBTconfigPEC");
      Assert.Equal("imap.pec.test", WinControlTests.Field<TextEdit>(form, "edImap1").Text);
      Assert.Equal(10143, Convert.ToInt32(WinControlTests.Field<SpinEdit>(form, "edImapPort1").Value));
      Assert.Equal(Password, WinControlTests.Field<TextEdit>(form, "edMailPwd1").Text);
      Assert.Equal("sdi01@pec.fatturapa.it", WinControlTests.Field<TextEdit>(form, "edSDIPec1Invio").Text);
      // The save shows exactly one dialog, which the timer closed; no other dialog appeared.
      Assert.Equal(new[] { "Cruscotto fatture emesse/ricevute: Dati salvati correttamente." }, shown.Select(s => s.Trim()));
    }

    [Fact]
    public void SendingACheckedInvoiceMailsItsFileAndMarksItSent()
    {
      Company();
      // SDI1SEND is the test mailbox itself, so the invoice mail comes back to the inbox the test
      // reads.
      Pec(Mailbox, "");
      // a copy of each mail sent is kept on disk
      string copies = Directory.CreateDirectory(Path.Combine(work, "eml")).FullName;
      Setting(DataModule.CFGSAVEMAILCOPY, null, 1);
      Setting(DataModule.CFGSAVEMAILAS, null, 0);
      Setting(DataModule.CFGSAVEMAILPATH, copies, 0);
      MainForm form = Dashboard();
      Check(form, "FT-1");
      Click(form, "btSendEmail");

      Assert.Contains(shown, s => s.StartsWith("Fattura Elettronica Pro - Report invio email") && s.Contains("Email inviate : 1"));
      // Sender position '4' and history operation 28 mark the invoice as sent by mail.
      Assert.Equal('4', InvoiceStatus.GetStatus(Status(Invoice), InvoiceStatus.StatoFatturaIndex.SENDER));
      Assert.Equal("28 Invio tramite email eseguito correttamente", History(Invoice).Last());
      // The sender holds this run's id, so only this test's mail matches.
      MimeMessage mail = Delivered("azienda-mailhub-" + run, 1).Single();
      Assert.Equal("Invio fatture", mail.Subject);
      MimePart file = mail.Attachments.OfType<MimePart>().Single();
      Assert.Equal(Invoice + ".xml", file.FileName);
      var content = new MemoryStream();
      file.Content.DecodeTo(content);
      // a text part, sent with the mail's line ends
      Assert.Equal(File.ReadAllText(BridgeTests.Data(Invoice)), Encoding.UTF8.GetString(content.ToArray()).Replace("\r\n", "\n"));
      // the message sent is kept with its id, which the certified-mail receipts refer to
      DBTableObj sent = Row(MainDllUtl.dataModule.dbTableFepEml, "IDTESTATA > 0");
      // The stored IDMSG, trimmed, equals the delivered Message-Id; the .eml copy on disk carries
      // the same id.
      Assert.Equal(mail.MessageId, sent.GetFieldValue("IDMSG").ToString().Trim());
      Assert.Equal(Invoice + ".eml", sent.GetFieldValue("EMLNAME").ToString().Trim());
      Assert.Equal(mail.MessageId, MimeMessage.Load(Path.Combine(copies, Invoice + ".eml")).MessageId);

      // the certified-mail delivery receipt of that message leaves the invoice sent
      string pec = "posta-certificata-mailhub-" + run + "@pec.test";
      var receipt = new MimeMessage { Subject = "CONSEGNA: Invio fatture", Body = new TextPart("plain") { Text = "Consegnato a sdi01@pec.fatturapa.it" } };
      receipt.From.Add(MailboxAddress.Parse(pec));
      receipt.To.Add(MailboxAddress.Parse(Mailbox));
      // X-Ricevuta gives the receipt kind. X-Riferimento-Message-ID gives the sent message's id in
      // angle brackets, which are added because MimeKit's MessageId comes without them.
      receipt.Headers.Add("X-Ricevuta", "avvenuta-consegna");
      receipt.Headers.Add("X-Riferimento-Message-ID", "<" + mail.MessageId + ">");
      Send(receipt);
      // Waits for delivery before the dashboard reads the mailbox.
      Delivered(pec, 1);
      Click(form, "btRiceviEmail");
      Assert.Equal("avvenuta-consegna", Row(MainDllUtl.dataModule.dbTableFepEml, "IDTESTATA > 0").GetFieldValue("RICEVUTA").ToString().Trim());
      // The receipt is stored on the sent mail's row but leaves the sender status and the history
      // as they were.
      Assert.Equal('4', InvoiceStatus.GetStatus(Status(Invoice), InvoiceStatus.StatoFatturaIndex.SENDER));
      Assert.Equal("28 Invio tramite email eseguito correttamente", History(Invoice).Last());
    }

    static void Send(MimeMessage mail)
    {
      using (var smtp = new SmtpClient())
      {
        // The same server and account as the dashboard's mailbox, with STARTTLS on 10025.
        smtp.Connect(Host, 10025, SecureSocketOptions.StartTls);
        smtp.Authenticate(Mailbox, Password);
        smtp.Send(mail);
        smtp.Disconnect(true);
      }
    }

    [Fact]
    public void ReceivingFromTheMailboxStoresTheInvoiceAndAppliesTheDeliveryReceipt()
    {
      Company();
      string sdi = "sdi-mailhub-" + run + "@pec.test";
      // SDISTDN is this run's sender, so the dashboard takes the test's mail as coming from the
      // exchange system.
      Pec("sdi01@pec.fatturapa.it", sdi);
      var mail = new MimeMessage { Subject = "Invio file " + run };
      mail.From.Add(MailboxAddress.Parse(sdi));
      mail.To.Add(MailboxAddress.Parse(Mailbox));
      var body = new BodyBuilder { TextBody = "Fattura e ricevuta" };
      // The mail carries the supplier invoice and the delivery receipt of Invoice.
      body.Attachments.Add(BridgeTests.Data(Received));
      body.Attachments.Add(BridgeTests.Data(Invoice + "_RC_001"));
      mail.Body = body.ToMessageBody();
      Send(mail);
      Delivered(sdi, 1);

      // Action 54 opens the received-invoices dashboard, whose btRiceviEmail downloads the
      // mailbox.
      Click(Dashboard(54), "btRiceviEmail");

      Assert.Contains(shown, s => s.StartsWith("Fattura Elettronica Pro - Report ricezione email:"));
      ReceivedAndApplied();
    }

    [Fact]
    public void TheVarHubTakesTheInvoiceAndHandsOverWhatTheExchangeSystemSent()
    {
      Company();
      string fe = Path.Combine(work, "varhub-fe"), self = Path.Combine(work, "varhub-self"), download = Path.Combine(work, "varhub-in"), waiting = Path.Combine(work, "varhub-hub");
      foreach (string folder in new[] { fe, self, download, waiting })
        Directory.CreateDirectory(folder);
      // Binding to port 0 makes the system choose a free port, which is then released for the hub
      // to take.
      var free = new TcpListener(IPAddress.Loopback, 0);
      free.Start();
      int port = ((IPEndPoint)free.LocalEndpoint).Port;
      free.Stop();
      // The hub runs under mono, with the port, the folder it hands files from and the download
      // folder as arguments.
      hub = Process.Start(new ProcessStartInfo("mono", string.Join(" ", Path.Combine(BridgeTests.Root, "build", "VarHub.exe"), port, waiting, download)) { UseShellExecute = false, RedirectStandardOutput = true });
      // ReadLine blocks until the hub prints its address, so the settings below are written only
      // once it listens.
      Assert.StartsWith("Var Hub on 127.0.0.1:" + port, hub.StandardOutput.ReadLine());
      Setting(DataModule.CFGENABLEVARHUB, null, 1);
      Setting(DataModule.CFGVARHUBFEFOLDER, fe, 0);
      Setting(DataModule.CFGVARHUBNOTIFFOLDER, self, 0);
      Setting(DataModule.CFGVARHUBFRFOLDER, download, 0);
      Setting(DataModule.CFGVARHUBSRVIP, "127.0.0.1", 0);
      Setting(DataModule.CFGVARHUBSRVPORT, null, port);

      // two invoices in one go: each takes a transaction of its own
      const string second = "IT01234567890_00002";
      Store(second);

      MainForm form = Dashboard();
      Check(form, "FT-1");
      Check(form, "FT-2");
      Click(form, "btSendEmail");
      Assert.Contains(shown, s => s.StartsWith("Fattura Elettronica Pro - Report consegna fatture ad HUB") && s.Contains("Fatture consegnate : 2"));
      foreach (string sent in new[] { Invoice, second })
      {
        // Each invoice reaches the FE folder byte for byte, is marked sent, and gets history 5A.
        Assert.Equal(File.ReadAllBytes(BridgeTests.Data(sent)), File.ReadAllBytes(Path.Combine(fe, sent + ".xml")));
        Assert.Equal('4', InvoiceStatus.GetStatus(Status(sent), InvoiceStatus.StatoFatturaIndex.SENDER));
        Assert.Equal("5A Consegnata a Var Hub, in attesa spedizione", History(sent).Last());
      }

      // Files placed in the hub's waiting folder are what the receive job fetches; afterwards that
      // folder must be empty.
      Copy(BridgeTests.Data(Received), waiting);
      Copy(BridgeTests.Data(Invoice + "_RC_001"), waiting);
      Click(Dashboard(54), "btRiceviEmail");

      Assert.Contains(shown, s => s.StartsWith("Fattura Elettronica Pro - Report acquisizione fatture/ordini NSO/notifiche da HUB"));
      Assert.Empty(Directory.GetFiles(waiting));
      ReceivedAndApplied();
    }

    [Fact]
    public void InZipModeTheVarHubTakesOneArchiveAndEveryInvoiceIsMarkedDelivered()
    {
      Company();
      // No hub process in this test. With zip mode on, both invoices go into a single archive in
      // the FE folder, and each is still marked delivered.
      string fe = Path.Combine(work, "varhub-fe");
      Directory.CreateDirectory(fe);
      Setting(DataModule.CFGENABLEVARHUB, null, 1);
      Setting(DataModule.CFGVARHUBFEFOLDER, fe, 0);
      Setting(DataModule.CFGZIPMULTIPLEINVOCES, null, 1);
      const string second = "IT01234567890_00002";
      Store(second);

      MainForm form = Dashboard();
      Check(form, "FT-1");
      Check(form, "FT-2");
      Click(form, "btSendEmail");
      Assert.Contains(shown, s => s.StartsWith("Fattura Elettronica Pro - Report consegna fatture ad HUB") && s.Contains("Fatture consegnate : 2"));
      Assert.Single(Directory.GetFiles(fe, "*.zip"));
      foreach (string sent in new[] { Invoice, second })
      {
        Assert.Equal('4', InvoiceStatus.GetStatus(Status(sent), InvoiceStatus.StatoFatturaIndex.SENDER));
        Assert.Equal("5A Consegnata a Var Hub, in attesa spedizione", History(sent).Last());
      }
    }

    [Fact]
    public void AWrongMailboxPasswordGivesTheConnectionErrorAndLeavesTheInvoices()
    {
      Company();
      // The wrong password is used for both SMTP and IMAP.
      Pec(Mailbox, "", "wrong");
      MainForm form = Dashboard();
      Check(form, "FT-1");
      Click(form, "btSendEmail");
      Click(Dashboard(54), "btRiceviEmail");

      // the send stops at the connection, the download finds no mailbox open and the dashboards stay
      Assert.StartsWith("Fattura Elettronica Pro: Connessione al server SMTP fallita : ", shown.Single());
      Assert.Contains("authentication failed", shown.Single());
      // Sender position stays '0', and the history holds only the insert row.
      Assert.Equal('0', InvoiceStatus.GetStatus(Status(Invoice), InvoiceStatus.StatoFatturaIndex.SENDER));
      Assert.Equal(new[] { "00 Fattura inserita correttamente" }, History(Invoice));
      // With the dashboards still open, bridge action 4 returns 2.
      Assert.Equal(2, bridge.Execute(4, "", 0));
    }

    /// <summary>The supplier's invoice is stored among the received ones, the receipt as a processed notification of
    /// invoice IT01234567890_00001, which it marks delivered with a history row.</summary>
    void ReceivedAndApplied()
    {
      DataModule dm = MainDllUtl.dataModule;
      DBTableObj received = Row(dm.dbTableTestaXml, "NOMEXML = '" + Received + "' AND STATO = 'S'");
      Assert.Equal("V-11", received.GetFieldValue("NUMFAT").ToString().Trim());
      Assert.Equal("A", received.GetFieldValue("TIPOREG").ToString().Trim());
      // The receipt row is found by its file name and must point, through IDTESTATA, to the issued
      // invoice's row.
      DBTableObj receipt = Row(dm.dbTableNoteXml, "NOMEXML = '" + Invoice + "_RC_001'");
      Assert.Equal("3", receipt.GetFieldValue("STATONOT").ToString().Trim());
      Assert.Equal(Row(dm.dbTableTestaXml, "NOMEXML = '" + Invoice + "' AND STATO = 'S'").GetFieldValue("IDTESTATA").ToString(), receipt.GetFieldValue("IDTESTATA").ToString());
      // Applying the receipt sets the transmission position to '3'.
      Assert.Equal('3', InvoiceStatus.GetStatus(Status(Invoice), InvoiceStatus.StatoFatturaIndex.Trasmissione));
      Assert.Equal("3C Notifica gestita correttamente", History(Invoice).Last());
    }
  }
}
