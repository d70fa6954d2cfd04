/*
 * Runs the mail wrappers against the local SMTP and IMAP servers. One test sends three messages,
 * waits until the mailbox holds them, then downloads through a sender-or-header filter and checks
 * the attachments saved, the report row and the .eml history copy, and that the downloaded
 * messages were deleted. The other two tests check how a send failure and bad credentials are
 * reported. The static constructor installs a process-wide certificate callback before any test
 * runs, and the collection keeps these tests from running beside the logger tests that read the
 * same log.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Security.Authentication;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using MailKit;
using MailKit.Search;
using MimeKit;
using SolraLix;
using Xunit;

namespace CsTests
{
  // alone: the mail classes write to the DPSLogger that LoggerTests reads back
  [CollectionDefinition("Mail", DisableParallelization = true)]
  public class MailCollection { }

  /// <summary>
  /// Against the servers .ci/start-mail.sh starts: SMTP 127.0.0.1:10025 and IMAP 127.0.0.1:10143
  /// (STARTTLS with a self-signed certificate), mailbox fep@pec.test.
  /// </summary>
  [Collection("Mail")]
  public class MailTests
  {
    /// <summary>
    /// Shared by both wrappers; the user is also the only recipient, so every message sent here
    /// lands in the mailbox the IMAP side reads.
    /// </summary>
    const string Host = "127.0.0.1", User = "fep@pec.test", Password = "fep-pass";

    /// <summary>
    /// Runs once, before the first test touches the class, so the certificate callback is in place
    /// before any Connect.
    /// </summary>
    static MailTests()
    {
      TrustTestServers();
    }

    /// <summary>Trusts the local mail servers' own certificate (MailKit asks ServicePointManager).</summary>
    internal static void TrustTestServers()
    {
      // Reads the certificate the server start script writes; if the file is absent this throws,
      // the type fails to initialize and every test in the class fails.
      string hash = new X509Certificate2("/tmp/almedex-mail/cert.pem").GetCertHashString();
      // Replaces the callback for the whole process: a certificate with no policy errors passes,
      // and so does one whose hash equals the local file's, which lets the self-signed STARTTLS
      // certificate through.
      ServicePointManager.ServerCertificateValidationCallback = (s, cert, chain, errors) => errors == SslPolicyErrors.None || cert.GetCertHashString() == hash;
    }

    // configured as the dashboard does (MainForm.Load.cs), one 8-slot report row per message (MainForm.SendInvoices.cs)
    static SMTPServer NewSmtp(string historyPath, string password = Password)
    {
      // File history with a save path is what makes OnSendComplete carry the .eml bytes and file
      // name that the send test's handler writes out.
      return new SMTPServer { SmtpServer = Host, SmtpPort = 10025, SmtpUsr = User, SmtpUsrPasswd = password, SslProtocols = SslProtocols.Ssl3 | SslProtocols.Tls12,
                              HistoryActive = true, HistorySavePath = historyPath, HistType = HistoryType.File };
    }

    /// <summary>
    /// Called once per message on a single SMTPServer, so the state left by the previous send has
    /// to be reset each time.
    /// </summary>
    static void Prepare(SMTPServer smtp, string from, string subject, params string[] attachments)
    {
      // Comes first because the MailTo and Attachments adds below append, so entries from the
      // previous message would otherwise be sent again.
      smtp.Message.Clear();
      // The report row; the tests read slot 4 (sent flag), slot 5 (error text) and slot 6 (message
      // id).
      smtp.Message.mailExtraData = new MailExtraData(1, 1, "1", "20261215", false, "", "", "lotto.zip");
      smtp.Message.MailFromAddress = from;
      smtp.Message.Subject = subject;
      smtp.Message.MailTo.Add(new eMailAddress("", User));
      foreach (string a in attachments) smtp.Message.Attachments.Add(a);
    }

    [Fact]
    public void SentInvoiceIsDownloadedWithItsAttachmentsBySenderFilter()
    {
      // The first 8 hex digits of a GUID tag the folder, subjects, sender and PDF text, so this
      // run's messages can be told apart from others in the shared mailbox.
      string run = Guid.NewGuid().ToString("N").Substring(0, 8), dir = Path.Combine(Path.GetTempPath(), "cstests-mail", run);
      Directory.CreateDirectory(Path.Combine(dir, "in"));
      File.WriteAllText(Path.Combine(dir, "IT01234567890_00001.xml"), "<FatturaElettronica/>");
      // The PDF text carries the run tag, so the downloaded copy can be matched to this run.
      File.WriteAllText(Path.Combine(dir, "IT01234567890_00001.pdf"), "pdf " + run);
      string sdi = "sdi-" + run + "@pec.fatturapa.test";

      var smtp = NewSmtp(dir);
      var sent = new List<string>();
      smtp.OnSendComplete += (s, e) =>
      {
        // GetValueAsString(4) renders the flag as "True" or "False", which is why the expected
        // strings start with "True ".
        sent.Add(e.mailExtraData.GetValueAsString(4) + " " + e.mailExtraData.GetValueAsString(6));  // sent, IDMSG
        if (e.SaveType == HistoryType.File) File.WriteAllBytes(Path.Combine(smtp.HistorySavePath, e.FileName), e.EmlFile);  // as MainForm.SmtpEvents.cs
      };
      // Zero is success throughout; the failing tests expect 1 or 3.
      Assert.Equal(0, smtp.Connect());
      Prepare(smtp, sdi, "Invio fatture " + run, Path.Combine(dir, "IT01234567890_00001.xml"), Path.Combine(dir, "IT01234567890_00001.pdf"));
      Assert.Equal(0, smtp.SendMessage(MailExtraData.CallerAppl.FEP_DASHBOARD));
      // the .eml copy, named after the first attachment, is the message sent (later sends reuse the name)
      Assert.Equal("True " + MimeMessage.Load(Path.Combine(dir, "IT01234567890_00001.eml")).MessageId, sent[0]);
      // Has neither the filtered sender nor the receipt header, so the download pass must skip it.
      Prepare(smtp, "other-" + run + "@other.test", "Altro " + run, Path.Combine(dir, "IT01234567890_00001.pdf"));
      Assert.Equal(0, smtp.SendMessage(MailExtraData.CallerAppl.FEP_DASHBOARD));
      // Has no attachments; only its X-Ricevuta header can let it through the filter.
      Prepare(smtp, "posta-certificata@provider.test", "ACCETTAZIONE: " + run);
      smtp.Message.ExtraHeaders.Add(new eMailExtraHeaders("X-Ricevuta", "accettazione"));
      Assert.Equal(0, smtp.SendMessage(MailExtraData.CallerAppl.FEP_DASHBOARD));
      smtp.DisConnect();

      // Ssl2 as the dashboard's SetProtocol falls back to; STARTTLS all the same
      var imap = new IMAPServer { ImapServer = Host, ImapPort = 10143, ImapUsr = User, ImapUsrPasswd = Password, SslProtocols = SslProtocols.Ssl2 };
      // Collects every downloaded message, including any left over in the mailbox, so later checks
      // filter by the run tag.
      var got = new List<IMAPServer.OnDownlMessageEventArgs>();
      int total = -1;
      imap.OnDownloadMessage += (s, e) =>
      {
        got.Add(e);
        // Saves only parts that carry a file name, so the message body is not written into the
        // "in" folder.
        foreach (MimePart part in e.mailMessage.eMailMsg.BodyParts.OfType<MimePart>().Where(p => !string.IsNullOrEmpty(p.FileName)))
          using (FileStream f = File.Create(Path.Combine(dir, "in", part.FileName))) part.Content.DecodeTo(f);
      };
      // Set once per pass; it must equal the number of OnDownloadMessage events seen.
      imap.OnDownloadComplete += (s, e) => total = e.TotalDownloaded;
      Assert.Equal(0, imap.Connect());
      // The connection is expected to be encrypted even though the requested protocol is Ssl2.
      Assert.True(imap.imapClient.IsSecure);
      IMailFolder inbox = imap.imapClient.Inbox;
      // Polls up to 50 times, 200 ms apart (about 10 s); the sleep sits in the loop header so it
      // runs only after a failed check. If the count never reaches 3, the loop just ends and the
      // later assertions fail.
      for (int i = 0; i < 50; i++, Thread.Sleep(200))  // until postfix has delivered the three
      {
        // Reopening the folder on each try makes the search see newly delivered messages.
        inbox.Open(FolderAccess.ReadOnly);
        if (inbox.Search(SearchQuery.SubjectContains(run)).Count == 3) break;
      }

      // the dashboard's inbox pass (MainForm.ReceiveInvoices.cs): the SdI sender, or any PEC receipt
      imap.DownlFilter.Add(new CDownlFilter(FilterDownlBy.Sender, sdi, FilterOperator.And, "FilterItem1"));
      // Together with the sender filter, this is expected to pass the first message (sender) and
      // the third (header) but not the second.
      imap.DownlFilter.Add(new CDownlFilter(FilterDownlBy.HeaderExist, "X-Ricevuta", FilterOperator.Or, "FilterItem2"));
      imap.MarkingOperation = TimingMarkingOperation.AfterDownload;
      // With AfterDownload marking, this makes the pass delete each downloaded message; the second
      // pass below checks it.
      imap.DeleteMsgFromServer = true;
      Assert.Equal(0, imap.DownloadMessage(""));

      Assert.Equal(got.Count, total);
      List<MimeMessage> ours = got.Select(e => e.mailMessage.eMailMsg).Where(m => m.Subject.Contains(run)).ToList();
      // Send order is kept, and the "Altro" message is absent.
      Assert.Equal(new[] { "Invio fatture " + run, "ACCETTAZIONE: " + run }, ours.Select(m => m.Subject));
      // Only the first message's two attachments were saved, so exactly these two names are
      // present.
      Assert.Equal(new[] { "IT01234567890_00001.pdf", "IT01234567890_00001.xml" }, Directory.GetFiles(Path.Combine(dir, "in")).Select(Path.GetFileName).OrderBy(n => n));
      Assert.Equal("pdf " + run, File.ReadAllText(Path.Combine(dir, "in", "IT01234567890_00001.pdf")));
      // the row keeps the id of the message sent, which PEC receipts refer to
      Assert.Equal("True " + ours[0].MessageId, sent[0]);

      // AfterDownload with DeleteMsgFromServer removed them
      got.Clear();
      // Reopens the inbox by name; none of this run's messages may come back.
      Assert.Equal(0, imap.DownloadMessage("Inbox"));
      Assert.DoesNotContain(got, e => e.mailMessage.eMailMsg.Subject.Contains(run));
      Assert.Equal(0, imap.DisConnect());
    }

    /// <summary>
    /// Fails the send with an attachment path that does not exist.
    /// </summary>
    [Fact]
    public void SendFailureIsRecordedInTheReportRow()
    {
      // The temp folder serves as the history path because a failed send leaves no .eml to check.
      var smtp = NewSmtp(Path.GetTempPath());
      SMTPServer.OnSendErrorEventArgs error = null;
      smtp.OnSendError += (s, e) => error = e;
      Assert.Equal(0, smtp.Connect());
      Prepare(smtp, "sdi@pec.fatturapa.test", "Invio fatture", "/nonexistent/IT01234567890_00002.xml");

      // 3 is the code for a failure during sending, as opposed to 1 for a connection failure.
      Assert.Equal(3, smtp.SendMessage(MailExtraData.CallerAppl.FEP_DASHBOARD));
      smtp.DisConnect();
      // The error event carries the same row, with the sent flag false and the error text in slot
      // 5.
      Assert.False(error.mailExtraData.GetValueAsBool(4));
      Assert.Equal(error.Message, error.mailExtraData.GetValueAsString(5));
    }

    /// <summary>
    /// Four failing calls yield only three OnError messages: two about authentication, then the
    /// missing-settings text. So one of the two later calls fails without raising OnError.
    /// </summary>
    [Fact]
    public void WrongPasswordOrMissingSettingsFailWithOnError()
    {
      var errors = new List<string>();
      var smtp = NewSmtp(Path.GetTempPath(), "wrong");
      smtp.OnError += (s, e) => errors.Add(e.Message);
      // No SslProtocols here, unlike the download test; authentication is still expected to fail.
      var imap = new IMAPServer { ImapServer = Host, ImapPort = 10143, ImapUsr = User, ImapUsrPasswd = "wrong" };
      imap.OnError += (s, e) => errors.Add(e.Message);

      Assert.Equal(1, smtp.Connect());
      Assert.Equal(1, imap.Connect());
      Assert.Equal(1, imap.DownloadMessage(""));
      smtp.SmtpUsrPasswd = "";
      // An empty password is caught as missing settings rather than sent to the server.
      Assert.Equal(1, smtp.Connect());

      Assert.Equal(3, errors.Count);
      Assert.All(errors.Take(2), m => Assert.Contains("authentication", m.ToLower()));
      Assert.Equal("Dati per la connessione no settati o non validi", errors[2]);
    }
  }
}
