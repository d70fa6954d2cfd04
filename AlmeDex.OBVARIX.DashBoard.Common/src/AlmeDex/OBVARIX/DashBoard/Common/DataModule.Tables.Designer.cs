using AlmeDex.OBVARIX.Database;

namespace AlmeDex.OBVARIX.DashBoard.Common {
    partial class DataModule
    {
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DataModule));
            this.dbConnection1 = new AlmeDex.OBVARIX.Database.DBConnection(this.components);
            this.dbTablePECCfg = new AlmeDex.OBVARIX.Database.DBTableObj(this.components);
            this.dbConnSrv = new AlmeDex.OBVARIX.Database.DBConnection(this.components);
            this.dbTableCFGSvr = new AlmeDex.OBVARIX.Database.DBTableObj(this.components);
            this.dbConnComuni = new AlmeDex.OBVARIX.Database.DBConnection(this.components);
            this.dbTableTestaXml = new AlmeDex.OBVARIX.Database.DBTableObj(this.components);
            this.dbTableCliFo = new AlmeDex.OBVARIX.Database.DBTableObj(this.components);
            this.dbTableRigheXml = new AlmeDex.OBVARIX.Database.DBTableObj(this.components);
            this.dbTableCfg = new AlmeDex.OBVARIX.Database.DBTableObj(this.components);
            this.dbTableFepEml = new AlmeDex.OBVARIX.Database.DBTableObj(this.components);
            this.dbTableRegIva = new AlmeDex.OBVARIX.Database.DBTableObj(this.components);
            this.dbTableNoteXml = new AlmeDex.OBVARIX.Database.DBTableObj(this.components);
            this.dbTableJoinNotif = new AlmeDex.OBVARIX.Database.DBTableJoin(this.components);
            this.dbJoinTesta_RigheXML = new AlmeDex.OBVARIX.Database.DBTableJoin(this.components);
            this.dbTableFEImpotLog = new AlmeDex.OBVARIX.Database.DBTableObj(this.components);
            this.dbJoinTestaImportFE = new AlmeDex.OBVARIX.Database.DBTableJoin(this.components);
            this.dbTableUsers = new AlmeDex.OBVARIX.Database.DBTableObj(this.components);
            this.dbTableSearchTestaXML = new AlmeDex.OBVARIX.Database.DBTableObj(this.components);
            this.dbTableMovCo = new AlmeDex.OBVARIX.Database.DBTableObj(this.components);
            this.dbTableConserVH = new AlmeDex.OBVARIX.Database.DBTableObj(this.components);
            this.dbTableSPPUtenti = new AlmeDex.OBVARIX.Database.DBTableObj(this.components);
            this.dbTableSPPDiritti = new AlmeDex.OBVARIX.Database.DBTableObj(this.components);
            this.dbTableTestaNso = new AlmeDex.OBVARIX.Database.DBTableObj(this.components);
            this.dbTableSearchTestaNso = new AlmeDex.OBVARIX.Database.DBTableObj(this.components);
            this.SuspendLayout();
            // 
            // dbConnection1
            // 
            this.dbConnection1.ConnectionString = null;
            // 
            // dbTablePECCfg
            // 
            this.dbTablePECCfg.CreateSqlLogPath = "C:\\Users\\devuser\\AppData\\Local\\Temp\\";
            this.dbTablePECCfg.dbConnection = this.dbConnection1;
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields1"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields2"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields3"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields4"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields5"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields6"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields7"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields8"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields9"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields10"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields11"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields12"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields13"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields14"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields15"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields16"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields17"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields18"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields19"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields20"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields21"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields22"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields23"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields24"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields25"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields26"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields27"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields28"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields29"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields30"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields31"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields32"))));
            this.dbTablePECCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTablePECCfg.Fields33"))));
            this.dbTablePECCfg.FurtherSearchField = null;
            this.dbTablePECCfg.TableDescription = "Tabella Configurazione PEC";
            this.dbTablePECCfg.TableName = "PECCFG";
            this.dbTablePECCfg.TableRefObj = null;
            this.dbTablePECCfg.TableUpdStep = 32;
            // 
            // dbConnSrv
            // 
            this.dbConnSrv.ConnectionString = null;
            this.dbConnSrv.ConnectionType = DBConnType.SQLSERVERUSR;
            // 
            // dbTableCFGSvr
            // 
            this.dbTableCFGSvr.CreateSqlLogPath = "C:\\Users\\devuser\\AppData\\Local\\Temp\\";
            this.dbTableCFGSvr.dbConnection = this.dbConnSrv;
            this.dbTableCFGSvr.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableCFGSvr.Fields"))));
            this.dbTableCFGSvr.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableCFGSvr.Fields1"))));
            this.dbTableCFGSvr.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableCFGSvr.Fields2"))));
            this.dbTableCFGSvr.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableCFGSvr.Fields3"))));
            this.dbTableCFGSvr.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableCFGSvr.Fields4"))));
            this.dbTableCFGSvr.FurtherSearchField = null;
            this.dbTableCFGSvr.TableDescription = "Tabella config. servizio importazione FV";
            this.dbTableCFGSvr.TableName = "CFG";
            this.dbTableCFGSvr.TableRefObj = null;
            this.dbTableCFGSvr.TableUpdStep = 0;
            // 
            // dbConnComuni
            // 
            this.dbConnComuni.ConnectionString = null;
            // 
            // dbTableTestaXml
            // 
            this.dbTableTestaXml.CreateSqlLogPath = "C:\\Users\\devuser\\AppData\\Local\\Temp\\";
            this.dbTableTestaXml.dbConnection = this.dbConnection1;
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields1"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields2"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields3"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields4"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields5"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields6"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields7"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields8"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields9"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields10"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields11"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields12"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields13"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields14"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields15"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields16"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields17"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields18"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields19"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields20"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields21"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields22"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields23"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields24"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields25"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields26"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields27"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields28"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields29"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields30"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields31"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields32"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields33"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields34"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields35"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields36"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields37"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields38"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields39"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields40"))));
            this.dbTableTestaXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaXml.Fields41"))));
            this.dbTableTestaXml.FurtherSearchField = null;
            this.dbTableTestaXml.TableDescription = "Tabella testata documenti";
            this.dbTableTestaXml.TableName = "TESTAXML";
            this.dbTableTestaXml.TableRefObj = null;
            this.dbTableTestaXml.TableUpdStep = 20;
            // 
            // dbTableCliFo
            // 
            this.dbTableCliFo.CreateSqlLogPath = "C:\\Users\\devuser\\AppData\\Local\\Temp\\";
            this.dbTableCliFo.dbConnection = this.dbConnection1;
            this.dbTableCliFo.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableCliFo.Fields"))));
            this.dbTableCliFo.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableCliFo.Fields1"))));
            this.dbTableCliFo.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableCliFo.Fields2"))));
            this.dbTableCliFo.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableCliFo.Fields3"))));
            this.dbTableCliFo.FurtherSearchField = null;
            this.dbTableCliFo.TableDescription = "Tabella Clienti";
            this.dbTableCliFo.TableName = "CLIFO";
            this.dbTableCliFo.TableRefObj = null;
            this.dbTableCliFo.TableUpdStep = 0;
            // 
            // dbTableRigheXml
            // 
            this.dbTableRigheXml.CreateSqlLogPath = "C:\\Users\\devuser\\AppData\\Local\\Temp\\";
            this.dbTableRigheXml.dbConnection = this.dbConnection1;
            this.dbTableRigheXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRigheXml.Fields"))));
            this.dbTableRigheXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRigheXml.Fields1"))));
            this.dbTableRigheXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRigheXml.Fields2"))));
            this.dbTableRigheXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRigheXml.Fields3"))));
            this.dbTableRigheXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRigheXml.Fields4"))));
            this.dbTableRigheXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRigheXml.Fields5"))));
            this.dbTableRigheXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRigheXml.Fields6"))));
            this.dbTableRigheXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRigheXml.Fields7"))));
            this.dbTableRigheXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRigheXml.Fields8"))));
            this.dbTableRigheXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRigheXml.Fields9"))));
            this.dbTableRigheXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRigheXml.Fields10"))));
            this.dbTableRigheXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRigheXml.Fields11"))));
            this.dbTableRigheXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRigheXml.Fields12"))));
            this.dbTableRigheXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRigheXml.Fields13"))));
            this.dbTableRigheXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRigheXml.Fields14"))));
            this.dbTableRigheXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRigheXml.Fields15"))));
            this.dbTableRigheXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRigheXml.Fields16"))));
            this.dbTableRigheXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRigheXml.Fields17"))));
            this.dbTableRigheXml.FurtherSearchField = null;
            this.dbTableRigheXml.TableDescription = "Tabella righe documenti";
            this.dbTableRigheXml.TableName = "RIGHEXML";
            this.dbTableRigheXml.TableRefObj = null;
            this.dbTableRigheXml.TableUpdStep = 26;
            // 
            // dbTableCfg
            // 
            this.dbTableCfg.CreateSqlLogPath = "C:\\Users\\devuser\\AppData\\Local\\Temp\\";
            this.dbTableCfg.dbConnection = this.dbConnection1;
            this.dbTableCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableCfg.Fields"))));
            this.dbTableCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableCfg.Fields1"))));
            this.dbTableCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableCfg.Fields2"))));
            this.dbTableCfg.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableCfg.Fields3"))));
            this.dbTableCfg.FurtherSearchField = null;
            this.dbTableCfg.TableDescription = "Tabella configurazione FEP";
            this.dbTableCfg.TableName = "CFGFATEL";
            this.dbTableCfg.TableRefObj = null;
            this.dbTableCfg.TableUpdStep = 1;
            this.dbTableCfg.CheckRecInTable += new AlmeDex.OBVARIX.Database.DBTableObj.CheckRecInTableEventHandler(this.dbTableCfg_CheckRecInTable);
            this.dbTableCfg.OnAfterCreateSQLExecute += new AlmeDex.OBVARIX.Database.DBTableObj.OnAfterCreateSQLExecuteEventHandler(this.dbTableCfg_OnAfterCreateSQLExecute);
            // 
            // dbTableFepEml
            // 
            this.dbTableFepEml.CreateSqlLogPath = "C:\\Users\\devuser\\AppData\\Local\\Temp\\";
            this.dbTableFepEml.dbConnection = this.dbConnection1;
            this.dbTableFepEml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFepEml.Fields"))));
            this.dbTableFepEml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFepEml.Fields1"))));
            this.dbTableFepEml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFepEml.Fields2"))));
            this.dbTableFepEml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFepEml.Fields3"))));
            this.dbTableFepEml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFepEml.Fields4"))));
            this.dbTableFepEml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFepEml.Fields5"))));
            this.dbTableFepEml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFepEml.Fields6"))));
            this.dbTableFepEml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFepEml.Fields7"))));
            this.dbTableFepEml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFepEml.Fields8"))));
            this.dbTableFepEml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFepEml.Fields9"))));
            this.dbTableFepEml.FurtherSearchField = null;
            this.dbTableFepEml.TableDescription = "Tabella backup email";
            this.dbTableFepEml.TableName = "FEPEMAIL";
            this.dbTableFepEml.TableRefObj = null;
            this.dbTableFepEml.TableUpdStep = 35;
            // 
            // dbTableRegIva
            // 
            this.dbTableRegIva.CreateSqlLogPath = "C:\\Users\\devuser\\AppData\\Local\\Temp\\";
            this.dbTableRegIva.dbConnection = this.dbConnection1;
            this.dbTableRegIva.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRegIva.Fields"))));
            this.dbTableRegIva.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRegIva.Fields1"))));
            this.dbTableRegIva.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableRegIva.Fields2"))));
            this.dbTableRegIva.FurtherSearchField = null;
            this.dbTableRegIva.TableDescription = null;
            this.dbTableRegIva.TableName = "REGIVA";
            this.dbTableRegIva.TableRefObj = null;
            this.dbTableRegIva.TableUpdStep = 0;
            // 
            // dbTableNoteXml
            // 
            this.dbTableNoteXml.CreateSqlLogPath = "C:\\Users\\devuser\\AppData\\Local\\Temp\\";
            this.dbTableNoteXml.dbConnection = this.dbConnection1;
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields1"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields2"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields3"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields4"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields5"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields6"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields7"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields8"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields9"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields10"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields11"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields12"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields13"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields14"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields15"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields16"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields17"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields18"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields19"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields20"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields21"))));
            this.dbTableNoteXml.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableNoteXml.Fields22"))));
            this.dbTableNoteXml.FurtherSearchField = null;
            this.dbTableNoteXml.TableDescription = "Tabella notifiche documenti";
            this.dbTableNoteXml.TableName = "NOTEXML";
            this.dbTableNoteXml.TableRefObj = null;
            this.dbTableNoteXml.TableUpdStep = 29;
            // 
            // dbTableJoinNotif
            // 
            this.dbTableJoinNotif.Tables = new DBTableObj[] {
        this.dbTableNoteXml,
        this.dbTableTestaXml,
        null,
        null,
        null,
        null,
        null,
        null,
        null,
        null};
            // 
            // dbJoinTesta_RigheXML
            // 
            this.dbJoinTesta_RigheXML.Tables = new DBTableObj[] {
        this.dbTableTestaXml,
        this.dbTableRigheXml,
        null,
        null,
        null,
        null,
        null,
        null,
        null,
        null};
            // 
            // dbTableFEImpotLog
            // 
            this.dbTableFEImpotLog.CreateSqlLogPath = "C:\\Users\\devuser\\AppData\\Local\\Temp\\";
            this.dbTableFEImpotLog.dbConnection = this.dbConnection1;
            this.dbTableFEImpotLog.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFEImpotLog.Fields"))));
            this.dbTableFEImpotLog.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFEImpotLog.Fields1"))));
            this.dbTableFEImpotLog.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFEImpotLog.Fields2"))));
            this.dbTableFEImpotLog.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFEImpotLog.Fields3"))));
            this.dbTableFEImpotLog.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFEImpotLog.Fields4"))));
            this.dbTableFEImpotLog.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFEImpotLog.Fields5"))));
            this.dbTableFEImpotLog.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFEImpotLog.Fields6"))));
            this.dbTableFEImpotLog.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFEImpotLog.Fields7"))));
            this.dbTableFEImpotLog.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFEImpotLog.Fields8"))));
            this.dbTableFEImpotLog.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableFEImpotLog.Fields9"))));
            this.dbTableFEImpotLog.FurtherSearchField = null;
            this.dbTableFEImpotLog.TableDescription = "Tabella esito importazione FV";
            this.dbTableFEImpotLog.TableName = "FEPIMPFE";
            this.dbTableFEImpotLog.TableRefObj = null;
            this.dbTableFEImpotLog.TableUpdStep = 38;
            // 
            // dbJoinTestaImportFE
            // 
            this.dbJoinTestaImportFE.Tables = new DBTableObj[] {
        this.dbTableTestaXml,
        this.dbTableFEImpotLog,
        null,
        null,
        null,
        null,
        null,
        null,
        null,
        null};
            // 
            // dbTableUsers
            // 
            this.dbTableUsers.CreateSqlLogPath = "C:\\Users\\devuser\\AppData\\Local\\Temp\\";
            this.dbTableUsers.dbConnection = this.dbConnection1;
            this.dbTableUsers.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableUsers.Fields"))));
            this.dbTableUsers.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableUsers.Fields1"))));
            this.dbTableUsers.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableUsers.Fields2"))));
            this.dbTableUsers.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableUsers.Fields3"))));
            this.dbTableUsers.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableUsers.Fields4"))));
            this.dbTableUsers.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableUsers.Fields5"))));
            this.dbTableUsers.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableUsers.Fields6"))));
            this.dbTableUsers.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableUsers.Fields7"))));
            this.dbTableUsers.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableUsers.Fields8"))));
            this.dbTableUsers.FurtherSearchField = null;
            this.dbTableUsers.TableDescription = "Tabella utenti";
            this.dbTableUsers.TableName = "FEPUSERS";
            this.dbTableUsers.TableRefObj = null;
            this.dbTableUsers.TableUpdStep = 43;
            // 
            // dbTableSearchTestaXML
            // 
            this.dbTableSearchTestaXML.CreateSqlLogPath = "C:\\Users\\devuser\\AppData\\Local\\Temp\\";
            this.dbTableSearchTestaXML.dbConnection = this.dbConnection1;
            this.dbTableSearchTestaXML.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSearchTestaXML.Fields"))));
            this.dbTableSearchTestaXML.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSearchTestaXML.Fields1"))));
            this.dbTableSearchTestaXML.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSearchTestaXML.Fields2"))));
            this.dbTableSearchTestaXML.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSearchTestaXML.Fields3"))));
            this.dbTableSearchTestaXML.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSearchTestaXML.Fields4"))));
            this.dbTableSearchTestaXML.FurtherSearchField = null;
            this.dbTableSearchTestaXML.TableDescription = null;
            this.dbTableSearchTestaXML.TableName = "TESTAXML";
            this.dbTableSearchTestaXML.TableRefObj = null;
            this.dbTableSearchTestaXML.TableUpdStep = 0;
            // 
            // dbTableMovCo
            // 
            this.dbTableMovCo.CreateSqlLogPath = "C:\\Users\\devuser\\AppData\\Local\\Temp\\";
            this.dbTableMovCo.dbConnection = this.dbConnection1;
            this.dbTableMovCo.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableMovCo.Fields"))));
            this.dbTableMovCo.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableMovCo.Fields1"))));
            this.dbTableMovCo.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableMovCo.Fields2"))));
            this.dbTableMovCo.FurtherSearchField = null;
            this.dbTableMovCo.TableDescription = null;
            this.dbTableMovCo.TableName = "MOVCO";
            this.dbTableMovCo.TableRefObj = null;
            this.dbTableMovCo.TableUpdStep = 0;
            // 
            // dbTableConserVH
            // 
            this.dbTableConserVH.CreateSqlLogPath = "C:\\Users\\devuser\\AppData\\Local\\Temp\\";
            this.dbTableConserVH.dbConnection = this.dbConnection1;
            this.dbTableConserVH.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableConserVH.Fields"))));
            this.dbTableConserVH.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableConserVH.Fields1"))));
            this.dbTableConserVH.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableConserVH.Fields2"))));
            this.dbTableConserVH.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableConserVH.Fields3"))));
            this.dbTableConserVH.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableConserVH.Fields4"))));
            this.dbTableConserVH.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableConserVH.Fields5"))));
            this.dbTableConserVH.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableConserVH.Fields6"))));
            this.dbTableConserVH.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableConserVH.Fields7"))));
            this.dbTableConserVH.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableConserVH.Fields8"))));
            this.dbTableConserVH.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableConserVH.Fields9"))));
            this.dbTableConserVH.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableConserVH.Fields10"))));
            this.dbTableConserVH.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableConserVH.Fields11"))));
            this.dbTableConserVH.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableConserVH.Fields12"))));
            this.dbTableConserVH.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableConserVH.Fields13"))));
            this.dbTableConserVH.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableConserVH.Fields14"))));
            this.dbTableConserVH.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableConserVH.Fields15"))));
            this.dbTableConserVH.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableConserVH.Fields16"))));
            this.dbTableConserVH.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableConserVH.Fields17"))));
            this.dbTableConserVH.FurtherSearchField = null;
            this.dbTableConserVH.TableDescription = "Tabella riepilogo messa in conservazione VH";
            this.dbTableConserVH.TableName = "FEPCONSERVH";
            this.dbTableConserVH.TableRefObj = null;
            this.dbTableConserVH.TableUpdStep = 41;
            // 
            // dbTableSPPUtenti
            // 
            this.dbTableSPPUtenti.CreateSqlLogPath = "C:\\Users\\devuser\\AppData\\Local\\Temp\\";
            this.dbTableSPPUtenti.dbConnection = this.dbConnComuni;
            this.dbTableSPPUtenti.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSPPUtenti.Fields"))));
            this.dbTableSPPUtenti.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSPPUtenti.Fields1"))));
            this.dbTableSPPUtenti.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSPPUtenti.Fields2"))));
            this.dbTableSPPUtenti.FurtherSearchField = null;
            this.dbTableSPPUtenti.TableDescription = "Tabella Utenti";
            this.dbTableSPPUtenti.TableName = "UTENTI";
            this.dbTableSPPUtenti.TableRefObj = null;
            this.dbTableSPPUtenti.TableUpdStep = 0;
            // 
            // dbTableSPPDiritti
            // 
            this.dbTableSPPDiritti.CreateSqlLogPath = "C:\\Users\\devuser\\AppData\\Local\\Temp\\";
            this.dbTableSPPDiritti.dbConnection = this.dbConnection1;
            this.dbTableSPPDiritti.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSPPDiritti.Fields"))));
            this.dbTableSPPDiritti.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSPPDiritti.Fields1"))));
            this.dbTableSPPDiritti.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSPPDiritti.Fields2"))));
            this.dbTableSPPDiritti.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSPPDiritti.Fields3"))));
            this.dbTableSPPDiritti.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSPPDiritti.Fields4"))));
            this.dbTableSPPDiritti.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSPPDiritti.Fields5"))));
            this.dbTableSPPDiritti.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSPPDiritti.Fields6"))));
            this.dbTableSPPDiritti.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSPPDiritti.Fields7"))));
            this.dbTableSPPDiritti.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSPPDiritti.Fields8"))));
            this.dbTableSPPDiritti.FurtherSearchField = null;
            this.dbTableSPPDiritti.TableDescription = null;
            this.dbTableSPPDiritti.TableName = "DIRITTI";
            this.dbTableSPPDiritti.TableRefObj = null;
            this.dbTableSPPDiritti.TableUpdStep = 0;
            // 
            // dbTableTestaNso
            // 
            this.dbTableTestaNso.CreateSqlLogPath = "C:\\Users\\devuser\\AppData\\Local\\Temp\\";
            this.dbTableTestaNso.dbConnection = this.dbConnection1;
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields1"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields2"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields3"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields4"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields5"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields6"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields7"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields8"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields9"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields10"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields11"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields12"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields13"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields14"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields15"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields16"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields17"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields18"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields19"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields20"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields21"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields22"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields23"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields24"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields25"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields26"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields27"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields28"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields29"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields30"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields31"))));
            this.dbTableTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableTestaNso.Fields32"))));
            this.dbTableTestaNso.FurtherSearchField = null;
            this.dbTableTestaNso.TableDescription = "Tabella testata ordini NSO";
            this.dbTableTestaNso.TableName = "FEPTESTANSO";
            this.dbTableTestaNso.TableRefObj = null;
            this.dbTableTestaNso.TableUpdStep = 23;
            // 
            // dbTableSearchTestaNso
            // 
            this.dbTableSearchTestaNso.CreateSqlLogPath = "C:\\Users\\devuser\\AppData\\Local\\Temp\\";
            this.dbTableSearchTestaNso.dbConnection = this.dbConnection1;
            this.dbTableSearchTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSearchTestaNso.Fields"))));
            this.dbTableSearchTestaNso.Fields.Add(((AlmeDex.OBVARIX.Database.FieldClass)(resources.GetObject("dbTableSearchTestaNso.Fields1"))));
            this.dbTableSearchTestaNso.FurtherSearchField = null;
            this.dbTableSearchTestaNso.TableDescription = null;
            this.dbTableSearchTestaNso.TableName = "FEPTESTANSO";
            this.dbTableSearchTestaNso.TableRefObj = null;
            this.dbTableSearchTestaNso.TableUpdStep = 0;
            // 
            // DataModule
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Margin = new System.Windows.Forms.Padding(1);
            this.Name = "DataModule";
            this.Size = new System.Drawing.Size(427, 289);
            this.ResumeLayout(false);

        }
    }
}
