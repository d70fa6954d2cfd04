using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    /// <summary>
    /// Names of the exchange-system files (invoices, notifications, NSO orders), file listing, the
    /// operation codes of the invoice history (RIGHEXML.OPERAZIONE, two hex digits) and the import
    /// service's folder and file names.
    /// </summary>
    public static class Utility
    {
        // Sender id: country code and VAT number (11 digits), fiscal code (16) or any other id (up to
        // 28); then "_" and a 5-character progressive; a notification adds "_" type "_" 3-character number.
        private const string Piva = "[A-Z]{2}[0-9]{11}", Cf = "[A-Z]{2}[0-9A-Z]{16}", AnyId = "[A-Z]{2}[0-9A-Z]{1,28}";
        private const string Prog = "_[0-9A-Z]{5}", Notif = "_[A-Z]{2}_[0-9A-Z]{3}";
        private static Regex Name(string pattern)
        {
            return new Regex(pattern, RegexOptions.IgnoreCase | RegexOptions.Compiled);
        }

        public static readonly Regex regex_fattura = Name("^" + Piva + Prog + @"\.xml$");
        public static readonly Regex regex_fatturaP7M = Name("^" + Piva + Prog + @"\.xml\.p7m$");
        /// <summary>A signed invoice named .p7m only; matched against a whole path.</summary>
        public static readonly Regex regex_fattura2P7M = Name(Piva + Prog + @"\.p7m$");
        public static readonly Regex regex_fatt_cf = Name("^" + Cf + Prog + @"\.xml$");
        public static readonly Regex regex_fatt_cfP7M = Name("^" + Cf + Prog + @"\.xml\.p7m$");
        public static readonly Regex regex_fatt_cf2 = Name("^" + AnyId + Prog + @"\.xml$");
        public static readonly Regex regex_fatt_cf2P7M = Name("^" + AnyId + Prog + @"\.xml\.p7m$");
        public static readonly Regex regex_notifica = Name("^" + Piva + Prog + Notif + @"\.xml$");
        public static readonly Regex regex_notifica2 = Name("^" + Piva + Prog + Notif + @"\.xml\.p7m$");
        public static readonly Regex regex_notif_cf = Name("^" + Cf + Prog + Notif + @"\.xml$");
        public static readonly Regex regex_notif_cf2 = Name("^" + AnyId + Prog + Notif + @"\.xml$");
        // NSO orders: sender id, "_", order reference, "_", progressive; their notifications add "_" type.
        public static readonly Regex regex_NSO_piva = Name("^" + Piva + @"_[0-9A-Z]+_[0-9A-Z]+\.xml$");
        public static readonly Regex regex_NSO_piva_P7M = Name("^" + Piva + @"_[0-9A-Z]+_[0-9A-Z]+\.xml\.p7m$");
        public static readonly Regex regex_NSO_cf = Name("^" + Cf + @"_[0-9A-Z]+_[0-9A-Z]+\.xml$");
        public static readonly Regex regex_NSO_cf_P7M = Name("^" + Cf + @"_[0-9A-Z]+_[0-9A-Z]+\.xml\.p7m$");
        public static readonly Regex regex_NSO_notif = Name("^" + AnyId + @"_[0-9A-Z]+_[0-9A-Z]+_[A-Z]{2}\.xml$");
        public static readonly Regex regex_NSO_notif2 = Name("^" + AnyId + @"_[0-9A-Z]+_[0-9A-Z]+_[A-Z]{2}_[0-9A-Z]+\.xml$");

        /// <summary>The import service's folder under the common application data, and its files.</summary>
        public static string SvcSubPath = "AlmeDexOBVARIX\\LorbeLor";
        public static string SvcCfgXmlName = "LorbeLorCfg.xml";
        public static string SvcCfgXml2Name = "LorbeLorCfgDB.xml";
        public static string SvcLogFileName = "LorbeLor.log";
        public static string SvcErrFileName = "LorbeLor.err";

        /// <summary>Operation codes of the invoice history; the callers write most of them as numbers.</summary>
        public enum enumOperazioniInvoices
        {
            ImportazioneFE = 0, ImportazioneFEConfig = 2, ImportazioneFR = 5, ImportazioneFRConfig = 7,
            Validazione = 10, Firma = 20, Ripristino = 30, InvioPEC = 40, InvioFallito = 41, Contabilizzazione = 50,
            NotificaElaborata = 60, NotificaNonGestita = 61, CambioStatoInvio = 70, CambioStatoContab = 80,
            InvioVarHub = 90, InvioGenericHub = 91, EsitoVarHub = 92, EsitoFirma = 100, EsportazioneXml = 101,
            ConservazioneInviata = 111, ConservazioneEsito = 112, AssegnazioneUtente = 120,
            ImportazioneNSO = 130, ImportazioneNSOConfig = 132, AssociazioneNSO = 140, DisassociazioneNSO = 150,
            CambioStatoContabUtente = 160
        }

        private static readonly Dictionary<int, string> Operations = new Dictionary<int, string>
        {
            { 0, "Inserimento fattura emessa" }, { 2, "Inserimento fattura emessa (configurazione)" },
            { 5, "Inserimento fattura ricevuta" }, { 7, "Inserimento fattura ricevuta (configurazione)" },
            { 10, "Validazione XML" }, { 20, "Firma" }, { 30, "Ripristino fattura" }, { 40, "Invio tramite PEC" },
            { 41, "Invio fallito" }, { 50, "Contabilizzazione" }, { 60, "Notifica elaborata" },
            { 61, "Notifica non gestita (fattura già consegnata)" }, { 70, "Cambio stato invio" },
            { 80, "Cambio stato contabilizzazione" }, { 90, "Invio a Var Hub" }, { 91, "Invio a HUB" },
            { 92, "Esito Var Hub" }, { 100, "Esito firma" }, { 101, "Esportazione XML" },
            { 111, "Invio in conservazione" }, { 112, "Esito conservazione" }, { 120, "Assegnazione ad utente" },
            { 130, "Inserimento ordine NSO" }, { 132, "Inserimento ordine NSO (configurazione)" },
            { 140, "Associazione ordine NSO" }, { 150, "Annullamento associazione ordine NSO" },
            { 160, "Cambio stato contabilizzazione (utente)" }
        };

        public static string GetDescrOperation(int operation)
        {
            string text;
            return Operations.TryGetValue(operation, out text) ? text : "Operazione " + operation;
        }

        /// <summary>Files of the folder matching any of the '|'-separated patterns, e.g. "*.p7m|*.xml".</summary>
        public static string[] GetFiles(string path, string searchPatterns, SearchOption option)
        {
            return searchPatterns.Split('|').SelectMany(pattern => Directory.GetFiles(path, pattern, option)).Distinct().ToArray();
        }

        /// <summary>The number written in the given base (2 to 36), digits 0-9 then A-Z.</summary>
        public static string DecimalToArbitrarySystem(long decimalNumber, int radix)
        {
            const string Digits = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ";
            if (radix < 2 || radix > Digits.Length)
                throw new ArgumentException("The radix must be >= 2 and <= " + Digits.Length);
            if (decimalNumber == 0)
                return "0";
            long rest = Math.Abs(decimalNumber);
            string result = "";
            while (rest != 0)
            {
                result = Digits[(int)(rest % radix)] + result;
                rest /= radix;
            }
            return decimalNumber < 0 ? "-" + result : result;
        }

        private static readonly Dictionary<int, string> ReturnCodes = new Dictionary<int, string>
        {
            { 1, "XML validato con avvertimenti" }, { 2, "XML non valido" },
            { 3, "documento inserito, ma il file non è stato cancellato" }, { 4, "documento inserito, ma la copia per l'invio non è riuscita" },
            { -1, "nome file non indicato" }, { -2, "file XML inesistente" }, { -3, "errore di inserimento nella base dati" },
            { -4, "nome file già presente" }, { -5, "partita IVA non presente nell'intestazione" }, { -6, "fattura ricevuta già presente" },
            { -7, "eccezione nella lettura del file" }, { -8, "file vuoto" }, { -9, "errore di lettura del file" },
            { -1100, "parametro XML non leggibile" }, { -1101, "parametro vuoto" }
        };

        /// <summary>
        /// The text of a return code of the storing functions (SetInvoiceToDB, SetNSOorderToDB, ...); the codes
        /// of later internal versions are 100 further from zero (FncRetCodeClass) and read the same.
        /// </summary>
        public static string GetErrorMsgByCode(string function, int code)
        {
            int key = (Math.Abs(code) > 100 && Math.Abs(code) < 1000) ? code - Math.Sign(code) * 100 : code;
            string text;
            return function + " : " + (ReturnCodes.TryGetValue(key, out text) ? text : "errore " + code);
        }
    }
}
