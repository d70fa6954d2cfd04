/*
 * Drives two dialogs on a real message loop. WhenModalOpen queues an action before the blocking
 * ShowDialog or DPAskMessage call, so the action runs inside that dialog's loop and ends it by a
 * double-click, a click or Close, and the asserts then check what it captured. Field and Raise
 * reach private controls and protected event methods by reflection, and UsersTable builds the
 * table the search form reads.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using Xunit;

namespace CsTests
{
  public class WinControlTests
  {
    /// <summary>
    /// Reads a private instance field by name; a wrong name leaves GetField null and the call
    /// throws.
    /// </summary>
    internal static T Field<T>(object owner, string name)
    {
      return (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
    }

    /// <summary>The text of a message box: Mono's keeps it in a field of its own, not in a control.</summary>
    internal static string MessageText(Form box)
    {
      return (string)box.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(box);
    }

    /// <summary>
    /// Invokes a protected On... method declared on Control; Invoke dispatches virtually, so a
    /// subclass override still runs.
    /// </summary>
    static void Raise(Control control, string onEvent, EventArgs e)
    {
      typeof(Control).GetMethod(onEvent, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(control, new object[] { e });
    }

    /// <summary>Runs an action once, from the message loop of the modal window that is open then.</summary>
    static void WhenModalOpen(Action action)
    {
      // The Forms timer ticks only while the UI thread pumps messages, so it must start before the
      // blocking modal call; the first tick disposes it, so the action runs once.
      var timer = new Timer { Interval = 300 };
      timer.Tick += (s, e) => { timer.Stop(); timer.Dispose(); action(); };
      timer.Start();
    }

    /// <summary>
    /// Builds UTENTI in a SQLite file with five rows, two of them with STATO N, and leaves the
    /// connection open for the caller to close.
    /// </summary>
    internal static DBTableObj UsersTable(string dbFile)
    {
      var conn = new DBConnection();
      Assert.Equal(0, conn.Connect(DBConnType.SQLite, dbFile));
      var table = new DBTableObj { dbConnection = conn, TableName = "UTENTI", TableDescription = "Tabella Utenti" };
      table.Fields.Add(new FieldClass("IDN", null, FieldTypeEnum.Integer, 0, true, true, false, false, false, "Id", false, false, false, false, false, false, null));
      table.Fields.Add(new FieldClass("CODICE", null, FieldTypeEnum.String, 20, false, false, true, false, true, "Codice", false, true, true, false, false, false, null));
      table.Fields.Add(new FieldClass("COGNOME", null, FieldTypeEnum.String, 30, false, false, true, false, false, "Cognome", false, true, true, false, false, false, null));
      table.Fields.Add(new FieldClass("STATO", null, FieldTypeEnum.String, 1, false, false, false, false, false, "Stato", false, false, true, false, false, false, null));
      Assert.Equal(0, table.ExecuteNoQuery("CREATE TABLE UTENTI (IDN INTEGER PRIMARY KEY AUTOINCREMENT, CODICE VARCHAR(20), COGNOME VARCHAR(30), STATO CHAR(1))"));
      foreach (var row in new[] { new[] { "ROSSI01", "Rossi", "S" }, new[] { "BIANCHI", "Bianchi", "S" }, new[] { "VERDI", "Verdi", "N" }, new[] { "ROSSETTI", "Rossetti", "S" }, new[] { "ROSSINI", "Rossini", "N" } })
      {
        table.ClearAllFieldsValue();
        table.SetFieldValue("CODICE", row[0]);
        table.SetFieldValue("COGNOME", row[1]);
        table.SetFieldValue("STATO", row[2]);
        Assert.Equal(0, table.Insert());
      }
      return table;
    }

    [Fact]
    public void SearchInTableFormListsMatchingActiveRowsAndReturnsTheDoubleClickedOne()
    {
      string dir = Path.Combine(Path.GetTempPath(), "wincontroltests");
      Directory.CreateDirectory(dir);
      string dbFile = Path.Combine(dir, "search.db");
      // A fresh file keeps CREATE TABLE from meeting an existing table; deleting a missing file
      // does not throw.
      File.Delete(dbFile);
      DBTableObj table = UsersTable(dbFile);

      using (var form = new SearchInTableForm("Office 2013 Dark Gray", table))
      {
        string[] shown = null;
        WhenModalOpen(() =>
        {
          var search = Field<DevExpress.XtraEditors.TextEdit>(form, "edSearchStr");
          var tree = Field<DevExpress.XtraTreeList.TreeList>(form, "treeList1");
          Field<DevExpress.XtraEditors.RadioGroup>(form, "rgSearchFor").SelectedIndex = 1;   // Cognome
          Field<DevExpress.XtraEditors.ComboBoxEdit>(form, "cbCriterio").SelectedIndex = 2; // Inizia per
          search.Text = "ros";
          // Focus enters the box first so that moving it to the tree is a real leave.
          search.Focus();
          tree.Focus();                                                                    // leaving the box searches
          // Three surnames start with ros and one of them has STATO N, so two nodes are expected,
          // listed in an order other than insertion.
          shown = tree.Nodes.Select(n => n.GetValue(0) + "/" + n.GetValue(1) + "/" + n.GetValue(2)).ToArray();
          // Closing at once lets ShowDialog return, so the assertion on shown reports the list
          // instead of the grid lookup failing.
          if (shown.Length < 2) { form.Close(); return; }
          var grid = (DataGridView)tree.Controls[0];
          // Row index 1 is the second listed node, which the assertions expect back; the raised
          // event carries empty EventArgs, so the pointer is placed on the cell's centre
          // beforehand.
          Rectangle cell = grid.GetCellDisplayRectangle(1, 1, false);
          Cursor.Position = grid.PointToScreen(new Point(cell.X + cell.Width / 2, cell.Y + cell.Height / 2));
          Raise(grid, "OnDoubleClick", EventArgs.Empty);
        });

        DialogResult result = form.ShowDialog();

        Assert.Equal(new[] { "ROSSETTI/Rossetti/S", "ROSSI01/Rossi/S" }, shown);
        Assert.Equal(DialogResult.OK, result);
        Assert.Equal("ROSSI01", form.ReturnObject["CODICE"]);
        Assert.Equal("Rossi", form.ReturnObject["COGNOME"]);
        Assert.Equal("S", form.ReturnObject["STATO"]);
      }
      table.dbConnection.DisConnect();
    }

    [Fact]
    public void DPAskMessageReturnsTheButtonTheUserPressed()
    {
      foreach (var answer in new[] { DialogResult.No, DialogResult.Yes })
      {
        WhenModalOpen(() =>
        {
          Form box = Application.OpenForms.Cast<Form>().First(f => f.Text == "Domanda");
          // The button is matched by its DialogResult or by a text equal to the enum name, such as
          // No.
          box.Controls.OfType<Button>().First(b => b.DialogResult == answer || b.Text == answer.ToString()).PerformClick();
        });
        Assert.Equal(answer, WinControl.DPAskMessage("Procedere?", "Domanda"));
      }
    }
  }
}
