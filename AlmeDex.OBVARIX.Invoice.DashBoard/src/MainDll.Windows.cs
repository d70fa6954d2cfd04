using System;
using System.Collections.Generic;
using System.Data;
using System.Xml;
using System.Windows.Forms;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using AlmeDex.OBVARIX.Logger;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>
    /// The bridge's windows that no other piece opens (actions 63-66 and 160): each opened as ShowCfg opens the
    /// configuration, parented to the host window when one is given and registered among the open windows.
    /// </summary>
    public partial class MainDll
    {
        /// <summary>Action 63: the check of a CSV list of invoices against the stored ones.</summary>
        public static int ShowCheckInvoicesList(uint parentHandle = 0)
        {
            return ShowWindow(new CheckInvoicesList(MainDllUtl.dataModule.ConfigData, MainDllUtl.dataModule, parentHandle), parentHandle);
        }

        /// <summary>Action 64: a new send of invoices to substitute storage through the Var Hub.</summary>
        public static int DoInvoiceStorageVH(uint parentHandle = 0)
        {
            return ShowWindow(new MessaInConservazioneForm(MainDllUtl.dataModule), parentHandle);
        }

        /// <summary>Action 65: the batches sent to substitute storage and their outcomes.</summary>
        public static int DoShowSummaryStorageVH(uint parentHandle = 0)
        {
            return ShowWindow(new FormGrigliaConsSost(MainDllUtl.dataModule, parentHandle), parentHandle);
        }

        /// <summary>Action 66: the copy of the tables to another database.</summary>
        public static int FEPDataBaseDuplication(uint parentHandle = 0)
        {
            List<string> names = new List<string>(), descriptions = new List<string>();
            MainDllUtl.dataModule.GetTableNameList(ref names, ref descriptions);
            return ShowWindow(new TablesCopyForm(MainDllUtl.dataModule, names, descriptions), parentHandle);
        }

        /// <summary>
        /// Action 160: the user picks one of the stored invoices of an accounting entry (PARAM NUM, the host's
        /// MOVCO number, and TIPO, V sales or A purchases, default A), as ViewXmlFile offers it; returns the
        /// chosen invoice's IDTESTATA, -7 when cancelled, -6 when no invoice is linked, -1101/-1100 for the PARAM.
        /// </summary>
        public static int InvoiceAssociation(string parameter, uint parentHandle = 0)
        {
            if (string.IsNullOrEmpty(parameter))
                return FncRetCodeClass.EmptyParameterString;
            string num, tipo;
            try
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(parameter);
                XmlNode node = doc.SelectSingleNode("/PARAM/NUM");
                num = node != null ? node.InnerText.Trim() : "";
                node = doc.SelectSingleNode("/PARAM/TIPO");
                tipo = node != null && node.InnerText.Trim().Length > 0 ? node.InnerText.Trim() : "A";
            }
            catch (Exception e)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "InvoiceAssociation - Eccezione in lettura dei parametri: " + e.Message);
                return FncRetCodeClass.ErrorReadingParameterString;
            }
            // The invoices that the posting (SaveProt) linked to the entry, IDTESTATA with what the list shows.
            List<object[]> rows = new List<object[]>();
            using (IDbCommand cmd = Query("SELECT IDTESTATA, NUMFAT, DATAFAT, TIPO FROM TESTAXML WHERE NUMMOVCO = ? AND TIPOREG = ? AND STATO = 'S' ORDER BY IDTESTATA", num, tipo))
            using (IDataReader reader = cmd.ExecuteReader())
            {
                while (reader.Read())
                {
                    object[] row = new object[4];
                    reader.GetValues(row);
                    rows.Add(row);
                }
            }
            if (rows.Count == 0)
                return -6;

            InvoiceListForm form = new InvoiceListForm();
            for (int i = 0; i < rows.Count; i++)
            {
                string data = Convert.ToString(rows[i][2]);
                form.InvoiceListElements.Add(i, new InvoiceListElement
                {
                    numfat = Convert.ToString(rows[i][1]),
                    datafat = data.Length == 8 ? data.Substring(6, 2) + "/" + data.Substring(4, 2) + "/" + data.Substring(0, 4) : data,
                    tipo = Convert.ToString(rows[i][3]),
                    acq_ven = tipo
                });
            }
            if (parentHandle > 0)
                SetParent(form.Handle, (IntPtr)parentHandle);
            int retVal = form.ShowDialog() == DialogResult.OK && form.ItemKeyRetVal >= 0
                ? Convert.ToInt32(rows[form.ItemKeyRetVal][0]) : -7;
            form.Dispose();
            return retVal;
        }

        private static int ShowWindow(Form form, uint parentHandle)
        {
            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, form.GetType().Name + ", parentHandle: " + parentHandle.ToString());
            if (parentHandle > 0)
                SetParent(form.Handle, (IntPtr)parentHandle);
            openForm.Add(form.Handle);
            form.Show();
            return FncRetCodeClass.Success;
        }
    }
}
