using System;
using System.Data;
using System.IO;
using System.Text;
using System.Xml;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using AlmeDex.OBVARIX.Logger;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainDll
    {
        /// <summary>The flat parameter message exchanged with the Var Hub service; LibraryInit makes a new one.</summary>
        public static ParamXmlString paramXml;

        /// <summary>
        /// The work folders under the temp folder where downloaded documents wait to be stored, one sub-folder per
        /// company (CreateTmpPath4DownlMail): received invoices, notifications, Var Hub outcomes, mail attachments,
        /// and the storage outcomes and reports.
        /// </summary>
        public static string FepTmpSubPathFR = "FepFR";
        public static string FepTmpSubPathNotif = "FepNotif";
        public static string FepTmpSubPathEsitoVarHub = "FepEsitoVarHub";
        public static string FepTmpSubPathApp = "FepApp";
        public static string FepTmpSubPathEsitoVHCONSE = "FepEsitoVHCONSE";
        public static string FepTmpSubPathReportVHCONSE = "FepReportVHCONSE";

        /// <summary>True once CreateTmpPath4DownlMail has made all six work folders.</summary>
        public static bool FetTmpPathExist = false;

        /// <summary>The lowest release of the Var Hub service that the download can talk to.</summary>
        public static int RequestedServiceMinRelease = 2;

        /// <summary>
        /// Stores an exchange-system notification (RC, NS, MC, NE, MT, EC, SE, DT, AT) as a NOTEXML row to be
        /// processed, with the file itself in a RIGHEXML row (IDRIGA), in one transaction. Parameter:
        /// &lt;PARAM&gt;&lt;DATE/&gt;&lt;FILE/&gt;&lt;FNAME/&gt;&lt;INUM/&gt;&lt;IDATE/&gt;&lt;ITYPE/&gt;&lt;IFISID/&gt;&lt;IIDHUB/&gt;&lt;EXT/&gt;&lt;CFGSET/&gt;&lt;/PARAM&gt;.
        /// Returns 0, or the codes of SetInvoiceToDB: file name empty, file missing, read error, already present,
        /// insert error, -1100/-1101 for the parameter. The file is left where it is.
        /// </summary>
        public static int InsertNotificationToDB(string parameter)
        {
            XmlDocument param;
            int retVal = ReadNotificationParam(parameter, out param);
            if (retVal != FncRetCodeClass.Success)
                return retVal;

            string file = Value(param, "FILE");
            byte[] content;
            XmlReaderClass reader;
            if ((retVal = ReadNotificationFile(file, out content, out reader)) != FncRetCodeClass.Success)
                return retVal;

            DataModule dm = MainDllUtl.dataModule;
            string name = XmlName(file);
            string[] parts = name.Split('_');
            string code = parts.Length > 2 ? parts[2].ToUpper() : "";
            if (CountRows("SELECT COUNT(*) FROM NOTEXML WHERE NOMEXML = ? AND STATO = 'S'", name) > 0)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "InsertNotificationToDB - Notifica " + name + " già presente (RetVal = " + FncRetCodeClass.DuplicateFileName + ").");
                return FncRetCodeClass.DuplicateFileName;
            }

            // NomeFile is the invoice (or the zipped batch) the notification refers to.
            string invoiceFile = Node(reader, "NomeFile");
            bool isZip = invoiceFile.ToLower().EndsWith(".zip");
            string date = Value(param, "DATE");

            dm.ClearAllTableData();
            IDbTransaction trans = dm.dbTableNoteXml.dbConnection.StartTransaction();
            long idRiga = dm.GetNumber(1, trans);
            long idNotif = dm.GetNumber(3, trans);
            dm.dbTableNoteXml.SetFieldValue("IDNOTIF", idNotif);
            dm.dbTableNoteXml.SetFieldValue("IDTESTATA", 0);
            dm.dbTableNoteXml.SetFieldValue("IDRIGA", idRiga);
            dm.dbTableNoteXml.SetFieldValue("NOMEXML", name);
            dm.dbTableNoteXml.SetFieldValue("NOMEZIP", isZip ? invoiceFile : "");
            dm.dbTableNoteXml.SetFieldValue("FTXMLNAME", isZip ? "" : XmlName(invoiceFile));
            dm.dbTableNoteXml.SetFieldValue("FTIDHUB", Value(param, "IIDHUB"));
            dm.dbTableNoteXml.SetFieldValue("CODNOTIF", code);
            dm.dbTableNoteXml.SetFieldValue("TIPONOTIF", InvoiceStatus.Notifications.ContainsKey(code) ? InvoiceStatus.Notifications[code].Description : code);
            dm.dbTableNoteXml.SetFieldValue("STATONOT", "0");
            dm.dbTableNoteXml.SetFieldValue("IDSDI", Node(reader, "IdentificativoSdI"));
            dm.dbTableNoteXml.SetFieldValue("DATANOTIF", !string.IsNullOrEmpty(date) ? date : DateTime.Now.ToString("yyyyMMdd"));
            dm.dbTableNoteXml.SetFieldValue("DTRICSDI", NodeDate(reader, "DataOraRicezione"));
            dm.dbTableNoteXml.SetFieldValue("DTCONSSDI", NodeDate(reader, "DataOraConsegna"));
            dm.dbTableNoteXml.SetFieldValue("DTDISPOS", NodeDate(reader, "DataOraMessaADisposizione"));
            dm.dbTableNoteXml.SetFieldValue("ISZIPFILE", isZip ? "S" : "N");
            dm.dbTableNoteXml.SetFieldValue("FILEXML", content);
            dm.dbTableNoteXml.SetFieldValue("STATO", "S");
            SetUser(dm.dbTableNoteXml);
            return InsertWithHistory(dm.dbTableNoteXml, 0, idRiga, name, content, "Notifica " + code + " ricevuta", trans, "InsertNotificationToDB");
        }

        /// <summary>
        /// Stores the metadata file of an NSO order (&lt;order&gt;_XX_nnn.xml, the same parameter as
        /// InsertNotificationToDB) as a history row of its order in FEPTESTANSO, found by the order's file name,
        /// and takes the hub id (IIDHUB) into the order. Returns 0, the same error codes, or the read error code
        /// when the order is not stored.
        /// </summary>
        public static int InsertNSOmetadataToDB(string parameter)
        {
            XmlDocument param;
            int retVal = ReadNotificationParam(parameter, out param);
            if (retVal != FncRetCodeClass.Success)
                return retVal;

            string file = Value(param, "FILE");
            byte[] content;
            XmlReaderClass reader;
            if ((retVal = ReadNotificationFile(file, out content, out reader)) != FncRetCodeClass.Success)
                return retVal;

            DataModule dm = MainDllUtl.dataModule;
            string name = XmlName(file);
            string[] parts = name.Split('_');
            string order = parts.Length > 3 ? string.Join("_", parts, 0, 3) : name;
            dm.ClearAllTableData();
            CDataCursor cursor = dm.dbTableTestaNso.Select2("IDTESTATA = " + FindOrder(order) + " AND STATO = 'S'", null, true);
            if (cursor.Eof)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "InsertNSOmetadataToDB - Ordine " + order + " non trovato (RetVal = " + FncRetCodeClass.FileReadingError + ").");
                return FncRetCodeClass.FileReadingError;
            }
            long idTestata = Convert.ToInt64(cursor.GetCurrentItem().GetFieldValue("IDTESTATA", false));
            if (CountRows("SELECT COUNT(*) FROM RIGHEXML WHERE IDTESTATA = ? AND NOMEXML = ?", idTestata, name) > 0)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "InsertNSOmetadataToDB - Metadati " + name + " già presenti (RetVal = " + FncRetCodeClass.DuplicateFileName + ").");
                return FncRetCodeClass.DuplicateFileName;
            }

            dm.ClearAllTableData();
            IDbTransaction trans = dm.dbTableTestaNso.dbConnection.StartTransaction();
            string idHub = Value(param, "IIDHUB");
            dm.dbTableTestaNso.SetFieldValue("IDHUB", !string.IsNullOrEmpty(idHub) ? idHub : cursor.GetCurrentItem().GetFieldValue("IDHUB", false));
            SetUser(dm.dbTableTestaNso);
            if (dm.dbTableTestaNso.Update("IDTESTATA = " + idTestata, trans) != 0)
            {
                dm.dbTableTestaNso.dbConnection.DoRollBack(ref trans);
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "InsertNSOmetadataToDB - " + dm.dbTableTestaNso.GetLastSqlError());
                return FncRetCodeClass.RecordDBInsertError;
            }
            return InsertWithHistory(null, idTestata, dm.GetNumber(1, trans), name, content, "Metadati ordine NSO ricevuti", trans, "InsertNSOmetadataToDB");
        }

        private static int ReadNotificationParam(string parameter, out XmlDocument param)
        {
            param = new XmlDocument();
            if (string.IsNullOrEmpty(parameter))
                return FncRetCodeClass.EmptyParameterString;
            try
            {
                param.LoadXml(parameter);
            }
            catch (Exception exc)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in lettura dei parametri: " + exc.Message);
                return FncRetCodeClass.ErrorReadingParameterString;
            }
            return Value(param, "FILE").Length == 0 ? FncRetCodeClass.FileNameEmpty : FncRetCodeClass.Success;
        }

        /// <summary>Reads a notification file, plain or signed (.p7m), into its XML bytes and a reader.</summary>
        private static int ReadNotificationFile(string file, out byte[] content, out XmlReaderClass reader)
        {
            content = null;
            reader = new XmlReaderClass();
            if (!File.Exists(file))
                return FncRetCodeClass.XmlFileNotExist;
            try
            {
                string encoding;
                if (Path.GetExtension(file).ToLower().Equals(".p7m"))
                {
                    string xml;
                    if (CSignTools.GetXmlContent(file, out xml, out encoding) != 0)
                        return FncRetCodeClass.FileReadingError;
                    content = (string.IsNullOrEmpty(encoding) ? Encoding.UTF8 : Encoding.GetEncoding(encoding)).GetBytes(xml);
                }
                else
                    content = CSignTools.GetXmlFileByteByEncoding(file, out encoding);
                if (content.Length == 0)
                    return FncRetCodeClass.ZeroByteFileLength;
                return reader.OpenFile(new MemoryStream(content)) == 0 ? FncRetCodeClass.Success : FncRetCodeClass.FileReadingError;
            }
            catch (Exception exc)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Lettura file " + file + ": " + exc.Message);
                return FncRetCodeClass.FileReadException;
            }
        }

        /// <summary>
        /// Inserts the row of table (when given) and the history row (IDRIGA) holding the file, then commits, or
        /// rolls back and returns the insert error code.
        /// </summary>
        private static int InsertWithHistory(DBTableObj table, long idTestata, long idRiga, string name, byte[] content, string note, IDbTransaction trans, string func)
        {
            DataModule dm = MainDllUtl.dataModule;
            dm.dbTableRigheXml.ClearAllFieldsValue();
            dm.dbTableRigheXml.SetFieldValue("IDTESTATA", idTestata);
            dm.dbTableRigheXml.SetFieldValue("IDRIGA", idRiga);
            dm.dbTableRigheXml.SetFieldValue("STATOFAT", "");
            dm.dbTableRigheXml.SetFieldValue("STATOFAT2", "");
            dm.dbTableRigheXml.SetFieldValue("OPERAZIONE", "");
            dm.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
            dm.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
            dm.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
            dm.dbTableRigheXml.SetFieldValue("NOMEXML", name);
            dm.dbTableRigheXml.SetFieldValue("FILEXML", content);
            dm.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
            dm.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", note);
            SetUser(dm.dbTableRigheXml);
            if (idRiga > 0 && (table == null || table.Insert(trans) == 0) && dm.dbTableRigheXml.Insert(trans) == 0)
            {
                dm.dbTableRigheXml.dbConnection.DoCommit(ref trans);
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, func + " - " + name + " inserito (RetVal = 0).");
                return FncRetCodeClass.Success;
            }
            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, func + " - Errore di inserimento: " + (table ?? dm.dbTableRigheXml).GetLastSqlError() + " " + dm.dbTableRigheXml.GetLastSqlError());
            dm.dbTableRigheXml.dbConnection.DoRollBack(ref trans);
            return FncRetCodeClass.RecordDBInsertError;
        }

        private static void SetUser(DBTableObj table)
        {
            table.SetFieldValue("UTENTEOP", MainDllUtl.dataModule.ConfigData.User);
            table.SetFieldValue("UTENTE", MainDllUtl.dataModule.ConfigData.User);
            table.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
        }

        /// <summary>The IDTESTATA of the stored NSO order of that file name, 0 when there is none.</summary>
        private static long FindOrder(string order)
        {
            using (IDbCommand cmd = Query("SELECT IDTESTATA FROM FEPTESTANSO WHERE NOMEXML = ? AND STATO = 'S'", order))
            {
                object id = cmd.ExecuteScalar();
                return id == null || id == DBNull.Value ? 0 : Convert.ToInt64(id);
            }
        }

        private static int CountRows(string sql, params object[] values)
        {
            using (IDbCommand cmd = Query(sql, values))
                return Convert.ToInt32(cmd.ExecuteScalar());
        }

        /// <summary>A command on the company connection with its values as positional parameters.</summary>
        private static IDbCommand Query(string sql, params object[] values)
        {
            IDbCommand cmd = MainDllUtl.dataModule.dbTableNoteXml.dbConnection.ConnectionObj.CreateCommand();
            cmd.CommandText = sql;
            foreach (object value in values)
            {
                IDbDataParameter p = cmd.CreateParameter();
                p.Value = value;
                cmd.Parameters.Add(p);
            }
            return cmd;
        }

        /// <summary>A file name without its .p7m and .xml extensions, as NOMEXML keeps it.</summary>
        private static string XmlName(string file)
        {
            string name = Path.GetFileName(file.Replace('\\', Path.DirectorySeparatorChar));
            if (name.ToLower().EndsWith(".p7m"))
                name = Path.GetFileNameWithoutExtension(name);
            return name.ToLower().EndsWith(".xml") ? Path.GetFileNameWithoutExtension(name) : name;
        }

        private static string Value(XmlDocument param, string element)
        {
            XmlNode node = param.SelectSingleNode("/PARAM/" + element);
            return node != null ? node.InnerText.Trim() : "";
        }

        /// <summary>A date-time of the message (2024-03-15T10:00:00...) as the grids read it, yyyyMMdd.</summary>
        private static string NodeDate(XmlReaderClass reader, string element)
        {
            string date = Node(reader, element).Replace("-", "");
            return date.Length > 8 ? date.Substring(0, 8) : date;
        }

        private static string Node(XmlReaderClass reader, string element)
        {
            object value = reader.GetNodeValue("*[local-name()='" + element + "']");
            return value != null ? value.ToString().Trim() : "";
        }
    }
}
