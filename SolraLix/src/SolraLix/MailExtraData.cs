/*
 * Stores per-message values in a positional object list and reads them back through typed getters
 * that return null, an empty string, zero or false instead of throwing. Callers pick slot numbers
 * from the index enums, so the meaning of a slot depends on the caller application. SendMailReport
 * holds two counters and a list of MailExtraData entries.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace SolraLix
{
    /// <summary>
    /// Positional value list; callers index it with FEPIdx or SOLROTIACommIdx depending on
    /// CallerAppl.
    /// </summary>
    public class MailExtraData
    {
        /// <summary>
        /// Starts empty. Only the params constructor adds slots, and SetValue can only overwrite
        /// slots that already exist.
        /// </summary>
        private List<Object> Dato = new List<Object>();

        public enum FEPIdx { IdTestata = 0, IdRiga = 1, NumFatt = 2, DataFatt = 3, Inviata = 4, Errore = 5, MsgID = 6, ZipFileName = 7 }
        public enum SOLROTIACommIdx { Serial = 0, CodDitta = 1, IDOper = 2, Stato = 3, DescrStato = 4, Errorcount = 5, FileNameXml = 6, StoricoSN = 7, PathEmlStorico = 8, MsgID = 9 }
        // The dashboard's rows are FEP rows, so FEP_DASHBOARD is FEP under the name the dashboard calls.
        public enum CallerAppl { FEP = 0, SOLROTIAComm = 1, FEP_DASHBOARD = FEP };

        /// <summary>
        /// Slots SMTPServer.SendMessage writes: FEP rows follow FEPIdx, SOLROTIAComm rows
        /// SOLROTIACommIdx, where the IsFEP slot is DescrStato.
        /// </summary>
        public static class MailData
        {
            /// <summary>
            /// FEP slots: IsFEP resolves to 4 and FEPID to 6.
            /// </summary>
            public const int IsFEP = (int)FEPIdx.Inviata, FEPID = (int)FEPIdx.MsgID;
            /// <summary>
            /// SOLROTIAComm slots: IsPiggy is 3, PiggyCount is 5 and PiggyID is 9, so slot numbers
            /// mean different fields than in an FEP row.
            /// </summary>
            public const int IsPiggy = (int)SOLROTIACommIdx.Stato, PiggyCount = (int)SOLROTIACommIdx.Errorcount, PiggyID = (int)SOLROTIACommIdx.MsgID;
        }


        /// <summary>
        /// The field initializer has already created the list, so this constructor leaves it empty.
        /// </summary>
        public MailExtraData()
        {
            if (Dato == null)
                Dato = new List<Object>();
            else
                Clear();
        }
        public MailExtraData(params object[] vlist)
        {
            if (Dato == null)
                Dato = new List<Object>();
            else
                Clear();
            // Arguments keep their order: new MailExtraData(a, b) puts a in slot 0 and b in slot
            // 1.
            foreach(var item in vlist)
            {
                Dato.Add(item);
            }

        }
        public void SetValue(int index, object value)
        {
            // An index at or past Count is ignored without error, so a list built with fewer
            // values silently drops later writes.
            if (Dato != null && Dato.Count > 0 && index < Dato.Count)
                Dato[index] = value;
        }
        public Object GetValue(int index)
        {
            Object rVal = null;
            if (Dato != null && Dato.Count > 0)
            {
                // An index outside the list raises ArgumentOutOfRangeException, which is caught
                // here so the caller gets null.
                try
                {
                    rVal = Dato[index];
                }
                catch
                {
                    rVal = null;
                }
            }
            return (rVal);
        }
        public String GetValueAsString(int index)
        {
            String rVal = "";
            if (Dato != null && Dato.Count > 0)
            {
                try
                {
                    // A null slot throws on ToString and yields an empty string. " 12 " comes back
                    // as "12".
                    rVal = Dato[index].ToString().Trim();
                }
                catch
                {
                    rVal = "";
                }
            }
            return (rVal);
        }
        public int GetValueAsInt(int index)
        {
            int rVal = 0;
            if (Dato != null && Dato.Count > 0)
            {
                try
                {
                    // Convert.ToInt32 turns null into 0 and rounds doubles to the nearest even
                    // number on ties (12.5 gives 12, 13.5 gives 14). Non-numeric text throws and
                    // falls back to 0.
                    rVal = Convert.ToInt32(Dato[index]);
                }
                catch
                {
                    rVal = 0;
                }
            }
            return (rVal);
        }
        public double GetValueAsDouble(int index)
        {
            double rVal = 0.0;
            if (Dato != null && Dato.Count > 0)
            {
                try
                {
                    // String slots are parsed with the current culture, so the decimal separator
                    // depends on the process locale.
                    rVal = Convert.ToDouble(Dato[index]);
                }
                catch
                {
                    rVal = 0.0;
                }
            }
            return (rVal);
        }
        public bool GetValueAsBool(int index)
        {
            bool rVal = false;
            if (Dato != null && Dato.Count > 0)
            {
                try
                {
                    // Text converts only when it is "True" or "False" in any letter case. "1"
                    // throws and yields false, while a numeric 1 gives true.
                    rVal = Convert.ToBoolean(Dato[index]);
                }
                catch
                {
                    rVal = false;
                }
            }
            return (rVal);
        }
        public void Clear()
        {
            if (Dato != null)
                Dato.Clear();
        }
    }

    public class SendMailReport
    {
        public int SendedMail;
        public int SendMailError;
        public List<MailExtraData> mailList;
        
        /// <summary>
        /// Starts both counters at zero and creates an empty list.
        /// </summary>
        public SendMailReport()
        {
            SendedMail = 0;
            SendMailError = 0;
            mailList = new List<MailExtraData>();
        }
        public void Clear()
        {
            SendedMail = 0;
            SendMailError = 0;
            // Empties the existing list instead of replacing it, so anything else holding a
            // reference to mailList sees it cleared.
            mailList.Clear();
        }
    }
}
