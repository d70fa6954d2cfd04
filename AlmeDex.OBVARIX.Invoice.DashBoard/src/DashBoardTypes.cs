using System;
using System.Windows.Forms;
using AlmeDex.OBVARIX.DashBoard.Common;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>
    /// The host side of the library's events: MainDll.CanFire hands an event (an id, a PARAM string and a window
    /// handle) to the object that the host created, which raises it to the host.
    /// </summary>
    public interface ICanFire
    {
        int FireEvent(int eventId, string parameter, uint hwnd);
    }

    /// <summary>One attachment of an invoice or NSO order, as listed by AttachsFormCtrl.</summary>
    public class CAttachedFiles
    {
        public string fileName = "";
        public string fileDesrc = "";
        public string algoritmoCompressione = "";
        public string tipoFile = "";
        /// <summary>Index into AttachItem's image list, one of the Struct.FileType values.</summary>
        public int fileImgIx;
        /// <summary>The attachment's position among the invoice's attachments.</summary>
        public object Tag;

        /// <summary>The image (Struct.FileType) for a file format or extension, such as PDF or XLSX.</summary>
        public int GetIndexImageFileType(string fileType)
        {
            switch (fileType.Trim().TrimStart('.').ToUpper())
            {
                case "PDF":
                    return Struct.FileType.TYPE_PDF;
                case "DOC": case "DOCX":
                    return Struct.FileType.TYPE_DOC;
                case "TXT": case "RTF":
                    return Struct.FileType.TYPE_RTF;
                case "XLS": case "XLSX": case "CSV":
                    return Struct.FileType.TYPE_XLS;
                case "ODT": case "ODF": case "JPG": case "JPEG": case "PNG": case "GIF": case "BMP": case "TIF": case "TIFF":
                    return Struct.FileType.TYPE_ODF;
                case "ODS": case "ZIP": case "RAR": case "7Z":
                    return Struct.FileType.TYPE_ODS;
                default:
                    return Struct.FileType.TYPE_OTHER;
            }
        }

        /// <summary>Whether the shell would run a file of this name instead of opening it, e.g. "setup.exe".</summary>
        public static bool IsExecutable(string fileName)
        {
            return Array.IndexOf(new[] { ".EXE", ".COM", ".BAT", ".CMD", ".SCR", ".PIF", ".MSI", ".CPL", ".HTA", ".JS", ".JSE", ".VBS", ".VBE",
                ".WSF", ".WSH", ".PS1", ".LNK", ".REG", ".JAR", ".SH" }, System.IO.Path.GetExtension(fileName).ToUpper()) >= 0;
        }
    }

    /// <summary>The host document that an NSO order is linked to (action 170), and the order's end point.</summary>
    public class COrderNSOAssociation
    {
        public string tdocnum = "";
        public string tipoprotoc = "";
        public string numprotoc = "";
        public string dataprotoc = "";
        public string endpointSchema = "";
        public string endpointIPA = "";
    }

    /// <summary>A row of the XML check report.</summary>
    public class CCheckXmlReport
    {
        public string Numfat;
        public string DataFat;
        public string Result;
        public string ChechMsg;
    }

    /// <summary>A row of the signing (or status change) report.</summary>
    public class CSignOutCome
    {
        public string Numfat;
        public string DataFat;
        public bool Signed;
        public string SignError;
    }

    /// <summary>A row of the XML export report.</summary>
    public class CExpotedXml
    {
        public string XmlName;
        public string Numfat;
        public string DataFat;
        public string extType;
        public bool AlreadyExported;
        public bool Signed;
        public string SignError;
    }

    /// <summary>History operation codes (RIGHEXML.OPERAZIONE, written in hex) of the posting link.</summary>
    public enum Operazioni
    {
        CONTABILIZZAZIONE = Utility.enumOperazioniInvoices.Contabilizzazione,
        /// <summary>The link to the accounting entry undone: a change of the posting status.</summary>
        CONTABILIZZAZIONE_REV = Utility.enumOperazioniInvoices.CambioStatoContab
    }

    public static class AssoResources
    {
        /// <summary>
        /// The view stylesheets, as the XSL parameter, ConfigData.DefaultXsl and SelectStyleSheetForm give them
        /// (AssoSoftware, Agenzia delle Entrate, Var Hub, custom), and the two ConfigData.AskTypeXsl values (ask, or
        /// use the configured one).
        /// </summary>
        public enum XSL_TYPE
        {
            XSL_NOTFOUND = -1,
            XSL_ASSOSOFT = 0, XSL_ADE = 1, XSL_VARHUB = 2, XSL_CUSTOM = 3,
            XSL_ASK = 0, XSL_CONFIG = 1
        }
    }

    public partial class MainForm
    {
        /// <summary>The dashboard modes (MenuId) that other parts refer to by name.</summary>
        public enum Menu
        {
            FATTURE_RIC = 4
        }
    }
}

namespace AlmeDex.OBVARIX.Invoice.DashBoard.Struct
{
    /// <summary>The attachment kinds, as indexes into AttachItem's image list (imageDoc).</summary>
    public static class FileType
    {
        public const int TYPE_OTHER = 0;
        public const int TYPE_RTF = 1;
        public const int TYPE_PDF = 2;
        public const int TYPE_DOC = 3;
        public const int TYPE_XLS = 4;
        public const int TYPE_ODF = 5;
        public const int TYPE_ODS = 6;
    }
}
