using System;
using System.IO;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.DashBoard.Common;
using Xunit;

namespace CsTests
{
  public class DataModuleTests
  {
    static DataModule Open(string file, bool standAlone = true)
    {
      // the folder MainDll.LibraryInit makes for the release-step log before it opens the data
      Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\AlmeDexOBVARIX\DPSLogger");
      var cfg = new DataModule.CConfigData { ConnType = DBConnType.SQLITE, ODBCDitta = file, Key = "0123456789ABCDEF", CodDitta = "T1" };
      var dm = new DataModule(cfg);
      Assert.Equal(0, dm.OpenConnection(createTables: true, isStandAlone: standAlone));
      return dm;
    }

    [Fact]
    public void NewDatabaseGetsEveryTableAtRelease54()
    {
      string file = Path.Combine(Path.GetTempPath(), "dm-" + Guid.NewGuid().ToString("N") + ".db");
      DataModule dm = Open(file);
      foreach (var t in new[] { dm.dbTableCfg, dm.dbTablePECCfg, dm.dbTableTestaXml, dm.dbTableRigheXml, dm.dbTableNoteXml, dm.dbTableFepEml, dm.dbTableFEImpotLog, dm.dbTableConserVH, dm.dbTableTestaNso, dm.dbTableUsers })
        Assert.True(t.TableExists() == 0, t.TableName);
      Assert.Equal(54, Convert.ToInt32(dm.dbTableCfg.Select2("CODICE = 99999").GetCurrentItem().GetFieldValue("NDATA")));
    }
  }
}
