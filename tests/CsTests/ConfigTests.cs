/*
 * Tests the two configuration windows the bridge opens, 60 and 67, by filling their controls and
 * clicking their buttons. It then checks what reaches the CFGFATEL and PECCFG tables, what a
 * reopened window shows, and which folders the windows list from the local IMAP server. Each test
 * gets a new company that the constructor configures and initializes, plus a 200 ms WinForms timer
 * that answers every visible message box Yes and records its text in shown, so tests assert the
 * exact sequence of messages. Open runs the action and pumps events once so the window's Shown
 * handler loads the settings. Tables snapshots both configuration tables so that refused or
 * cancelled saves can be checked to change nothing.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.DotNetBridge4;
using AlmeDex.OBVARIX.Invoice.DashBoard;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using DevExpress.XtraEditors;
using MailKit.Net.Imap;
using Xunit;

namespace CsTests
{
  /// <summary>The configuration screens as the ERP host opens them (DotNetBridge4.Execute 60 ConfigForm, 67 ConfigNSO)
  /// on a company made of the host tables of stubs/ErpDatabase; the mailbox is the local IMAP server of
  /// .ci/start-mail.sh (127.0.0.1:10143, STARTTLS).</summary>
  [Collection("Database")]
  public class ConfigTests : IDisposable
  {
    /// <summary>
    /// Address and account of the local test mail server; the mailbox tests use IMAP port 10143 and
    /// SMTP port 10025.
    /// </summary>
    const string Host = "127.0.0.1", User = "fep@pec.test", Password = "fep-pass";
    readonly string work = Path.Combine(Path.GetTempPath(), "ConfigTests-" + Guid.NewGuid().ToString("N"));
    readonly DotNetBridge4 bridge = new DotNetBridge4();
    readonly string param;
    /// <summary>
    /// Shared by every test; started in the constructor and disposed first in Dispose, so no tick
    /// fires during teardown.
    /// </summary>
    readonly Timer answer = new Timer { Interval = 200 };
    readonly List<string> shown = new List<string>();

    static ConfigTests()
    {
      // A static constructor, so MailTests.TrustTestServers runs once for the class, before any
      // test connects.
      MailTests.TrustTestServers();
    }

    public ConfigTests()
    {
      Directory.CreateDirectory(work);
      param = BridgeTests.CompanyParam(work);
      Assert.Equal(0, bridge.Execute(3, param, 0));
      Assert.Equal(0, bridge.Execute(0, param, 0));
      // every message box the screens raise is answered Yes (or OK) and its text kept
      answer.Tick += (s, e) =>
      {
        // Filtered by type name and visibility; ToList takes a copy first, because setting
        // DialogResult closes the box and changes OpenForms during the loop.
        foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm" && f.Visible).ToList())
        {
          shown.Add(WinControlTests.MessageText(box));
          box.DialogResult = DialogResult.Yes;
        }
      };
      answer.Start();
    }

    public void Dispose()
    {
      answer.Dispose();
      // Closes only when an open form exists, as BridgeTests.Dispose does.
      if (MainDll.openForm != null)
        bridge.Execute(5, "", 0);
      Directory.Delete(work, true);
    }

    /// <summary>The screen of an action, once its Shown handler has loaded the settings.</summary>
    T Open<T>(int action) where T : Form
    {
      Assert.Equal(0, bridge.Execute(action, "", 0));
      // The newest window of the type, since earlier tests or reopenings may leave older ones
      // behind.
      T form = Application.OpenForms.OfType<T>().Last();
      // One pump of the message loop runs the Shown handler that loads the settings into the
      // controls.
      Application.DoEvents();
      return form;
    }

    static T F<T>(Form form, string name) => WinControlTests.Field<T>(form, name);

    static void Click(Form form, string button) => F<SimpleButton>(form, button).PerformClick();

    static DataModule.CConfigData Stored()
    {
      var cfg = new DataModule.CConfigData();
      // A new object read from the database, not the live ConfigData, so assertions see only what
      // was persisted.
      cfg.GetCfgFromDB(MainDllUtl.dataModule);
      return cfg;
    }

    /// <summary>The configuration tables, row by row.</summary>
    static string Tables()
    {
      var rows = new List<string>();
      foreach (string table in new[] { "CFGFATEL", "PECCFG" })
      {
        IDataReader reader = null;
        // Ordered by IDN so two snapshots of the same rows compare equal; each row is joined with
        // '|'.
        Assert.Equal(0, MainDllUtl.dataModule.dbConnection1.GetDataFromQuery("SELECT * FROM " + table + " ORDER BY IDN", ref reader));
        var data = new DataTable();
        data.Load(reader);
        rows.AddRange(data.Rows.Cast<DataRow>().Select(r => table + ": " + string.Join("|", r.ItemArray)));
      }
      return string.Join("\n", rows);
    }

    static string[] MailboxFolders()
    {
      using (var client = new ImapClient())
      {
        // STARTTLS on port 10143; the folder names come from the first personal namespace, and
        // Disconnect(true) logs out cleanly.
        client.Connect(Host, 10143, MailKit.Security.SecureSocketOptions.StartTls);
        client.Authenticate(User, Password);
        string[] names = client.GetFolders(client.PersonalNamespaces[0]).Select(f => f.Name).ToArray();
        client.Disconnect(true);
        return names;
      }
    }

    /// <summary>
    /// Fills one mailbox group by control name, so both windows share it with their own field
    /// names.
    /// </summary>
    static void Mailbox(Form form, string imap, string port, string user, string password, string protocol)
    {
      F<TextEdit>(form, imap).Text = Host;
      F<SpinEdit>(form, port).Value = 10143;
      F<TextEdit>(form, user).Text = User;
      F<TextEdit>(form, password).Text = Password;
      F<ComboBoxEdit>(form, protocol).EditValue = "TLS12";
    }

    [Fact]
    public void ConfigFormSavesEachKindOfSettingThatIsReadBackShownAgainAndUsedByTheDashboard()
    {
      ConfigForm form = Open<ConfigForm>(60);
      Mailbox(form, "edImap1", "edImapPort1", "edMailUser1", "edMailPwd1", "cbProtocol");
      F<TextEdit>(form, "edSmtp1").Text = Host;
      F<SpinEdit>(form, "edSmtpPort1").Value = 10025;
      F<TextEdit>(form, "edMailAddrPrincipale").Text = User;
      F<TextEdit>(form, "edIPServiceVARHUB").Text = "hub.config.test";
      F<CheckEdit>(form, "cbSplitFESummary").Checked = true;
      F<SpinEdit>(form, "edNumMaxReordView").Value = 250;
      Click(form, "btOK");
      // Saving shows a single confirmation and closes the window.
      Assert.Equal(new[] { "Dati salvati con successo" }, shown);
      Assert.True(form.IsDisposed);

      DataModule.CConfigData stored = Stored();
      // The sender address equals User because the main address field was set to it; the folder is
      // INBOX though no folder was chosen.
      Assert.Equal(new object[] { Host, 10143, User, Password, User, "TLS12", "INBOX" },
        new object[] { stored.ImapSrv1, stored.ImapPort1, stored.SrvUser1, stored.SrvPwd1, stored.MailFrom1, stored.ProtocolSrv1, stored.Imap1FolderName });
      Assert.Equal("hub.config.test", stored.VARHUBSrvDedicato);
      Assert.True(stored.SummarySplitFE1Chart);
      Assert.Equal(250, stored.NumMaxRecordShow);

      form = Open<ConfigForm>(60);
      // SpinEdit values are decimals, hence 10143m and 250m, while the stored settings hold ints.
      Assert.Equal(new object[] { Host, 10143m, User, Password, "TLS12", "INBOX", "hub.config.test", true, 250m },
        new object[] { F<TextEdit>(form, "edImap1").Text, F<SpinEdit>(form, "edImapPort1").Value, F<TextEdit>(form, "edMailUser1").Text,
                       F<TextEdit>(form, "edMailPwd1").Text, F<ComboBoxEdit>(form, "cbProtocol").EditValue, F<ComboBoxEdit>(form, "cbEMailPathDownl").EditValue,
                       F<TextEdit>(form, "edIPServiceVARHUB").Text, F<CheckEdit>(form, "cbSplitFESummary").Checked, F<SpinEdit>(form, "edNumMaxReordView").Value });
      form.Close();

      // Initializing again reloads the configuration, so the dashboard opened next shows the saved
      // record limit.
      Assert.Equal(0, bridge.Execute(0, param, 0));
      Assert.Equal(0, bridge.Execute(51, "", 0));
      MainForm dashboard = Application.OpenForms.OfType<MainForm>().Last();
      Assert.Equal(250, Convert.ToInt32(WinControlTests.Field<DevExpress.XtraBars.BarEditItem>(dashboard, "barEditMaxNumRecord").EditValue));
    }

    [Fact]
    public void ConfigFormRefusesAnEmptyMailServer()
    {
      string before = Tables();
      ConfigForm form = Open<ConfigForm>(60);
      F<SpinEdit>(form, "edNumMaxReordView").Value = 250;
      Click(form, "btOK");
      // With no mail server, saving shows these two messages in this order, keeps the window open
      // and writes no rows.
      Assert.Equal(new[] { "Dati per IMAPSRV1, SMTPSRV1 non settati o non validi", "Errore salvataggio dati configurazione PEC" }, shown);
      Assert.False(form.IsDisposed);
      Assert.Equal(before, Tables());
    }

    [Fact]
    public void ConfigFormCancelSavesNothing()
    {
      string before = Tables();
      ConfigForm form = Open<ConfigForm>(60);
      Mailbox(form, "edImap1", "edImapPort1", "edMailUser1", "edMailPwd1", "cbProtocol");
      F<TextEdit>(form, "edSmtp1").Text = Host;
      F<SpinEdit>(form, "edNumMaxReordView").Value = 250;
      Click(form, "btCancel");
      Assert.Equal(new[] { "Attenzione : eventuali dati non salvati andranno persi. Proseguire?" }, shown);
      Assert.True(form.IsDisposed);
      Assert.Equal(before, Tables());
      // The live configuration keeps the record limit the company started with.
      Assert.Equal(100, MainDllUtl.dataModule.ConfigData.NumMaxRecordShow);
    }

    [Fact]
    public void ConfigFormListsTheFoldersOfTheMailboxWithTheProtocolChosenForIt()
    {
      // the order mailbox's protocol (TLS 1.0, which the server refuses) is not this mailbox's
      DBTableObj pec = MainDllUtl.dataModule.dbTablePECCfg;
      pec.ClearAllFieldsValue();
      pec.SetFieldValue("NSOPROTOCOL", "TLS");
      Assert.Equal(0, pec.Insert());
      // Initializing again loads the inserted order-mailbox protocol into the configuration before
      // the window opens.
      Assert.Equal(0, bridge.Execute(0, param, 0));

      ConfigForm form = Open<ConfigForm>(60);
      F<DevExpress.XtraTab.XtraTabControl>(form, "xtraTabControl1").SelectedTabPage = F<DevExpress.XtraTab.XtraTabPage>(form, "xtraTabPage2");
      Mailbox(form, "edImap1", "edImapPort1", "edMailUser1", "edMailPwd1", "cbProtocol");
      // Listing succeeds without any message, so the connection used TLS12 from this tab rather
      // than the order mailbox's protocol.
      Click(form, "btEMailDownlPath");
      Assert.Empty(shown);
      var folders = F<ComboBoxEdit>(form, "cbEMailPathDownl");
      // The list matches the server's folder names in the same order.
      Assert.Equal(MailboxFolders(), folders.Properties.Items.Cast<object>().Select(Convert.ToString));
      Assert.Contains("INBOX", folders.Properties.Items.Cast<object>().Select(Convert.ToString));
      Assert.True(folders.Enabled);
    }

    [Fact]
    public void ConfigNSOSavesItsOwnMailboxAndFlagThatAreReadBackAndShownAgain()
    {
      ConfigNSO form = Open<ConfigNSO>(67);
      // Both boxes are cleared so the window saves its own server and account instead of reusing
      // the invoice mailbox's.
      F<CheckEdit>(form, "cbUseMailServerFEFR").Checked = false;
      F<CheckEdit>(form, "cbUsePECUserFEFR").Checked = false;
      Mailbox(form, "edImapNSO", "edImapPortNSO", "edMailUserNSO", "edMailPwdNSO", "cbProtocolNSO");
      F<TextEdit>(form, "edMailAddrNSO").Text = User;
      F<CheckEdit>(form, "cbAbilitaConfermaNSO").Checked = true;
      Click(form, "btOK");
      Assert.Equal(new[] { "Dati salvati con successo" }, shown);
      Assert.True(form.IsDisposed);

      DataModule.CConfigData stored = Stored();
      // Saving writes both flags, the mailbox fields, INBOX as the folder and the enable flag.
      Assert.Equal(new object[] { false, false, Host, 10143, User, Password, User, "TLS12", "INBOX", true },
        new object[] { stored.NSOuseImapFRCfg, stored.NSOuseFRaccountData, stored.NSOImapSrv, stored.NSOImapPort, stored.NSOSrvUser, stored.NSOSrvPwd,
                       stored.NSOMailFrom, stored.NSOProtocolSrv, stored.NSOImapFolderName, stored.NSOEnableToElaborate });

      form = Open<ConfigNSO>(67);
      Assert.Equal(new object[] { false, Host, 10143m, User, Password, "TLS12", "INBOX", true },
        new object[] { F<CheckEdit>(form, "cbUseMailServerFEFR").Checked, F<TextEdit>(form, "edImapNSO").Text, F<SpinEdit>(form, "edImapPortNSO").Value,
                       F<TextEdit>(form, "edMailUserNSO").Text, F<TextEdit>(form, "edMailPwdNSO").Text, F<ComboBoxEdit>(form, "cbProtocolNSO").EditValue,
                       F<ComboBoxEdit>(form, "cbEMailPathDownlNSO").EditValue, F<CheckEdit>(form, "cbAbilitaConfermaNSO").Checked });
    }

    [Fact]
    public void ConfigNSORefusesAnEmptyMailServerOfItsOwn()
    {
      string before = Tables();
      ConfigNSO form = Open<ConfigNSO>(67);
      // With its own server chosen, an empty IMAP name is refused with one message, leaving the
      // window open and the tables unchanged.
      F<CheckEdit>(form, "cbUseMailServerFEFR").Checked = false;
      F<TextEdit>(form, "edImapNSO").Text = "";
      Click(form, "btOK");
      Assert.Equal(new[] { "Nome server IMAP non impostato" }, shown);
      Assert.False(form.IsDisposed);
      Assert.Equal(before, Tables());
    }

    [Fact]
    public void ConfigNSOCancelSavesNothing()
    {
      string before = Tables();
      ConfigNSO form = Open<ConfigNSO>(67);
      F<CheckEdit>(form, "cbAbilitaConfermaNSO").Checked = true;
      // Cancelling asks for confirmation and, once answered Yes, closes without writing.
      Click(form, "btCancel");
      Assert.Equal(new[] { "Attenzione : eventuali dati non salvati andranno persi. Proseguire?" }, shown);
      Assert.True(form.IsDisposed);
      Assert.Equal(before, Tables());
    }

    [Fact]
    public void ConfigNSOListsTheFoldersOfItsMailbox()
    {
      ConfigNSO form = Open<ConfigNSO>(67);
      F<CheckEdit>(form, "cbUseMailServerFEFR").Checked = false;
      F<CheckEdit>(form, "cbUsePECUserFEFR").Checked = false;
      Mailbox(form, "edImapNSO", "edImapPortNSO", "edMailUserNSO", "edMailPwdNSO", "cbProtocolNSO");
      // Lists the folders of the window's own mailbox, filled above with its two sharing boxes
      // cleared.
      Click(form, "btEMailDownlPathNSO");
      Assert.Empty(shown);
      var folders = F<ComboBoxEdit>(form, "cbEMailPathDownlNSO");
      Assert.Equal(MailboxFolders(), folders.Properties.Items.Cast<object>().Select(Convert.ToString));
      Assert.True(folders.Enabled);
    }
  }
}
