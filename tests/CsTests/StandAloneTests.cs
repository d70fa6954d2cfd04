/*
 * Exercises the stand-alone setup through DotNetBridge4.Execute on a company whose data lives in a
 * SQLite file reached by ODBC. The constructor moves any existing company list into the work
 * folder and Dispose deletes the list a test wrote and moves the saved one back, so tests start
 * without a list. Company writes a one-company list, Open runs an action while a 300 ms timer
 * fills or cancels the login window and reads the message box that follows, and Cfg reads
 * configuration rows from the opened company.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.DotNetBridge4;
using AlmeDex.OBVARIX.Invoice.DashBoard;
using AlmeDex.OBVARIX.Invoice.DashBoard.StandAlone.Config;
using AlmeDex.OBVARIX.Invoice.DashBoard.StandAlone.Config.Utilities;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using AlmeDex.OBVARIX.Rijndael;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using Xunit;

namespace CsTests
{
  /// <summary>The stand-alone setup as the bridge calls it (DotNetBridge4.Execute 30-33): the company list, the users and
  /// the login on a SQLite company reached through the SQLite ODBC driver. The real company list is set aside while a
  /// test runs and put back afterwards.</summary>
  [Collection("Database")]
  public class StandAloneTests : IDisposable
  {
    /// <summary>
    /// KEY2 here is the same string Company assigns to RijndaelAlg.eKey.
    /// </summary>
    const string Key = "<PARAM><KEY2>0123456789abcdef</KEY2></PARAM>";
    readonly string work = Path.Combine(Path.GetTempPath(), "StandAloneTests-" + Guid.NewGuid().ToString("N"));
    /// <summary>
    /// Stays null when no list existed, and then Dispose only deletes the list the test made.
    /// </summary>
    readonly string saved;
    readonly DotNetBridge4 bridge = new DotNetBridge4();

    public StandAloneTests()
    {
      Directory.CreateDirectory(work);
      if (File.Exists(RibbonPrincipale.DitteCfgFile))
      {
        saved = Path.Combine(work, "DitteCfg.xml");
        // Moving rather than copying leaves no list in place while the test runs.
        File.Move(RibbonPrincipale.DitteCfgFile, saved);
      }
    }

    public void Dispose()
    {
      if (MainDll.openForm != null)
        bridge.Execute(5, "", 0);
      // File.Delete does not throw when the test wrote no list.
      File.Delete(RibbonPrincipale.DitteCfgFile);
      if (saved != null)
        File.Move(saved, RibbonPrincipale.DitteCfgFile);
      Directory.Delete(work, true);
    }

    /// <summary>
    /// The database file is only named here; it is created when action 31 first opens the company.
    /// </summary>
    string Database => "Driver=SQLite3;Database=" + Path.Combine(work, "ditta.db3") + ";";

    /// <summary>A company list with one company, its database not yet made.</summary>
    void Company()
    {
      // Uses the value that Key passes as KEY2.
      RijndaelAlg.eKey = "0123456789abcdef";
      var ditte = new DitteCfg();
      ditte.CompanyItems.Add(new CompanyItem("01", "Rossi Forniture Srl", Database, "01234567890", "RSSMRA80A01H501U"));
      // The list's folder may not exist yet on a clean machine.
      Directory.CreateDirectory(Path.GetDirectoryName(RibbonPrincipale.DitteCfgFile));
      ditte.Serialize(RibbonPrincipale.DitteCfgFile);
    }

    /// <summary>Opens the company (30, or 31 for the configuration), answering the login window with the user and
    /// password (or Cancel when user is null); the text of a message box shown after it goes to shown.</summary>
    int Open(int action, string user, string password, Action<string> shown = null)
    {
      var timer = new Timer { Interval = 300 };
      timer.Tick += (s, e) =>
      {
        // The login window is handled first and the tick ends, so a message box it causes is read
        // on a later tick.
        ApriDittaForm login = Application.OpenForms.OfType<ApriDittaForm>().FirstOrDefault(f => f.Visible);
        if (login != null)
        {
          if (user == null)
          {
            WinControlTests.Field<SimpleButton>(login, "btCancel").PerformClick();
            return;
          }
          WinControlTests.Field<TextEdit>(login, "edUser").Text = user;
          WinControlTests.Field<TextEdit>(login, "edPwd").Text = password;
          WinControlTests.Field<SimpleButton>(login, "btOK").PerformClick();
          return;
        }
        // A message box is recognised only by its title, and just the first one found is read and
        // closed.
        Form box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Text == "Fattura Elettronica Pro");
        if (box == null) return;
        shown?.Invoke(WinControlTests.MessageText(box));
        box.Close();
      };
      timer.Start();
      try
      {
        // Execute runs the modal login, whose loop pumps the timer's ticks; finally stops the
        // timer even when Execute throws.
        return bridge.Execute(action, Key, 0);
      }
      finally
      {
        timer.Dispose();
      }
    }

    /// <summary>
    /// OnItemClick is non-public, so reflection raises the click through the item's first link.
    /// </summary>
    static void Click(BarItem item) =>
      typeof(BarItem).GetMethod("OnItemClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(item, new object[] { item.Links[0] });

    /// <summary>
    /// Reads the trimmed SDATA of the configuration row with that CODICE; GetCurrentItem assumes
    /// such a row exists.
    /// </summary>
    static string Cfg(int codice) => MainDllUtl.dataModule.dbTableCfg.Select2("CODICE = " + codice).GetCurrentItem().GetFieldValue("SDATA").ToString().Trim();

    [Fact]
    public void NewCompanyAddsTheCompanyToTheList()
    {
      Assert.Equal(0, bridge.Execute(32, Key, 0));
      RibbonPrincipale form = Application.OpenForms.OfType<RibbonPrincipale>().Last();
      WinControlTests.Field<TextEdit>(form, "edCodice").Text = "01";
      WinControlTests.Field<TextEdit>(form, "edRagSoc").Text = "Rossi Forniture Srl";
      WinControlTests.Field<TextEdit>(form, "edPIVA").Text = "01234567890";
      WinControlTests.Field<TextEdit>(form, "edCodFisc").Text = "RSSMRA80A01H501U";
      WinControlTests.Field<ButtonEdit>(form, "edConnStr").Text = Database;
      Click(WinControlTests.Field<BarButtonItem>(form, "btSalva"));

      // The list shows each company as "code - name".
      Assert.Equal(new[] { "01 - Rossi Forniture Srl" }, WinControlTests.Field<ListBoxControl>(form, "lbDitte").Items.Cast<string>());
      CompanyItem company = new DitteCfg().Deserialize(RibbonPrincipale.DitteCfgFile).CompanyItems.Single();
      Assert.Equal(new[] { "01", "Rossi Forniture Srl", "01234567890", "RSSMRA80A01H501U", Database },
        new[] { company.Codice, company.RagSoc, company.PIVA, company.CodFisc, company.ConnStr });
    }

    [Fact]
    public void OpenCompanyCfgCreatesTheTablesAndTheAdministrator()
    {
      Company();
      // The lowercase user name is accepted here, while other tests log in as "FEPADMIN".
      Assert.Equal(0, Open(31, "fepadmin", "FEPADMIN"));
      // Opening for configuration writes the database release row, whose NDATA must equal
      // ExpectedDBRel.
      Assert.Equal(DataModule.ExpectedDBRel, Convert.ToInt32(MainDllUtl.dataModule.dbTableCfg.Select2("CODICE = " + DataModule.DBRELEASE).GetCurrentItem().GetFieldValue("NDATA")));
      Assert.Equal("Rossi Forniture Srl", Cfg(DataModule.STNDALNRAGSOC));
      Assert.Equal("01234567890", Cfg(DataModule.STNDALNIDFISC));
    }

    [Fact]
    public void UserTableAddsAUserWithAPassword()
    {
      Company();
      // The configuration must be open before action 33 can show the users window.
      Assert.Equal(0, Open(31, "FEPADMIN", "FEPADMIN"));
      Assert.Equal(0, bridge.Execute(33, "", 0));
      UsersForm form = Application.OpenForms.OfType<UsersForm>().Last();
      WinControlTests.Field<TextEdit>(form, "edCodice").Text = "mario";
      WinControlTests.Field<TextEdit>(form, "edDescrizione").Text = "Mario Rossi";
      WinControlTests.Field<TextEdit>(form, "edPwd").Text = "segreta";
      WinControlTests.Field<SimpleButton>(form, "btSalva").PerformClick();

      // The new user's code is listed in upper case, next to the administrator created by action
      // 31.
      Assert.Equal(new[] { "FEPADMIN - Utente amministratore FEP", "MARIO - Mario Rossi" }, WinControlTests.Field<ListBoxControl>(form, "lbUsers").Items.Cast<string>());
      Assert.True(MainDllUtl.CheckUser("MARIO", "segreta"));
    }

    [Fact]
    public void OpenCompanyOpensTheDashboardForTheUser()
    {
      Company();
      Assert.Equal(0, Open(31, "FEPADMIN", "FEPADMIN"));
      // Adds the user directly, so only the login path of action 30 is under test.
      Assert.True(MainDllUtl.SetUser("MARIO", "Mario Rossi", "segreta", "S", "N"));

      // Logging in as "mario" yields the stored user code "MARIO".
      Assert.Equal(0, Open(30, "mario", "segreta"));
      Assert.Equal("MARIO", MainDllUtl.dataModule.ConfigData.User);
      Assert.Equal("01", MainDllUtl.dataModule.ConfigData.CodDitta);
      Assert.Equal(0, bridge.Execute(51, "", 0));
      Assert.Single(Application.OpenForms.OfType<MainForm>(), f => f.MenuId == 1);
    }

    [Fact]
    public void AWrongPasswordIsRefused()
    {
      Company();
      Assert.Equal(0, Open(31, "FEPADMIN", "FEPADMIN"));
      string shown = null;
      // -2002 is returned for the wrong password, and the message box text arrives through the
      // shown callback.
      Assert.Equal(-2002, Open(30, "FEPADMIN", "sbagliata", text => shown = text));
      Assert.Contains("password non corretti", shown);
    }

    [Fact]
    public void CancelOpensNoCompany()
    {
      Company();
      // Cancelling the login returns -2001, and action 4 still returns 0 with no company open.
      Assert.Equal(-2001, Open(30, null, null));
      Assert.Equal(0, bridge.Execute(4, "", 0));
    }
  }
}
