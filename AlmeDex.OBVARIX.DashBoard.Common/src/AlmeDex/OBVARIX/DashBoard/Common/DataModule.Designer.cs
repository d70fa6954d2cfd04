using AlmeDex.OBVARIX.Database;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
  partial class DataModule
  {
    /// <summary>
    /// Variabile di progettazione necessaria.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    public DBConnection dbConnection1;
    public DBTableObj dbTablePECCfg;
    public DBConnection dbConnSrv;
    public DBTableObj dbTableCFGSvr;
    public DBConnection dbConnComuni;
    public DBTableObj dbTableTestaXml;
    public DBTableObj dbTableCliFo;
    public DBTableObj dbTableRigheXml;
    public DBTableObj dbTableCfg;
    public DBTableObj dbTableFepEml;
    public DBTableObj dbTableRegIva;
    public DBTableObj dbTableNoteXml;
    public DBTableJoin dbTableJoinNotif;
    public DBTableJoin dbJoinTesta_RigheXML;
    public DBTableObj dbTableFEImpotLog;
    public DBTableJoin dbJoinTestaImportFE;
    public DBTableObj dbTableUsers;
    public DBTableObj dbTableSearchTestaXML;
    public DBTableObj dbTableMovCo;
    public DBTableObj dbTableConserVH;
    public DBTableObj dbTableSPPUtenti;
    public DBTableObj dbTableSPPDiritti;
    public DBTableObj dbTableTestaNso;
    public DBTableObj dbTableSearchTestaNso;
  }
}
