/*
 * Opens configuration, company-selection and user-management windows through static entry points,
 * each optionally made a child of a caller-supplied native window with user32 SetParent. Two entry
 * points read an XML parameter string shaped as PARAM with KEY1, KEY2, KEY3 and SER children, and
 * store KEY2 in RijndaelAlg.eKey before their form is created. Every entry point calls
 * MainDll.InitOpenFormList before creating its form and then registers the form's handle with
 * MainDll.SetOpenedWindowsForm. ApriDitta alone blocks: it shows a modal dialog, builds a new
 * PARAM XML from the chosen company, passes it to MainDll.LibraryInit, checks the user's
 * credentials and returns 0 or a negative code.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using AlmeDex.OBVARIX.Invoice.DashBoard.StandAlone.Config.Utilities;
using AlmeDex.OBVARIX.Invoice.DashBoard;
using AlmeDex.OBVARIX.Rijndael;
using System.Xml;
using System.Diagnostics;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;

namespace AlmeDex.OBVARIX.Invoice.DashBoard.StandAlone.Config
{
    public class DPStdnAlnCfg
    {

        /// <summary>
        /// The Win32 SetParent call makes hWndChild a child of hWndNewParent, so a form appears
        /// inside a host window whose handle arrives here as an unsigned integer.
        /// </summary>
        [DllImport("user32.dll")]
        public static extern IntPtr SetParent(IntPtr hWndChild, IntPtr hWndNewParent);

        /// <summary>
        /// Opens RibbonPrincipale non-modally and returns 0 straight away, so the form stays open
        /// after the call returns. An empty param1 leaves every key empty, and eKey is then set to
        /// "".
        /// </summary>
        public static int ShowCfgForm(uint parentHandle = 0, String param1 = "")
        {
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] ShowCfgForm - Start, parentHandle: " + parentHandle.ToString());
            string key1 = "";
            string key2 = "";
            string key3 = "";
            string ser = "";
            RibbonPrincipale frmCfg;

            if (!String.IsNullOrEmpty(param1))
            {
                XmlDocument xmldoc = new XmlDocument();
                // A null resolver stops LoadXml from fetching external DTDs or entities. Malformed
                // param1 makes LoadXml throw, and with no catch here the exception reaches the
                // caller.
                xmldoc.XmlResolver = null;
                xmldoc.LoadXml(param1);
                // Missing elements are tolerated: each value stays "" when its node is absent, and
                // found text is trimmed.
                XmlNode node2 = xmldoc.SelectSingleNode("/PARAM/KEY1");
                if (node2 != null)
                    key1 = node2.InnerText.Trim();
                node2 = xmldoc.SelectSingleNode("/PARAM/KEY2");
                if (node2 != null)
                    key2 = node2.InnerText.Trim();
                node2 = xmldoc.SelectSingleNode("/PARAM/KEY3");
                if (node2 != null)
                    key3 = node2.InnerText.Trim();
                node2 = xmldoc.SelectSingleNode("/PARAM/SER");
                if (node2 != null)
                    ser = node2.InnerText.Trim();
            }

            MainDll.InitOpenFormList();
            // Assigned before the form is constructed, so the form and anything it creates already
            // see the KEY2 value.
            RijndaelAlg.eKey = key2;

            frmCfg = new RibbonPrincipale();
            // Zero means there is no host, and any nonzero value re-parents the form. Reading
            // frmCfg.Handle forces the native window to be created, so SetParent has a real window
            // to move.
            if (parentHandle > 0) SetParent(frmCfg.Handle, new IntPtr(parentHandle));
            MainDll.SetOpenedWindowsForm(frmCfg.Handle);
            frmCfg.Show();
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] ShowCfgForm - End, parentHandle: " + parentHandle.ToString());
            return 0;

        }



        /// <summary>
        /// Shows the company-selection dialog modally and, on OK, initialises the library for the
        /// chosen company. It returns -2001 when the dialog is not confirmed and -2002 when
        /// LibraryInit returns 0 but CheckUser rejects the credentials. Otherwise it returns
        /// whatever LibraryInit returns, 0 on success. isConfig is passed as both the second and
        /// third LibraryInit arguments.
        /// </summary>
        public static int ApriDitta(uint parentHandle = 0, String param1 = "", bool isConfig = false)
        {
            int retVal = 0;
            String user = "";
            String pass = "";
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] ApriDitta - Start, parentHandle: " + parentHandle.ToString());
            // Paired with the Unindent before the final trace line, so trace output written while
            // the dialog and LibraryInit run is indented under this call.
            Trace.Indent();
            string key1 = "";
            string key2 = "";
            string key3 = "";
            string ser = "";
            ApriDittaForm dittaform;

            if (!String.IsNullOrEmpty(param1))
            {
                XmlDocument xmldoc = new XmlDocument();
                xmldoc.XmlResolver = null;
                xmldoc.LoadXml(param1);
                XmlNode node2 = xmldoc.SelectSingleNode("/PARAM/KEY1");
                key1 = node2 != null ? node2.InnerText.Trim() : "";
                node2 = xmldoc.SelectSingleNode("/PARAM/KEY2");
                key2 = node2 != null ? node2.InnerText.Trim() : "";
                node2 = xmldoc.SelectSingleNode("/PARAM/KEY3");
                key3 = node2 != null ? node2.InnerText.Trim() : "";
                node2 = xmldoc.SelectSingleNode("/PARAM/SER");
                ser = node2 != null ? node2.InnerText.Trim() : "";
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] ApriDitta - parameters parsed OK (serial: " + ser + ").");
            }
            else
            {
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] ApriDitta - no parameters!");
            }
            MainDll.InitOpenFormList();
            RijndaelAlg.eKey = key2;

            dittaform = new ApriDittaForm();
            if (parentHandle > 0) SetParent(dittaform.Handle, new IntPtr(parentHandle));
            MainDll.SetOpenedWindowsForm(dittaform.Handle);
            // Reading Handle just above created the native window, so re-parenting and
            // registration take effect before the modal loop starts.
            if (dittaform.ShowDialog() == DialogResult.OK)
            {
                ////////////////////////////////// INIZIO CHIAMATA
                String aParam = "<PARAM>";
                aParam += "<CONTYPE>odbc</CONTYPE>";
                aParam += "<STRCOM></STRCOM>";
                // The connection string is XML-escaped because it can hold characters such as & or
                // <. Codice, USER, IDFIS and CODFIS go in as trimmed text, RSOC is wrapped in
                // CDATA, CONTYPE is fixed to odbc, STRCOM and ESER stay empty, and the KEY and SER
                // values are copied unchanged from the input.
                aParam += "<STRDIT>" + System.Security.SecurityElement.Escape(dittaform.results.company.ConnStr.Trim()) + "</STRDIT>";
                aParam += "<CODDIT>" + dittaform.results.company.Codice.Trim() + "</CODDIT>";
                aParam += "<ESER></ESER>";
                aParam += (dittaform.results.user != null ? ("<USER>" + dittaform.results.user.Trim() + "</USER>") : ("<USER></USER>"));
                aParam += (dittaform.results.company.PIVA != null ? ("<IDFIS>" + dittaform.results.company.PIVA.Trim() + "</IDFIS>") : ("<IDFIS></IDFIS>"));
                aParam += (dittaform.results.company.CodFisc != null ? ("<CODFIS>" + dittaform.results.company.CodFisc.Trim() + "</CODFIS>") : ("<CODFIS></CODFIS>"));
                aParam += (dittaform.results.company.RagSoc != null ? ("<FLAGS>SSSSSSSSSNNNSSSS</FLAGS><RSOC><![CDATA[" + dittaform.results.company.RagSoc.Trim() + "]]></RSOC>") : ("<FLAGS>SSSSSSSSSNNNSSSS</FLAGS><RSOC></RSOC>"));
                aParam += "<KEY1>" + key1 + "</KEY1>";
                aParam += "<KEY2>" + key2 + "</KEY2>";
                aParam += "<KEY3>" + key3 + "</KEY3>";
                aParam += "<SER>" + ser + "</SER>";
                aParam += "</PARAM>";
                // The credentials are copied out before the dialog is disposed two lines below,
                // and results is not read after Dispose.
                user = dittaform.results.user.Trim();
                pass = dittaform.results.spppwd.Trim();
                dittaform.Dispose();
                dittaform = null;
                // The assignment inside the condition keeps LibraryInit's result in retVal, and
                // CheckUser runs only when that result is 0.
                if ((retVal = MainDll.LibraryInit(aParam, isConfig, isConfig, true, true, false)) == 0)
                {
                    if (!MainDllUtl.CheckUser(user, pass)) // controllo delle credenziali di sicurezza
                    {
                        retVal = -2002;
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] ApriDitta - CheckUser wrong user/password, retVal = " + retVal.ToString());
                        AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Utente e/o password non corretti. Impossibile procedere!", "Fattura Elettronica Pro");
                    }
                }
                // Logs only LibraryInit failures: -2002 was already logged above, and success (0)
                // writes nothing.
                Trace.WriteLineIf((retVal != 0) && (retVal != -2002), "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] ApriDitta - LibraryInit failed, retVal = " + retVal.ToString());
                ////////////////////////////////// FINE CHIAMATA
            }
            else
            {
                retVal = -2001;
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] ApriDitta - dittaform ShowDialog not ok, retVal = " + retVal.ToString());
            }
            Trace.Unindent();
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] ApriDitta - End, retVal = " + retVal.ToString());
            return retVal;
        }


        /// <summary>
        /// Opens UsersForm non-modally with the same open-form registration and optional
        /// re-parenting as ShowCfgForm, and always returns 0. It takes no XML parameters and leaves
        /// RijndaelAlg.eKey unchanged.
        /// </summary>
        public static int ShowUsersForm(uint parentHandle = 0)
        {
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] ShowUsersForm - Start, parentHandle: " + parentHandle.ToString());

            MainDll.InitOpenFormList();

            UsersForm frm = new UsersForm();

            if (parentHandle > 0) SetParent(frm.Handle, new IntPtr(parentHandle));
            MainDll.SetOpenedWindowsForm(frm.Handle);
            frm.Show();
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] ShowUsersForm - End, parentHandle: " + parentHandle.ToString());

            return 0;

        }
    }
}
