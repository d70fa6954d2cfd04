using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.Serialization;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    /// <summary>Which date the dashboard filters on (CFilterValue.selDocRicezType): the invoice's or the receipt's.</summary>
    public enum KindOfView
    {
        Invoice = 0,
        SupplierInvoice = 1
    }

    /// <summary>One line of the report shown after the notifications are processed.</summary>
    public class CNotificaReport
    {
        public string DataRic;
        public string DescrNotif;
        public bool Esito;
        public string Errore;
        public string NumFat;
        public string DataFat;
        public string RegIva;

        public CNotificaReport(string dataRic, string descrNotif, bool esito, string messaggio, string numFat, string dataFat, string regIva)
        {
            DataRic = dataRic;
            DescrNotif = descrNotif;
            Esito = esito;
            Errore = messaggio;
            NumFat = numFat;
            DataFat = dataFat;
            RegIva = regIva;
        }
    }

    /// <summary>
    /// The report submission index that the hub leaves beside the files it delivers (the "rsi" file):
    /// the names of those files, read with XmlSerializer.
    /// </summary>
    public class CReportSubmissionIndexList
    {
        public List<string> Filename = new List<string>();
        private string lastError = "";

        /// <summary>Reads the index file; on failure returns this object, empty, with the error kept.</summary>
        public CReportSubmissionIndexList Deserializza(string dataFile)
        {
            try
            {
                using (FileStream fs = new FileStream(dataFile, FileMode.Open, FileAccess.Read))
                using (XmlReader reader = XmlReader.Create(fs, new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null }))
                {
                    CReportSubmissionIndexList read = (CReportSubmissionIndexList)new XmlSerializer(typeof(CReportSubmissionIndexList)).Deserialize(reader);
                    read.lastError = "";
                    return read;
                }
            }
            catch (Exception ex)
            {
                Filename = new List<string>();
                lastError = ex.Message;
                return this;
            }
        }

        public bool Isvalid()
        {
            return string.IsNullOrEmpty(lastError) && Filename != null;
        }

        public string GetlastError()
        {
            return lastError;
        }
    }
}
