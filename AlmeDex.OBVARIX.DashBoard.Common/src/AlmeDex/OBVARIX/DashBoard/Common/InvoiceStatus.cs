using System.Collections.Generic;
using System.Drawing;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    /// <summary>
    /// The 8-character status of an invoice (TESTAXML.STATOFAT, RIGHEXML.STATOFAT/STATOFAT2): one digit per
    /// position, the same positions that GetSQLInvoice and GetInvoiceCounter test with SUBSTR(STATOFAT, n, 1).
    /// Received invoices use positions 3 (posted) and 4 (posting decision); sent invoices use 5 (buyer's
    /// outcome), 6 (transmission), 7 (XML validation) and 8 (signature).
    /// </summary>
    public static class InvoiceStatus
    {
        /// <summary>Digit written at a position. The callers use several names for the same digit.</summary>
        public enum ValoreStato
        {
            // CONTABILIZZATA is what InvoiceDisconnect writes at the posted position to undo the posting; NEXT puts a
            // sent invoice back to "to send"
            DaContabilizzare = 0, CONTABILIZZATA = 0, NEXT = 0,
            StatoError = 1, Errore = 1, InvioEsitoFallito = 1,
            StatoWarning = 2, StatoContabilizzazione = 2, PREL = 2, Negativo = 2,
            StatoOk = 3, SetOn = 3, TrattatoDalSistema = 3, INVIO = 3, Positivo = 3, Abilitato = 3,
            ConsegnatoAAruba = 4, StatoNoXml = 4,
            ConsegnaVarHubOK = 7,
            ConsegnaVarHubKO = 8
        }

        /// <summary>Position in the status string, counted from 0 (SUBSTR position less one).</summary>
        public enum StatoFatturaIndex
        {
            Contabilizzata = 2, CONTABILIZZATA = 2, FLAG_CONTABILIZZAZIONE = 2, InAttesaContabilizzazione = 2,
            Contabilizzazione_Val = 3, CONTAB = 3, INT_IS_ACCOUNTED = 3,
            Recapito = 4,
            Trasmissione = 5, StatoConsegna = 5, Inviata_Val = 5, SENDER = 5, InCounter = 5,
            Validazione_Val = 6,
            Firma_Val = 7, Firma = 7, Query_FiFile_flFirmato = 7
        }

        /// <summary>An exchange-system notification type: its description and the digits it sets.</summary>
        public class NotificationItem
        {
            public string Description;
            public int[] FlagToModifyIndex;
            public int[] FlagNewValues;

            public NotificationItem(string description, int[] flagToModifyIndex, int[] flagNewValues)
            {
                Description = description;
                FlagToModifyIndex = flagToModifyIndex;
                FlagNewValues = flagNewValues;
            }
        }

        /// <summary>Notification types by the code in their file name (IT..._00001_RC_001.xml).</summary>
        public static readonly Dictionary<string, NotificationItem> Notifications = new Dictionary<string, NotificationItem>
        {
            { "RC", new NotificationItem("Ricevuta di consegna", new[] { 5 }, new[] { 3 }) },
            { "NS", new NotificationItem("Notifica di scarto", new[] { 5 }, new[] { 2 }) },
            { "MC", new NotificationItem("Notifica di mancata consegna", new[] { 5 }, new[] { 1 }) },
            { "AT", new NotificationItem("Attestazione di trasmissione con impossibilità di recapito", new[] { 5 }, new[] { 5 }) },
            { "DT", new NotificationItem("Notifica di decorrenza termini", new[] { 4 }, new[] { 6 }) },
            { "NE", new NotificationItem("Notifica esito committente", new int[0], new int[0]) },
            { "EC", new NotificationItem("Esito committente", new int[0], new int[0]) },
            { "SE", new NotificationItem("Scarto esito committente", new int[0], new int[0]) },
            { "MT", new NotificationItem("File dei metadati", new int[0], new int[0]) }
        };

        /// <summary>Row colour of a sent invoice that the hub refused (transmission digit 8).</summary>
        public static Color LineBgMailNotSent = Color.MistyRose;

        public static char GetStatus(string status, StatoFatturaIndex index)
        {
            return Normalize(status)[(int)index];
        }

        /// <summary>Writes the digit at the position and keeps the others; a short or empty status counts as zeros.</summary>
        public static string SetStatus(string status, ValoreStato value, StatoFatturaIndex index)
        {
            char[] digits = Normalize(status).ToCharArray();
            digits[(int)index] = (char)('0' + (int)value);
            return new string(digits);
        }

        public static int GetSignStatus(string status)
        {
            return GetStatus(status, StatoFatturaIndex.Firma_Val) - '0';
        }

        public static char GetSentStatus(string status)
        {
            return GetStatus(status, StatoFatturaIndex.Trasmissione);
        }

        /// <summary>A received invoice can be posted when it is marked to post (3) and not posted yet.</summary>
        public static bool IsInvoiceAccountable(string status)
        {
            return GetStatus(status, StatoFatturaIndex.Contabilizzazione_Val) == '3' && GetStatus(status, StatoFatturaIndex.Contabilizzata) != '3';
        }

        /// <summary>A sent invoice can be restored and sent again when it was rejected by the exchange system or the hub.</summary>
        public static bool IsInvoiceRestorable(string status)
        {
            char sent = GetSentStatus(status);
            return sent == '2' || sent == '8';
        }

        private static readonly Dictionary<string, string> Descriptions = new Dictionary<string, string>
        {
            { "33", "contabilizzata" }, { "43", "da contabilizzare" }, { "42", "da non contabilizzare" },
            { "53", "accettata dal committente" }, { "52", "rifiutata dal committente" }, { "56", "decorrenza termini" },
            { "61", "mancata consegna" }, { "62", "scartata" }, { "63", "consegnata" }, { "64", "inviata, in attesa di notifica" },
            { "65", "impossibilità di recapito" }, { "67", "consegnata all'HUB" }, { "68", "rifiutata dall'HUB" },
            { "71", "validata con errori" }, { "72", "validata con avvertimenti" }, { "73", "validata" }, { "74", "XML non trovato" },
            { "81", "errore di firma" }, { "83", "firmata" }
        };

        /// <summary>The meaning of each set position, joined with commas ("da elaborare" when none is set).</summary>
        public static string GetStatusDescription(string status, DataModule.CConfigData config)
        {
            string normalized = Normalize(status);
            List<string> parts = new List<string>();
            for (int i = 0; i < normalized.Length; i++)
            {
                string text;
                if (Descriptions.TryGetValue((i + 1).ToString() + normalized[i], out text))
                    parts.Add(text);
            }
            return parts.Count > 0 ? string.Join(", ", parts) : "da elaborare";
        }

        private static string Normalize(string status)
        {
            return (status ?? "").Trim().PadLeft(8, '0');
        }
    }
}
