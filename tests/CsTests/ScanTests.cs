/*
 * Drives the scan window through its own UI. Run starts the form in a message loop, posts the
 * test's actions once it is shown, and uses a timer to note and answer each message dialog. Bar
 * items are clicked through their non-public OnItemClick handler, and in-place editors are found
 * by searching the control tree. Fresh empties the work folder, so each test starts with no files
 * and no saved settings.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using PdfSharp.Pdf.IO;
using ScanIns;
using Viewer;
using Xunit;

namespace CsTests
{
  public class ScanTests
  {
    static readonly string Dir = Path.Combine(Path.GetTempPath(), "scantests");

    static string Msg(DPMsg_ScanIns id)
    {
      // Looks up the text for the id, so expected messages and combo values match whatever the
      // message file holds.
      return Utilities.DPMsgRead((int)id);
    }

    static void Click(ScanMainForm form, string item)
    {
      BarItem bar = WinControlTests.Field<BarItem>(form, item);
      // OnItemClick is non-public; calling it with the item's first link raises the click as a
      // user would.
      typeof(BarItem).GetMethod("OnItemClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(bar, new object[] { bar.Links[0] });
    }

    /// <summary>
    /// Runs the scan window as Main does, with the file argument and a settings folder of its own (kept between the
    /// runs of a test; the process's is set back after). Once the window is shown, drive runs in its message loop; each
    /// message dialog that opens then is noted and answered: Yes (the button beside Close) when answers says so, else
    /// Close. Returns the messages.
    /// </summary>
    static List<string> Run(string file, Action<ScanMainForm> drive, params bool[] answers)
    {
      // Kept so the process's value can be restored once the window closes.
      string config = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME");
      Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Dir, "config"));
      var messages = new List<string>();
      var form = new ScanMainForm(new[] { file });
      // A Windows Forms timer ticks on the UI thread, which keeps running while a modal dialog has
      // its own loop, so open dialogs can be answered from here.
      var watch = new Timer { Interval = 200 };
      // The 60-second limit is checked only on ticks with no dialog visible; when it passes, the
      // form is closed so Application.Run returns.
      DateTime end = DateTime.Now.AddSeconds(60);
      watch.Tick += (s, e) =>
      {
        var dialog = Application.OpenForms.OfType<DPSExceptDlgEx>().FirstOrDefault(d => d.Visible);
        if (dialog != null)
        {
          // Answers are taken in order by message index; any message past the end of the array
          // gets Close.
          bool yes = messages.Count < answers.Length && answers[messages.Count];
          messages.Add(dialog.Controls["ErrorMsg"].Text);
          WinControlTests.Field<SimpleButton>(dialog, yes ? "btMoreInfo" : "btClose").PerformClick();
        }
        else if (DateTime.Now > end) form.Close();
      };
      watch.Start();
      // BeginInvoke queues drive to run inside the message loop after the Shown handlers return,
      // so the form is fully up.
      form.Shown += (s, e) => form.BeginInvoke(drive, form);
      // Blocks until the form closes, whether drive closes it or the time limit does.
      Application.Run(form);
      watch.Dispose();
      Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", config);
      return messages;
    }

    static void Fresh()
    {
      // Recursive, which also removes the settings folder left by an earlier test.
      if (Directory.Exists(Dir)) Directory.Delete(Dir, true);
      Directory.CreateDirectory(Dir);
    }

    [Fact]
    public void MultipageScanSavedAsPdfHasTheTwoPagesScanned()
    {
      Fresh();
      var asked = Run(Path.Combine(Dir, "doc.pdf"), form =>
      {
        // Multipage mode: the answers true then false scan one further page and then stop, giving
        // two pages.
        WinControlTests.Field<BarEditItem>(form, "RadioGroupPagine").EditValue = 1; // multipage: asks for each further page
        WinControlTests.Field<BarEditItem>(form, "cbSaveAsPdf").EditValue = true;
        Click(form, "btScan");
      }, true, false);

      // the question, read from the message file, after each page
      Assert.Equal(new[] { "Acquisire un'altra pagina?", "Acquisire un'altra pagina?" }, asked);
      // the target is named in capitals, with the extension of the format saved
      string pdf = Path.Combine(Dir, "DOC.PDF");
      Assert.True(File.Exists(pdf), "no " + pdf);
      // Import mode is enough to read the page count.
      using (var doc = PdfReader.Open(pdf, PdfDocumentOpenMode.Import))
        Assert.Equal(2, doc.PageCount);
    }

    [Fact]
    public void SavedSettingsAreReadBackAtTheNextStart()
    {
      Fresh();
      string file = Path.Combine(Dir, "doc.tif");
      var said = Run(file, form =>
      {
        WinControlTests.Field<BarEditItem>(form, "RadioGroupPagine").EditValue = 3;
        WinControlTests.Field<BarEditItem>(form, "rgNumColors").EditValue = Msg(DPMsg_ScanIns.rgbtnToniGrigi);
        WinControlTests.Field<BarEditItem>(form, "barEditItem2").EditValue = Msg(DPMsg_ScanIns.rgbtnCCITT4);
        var dpi = WinControlTests.Field<RepositoryItemTextEdit>(form, "repositoryItemTextEdit2");
        // The DPI editor is found by its repository item, because the bar item's editor is a
        // control nested somewhere in the form's tree.
        Controls(form).OfType<TextEdit>().First(t => t.Properties == dpi).MaskBox.Text = "300"; // typed in "Risoluzione DPI"
        WinControlTests.Field<BarEditItem>(form, "cbSaveAsPdf").EditValue = true;
        // Saving is expected to show just the confirmation message.
        Click(form, "btSalvaCfg");
        form.Close();
      });
      Assert.Equal(new[] { Msg(DPMsg_ScanIns.rgbtnSalvaConfOk) }, said);

      object[] read = null;
      // No Fresh call in between, so this run reads the settings folder the first run wrote.
      Run(file, form =>
      {
        read = new[] { "RadioGroupPagine", "rgNumColors", "barEditItem2", "edDPI", "cbSaveAsPdf" }.Select(n => WinControlTests.Field<BarEditItem>(form, n).EditValue).ToArray();
        form.Close();
      });
      // The DPI typed as text comes back as the number 300.
      Assert.Equal(new object[] { 3, Msg(DPMsg_ScanIns.rgbtnToniGrigi), Msg(DPMsg_ScanIns.rgbtnCCITT4), 300, true }, read);
    }

    [Fact]
    public void RleCompressionIsRefusedUnlessBlackAndWhite()
    {
      Fresh();
      var said = Run(Path.Combine(Dir, "doc.tif"), form =>
      {
        var compressions = WinControlTests.Field<RepositoryItemComboBox>(form, "repositoryItemComboBox7");
        var compression = Controls(form).OfType<ComboBoxEdit>().First(c => c.Properties == compressions);
        WinControlTests.Field<BarEditItem>(form, "rgNumColors").EditValue = Msg(DPMsg_ScanIns.rgbtnMaxColori);
        compression.SelectedIndex = 4;                                                         // Rle: refused
        // Resets the selection after the refused pick.
        compression.SelectedIndex = 0;
        WinControlTests.Field<BarEditItem>(form, "rgNumColors").EditValue = Msg(DPMsg_ScanIns.rgbtnBianco);
        compression.SelectedIndex = 4;                                                         // accepted
        form.Close();
      });
      // A single message: the refused pick raises one, the accepted pick none.
      Assert.Equal(new[] { Msg(DPMsg_ScanIns.rgbtnErrComb) }, said);
    }

    /// <summary>
    /// Yields every descendant depth-first, parents before their children, since the editors sought
    /// sit below the form's direct children.
    /// </summary>
    static IEnumerable<Control> Controls(Control parent)
    {
      foreach (Control child in parent.Controls)
      {
        yield return child;
        foreach (Control inner in Controls(child)) yield return inner;
      }
    }
  }
}
