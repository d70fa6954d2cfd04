/*
 * Imports one chosen XML file into the database through MainDll: a received or issued invoice, a
 * notification, an NSO order or NSO order metadata, given by cbXmlType positions 0 to 4. The user
 * first picks the type, which sets the layout; then picks a file with the first button of
 * btXMLName and reads it with the second, which checks the file name and fills the editors from
 * the XML. For invoices each FatturaElettronicaBody becomes one entry in cbNumFatt, whose
 * selection refills the fields from BodyNodes. btOK_Click validates the editors, builds a PARAM
 * XML string from them, calls the matching MainDll function and shows the result. ClearField
 * resets the editors between steps.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using AlmeDex.OBVARIX.DashBoard.Common;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>
    /// Importa manualmente un file XML (fattura, notifica SdI, ordine NSO o metadati ordine NSO)
    /// </summary>
    public partial class ManualImportXmlForm : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// Last type the user confirmed in cbXmlType; -1 until the first choice, so that first
        /// choice is accepted without asking about losing data.
        /// </summary>
        private int oldXmlTypeSelected;
        private CultureInfo cul;
        /// <summary>
        /// FatturaElettronicaBody nodes of the last invoice file read; cbNumFatt position i maps to
        /// BodyNodes[i], and btOK_Click uses its Count to word the removal question.
        /// </summary>
        private XmlNodeList BodyNodes;
        private CSignTools signTools;
        private string CompanyPIVA = "";
        /// <summary>
        /// Form height captured in the Shown handler; the order layouts subtract the optional-data
        /// group's height from it and the invoice layouts restore it.
        /// </summary>
        private int OriginalFormHeight;

        /// <summary>
        /// Costruttore
        /// </summary>
        public ManualImportXmlForm(string companyPIVA, string skinName, string language = "Italiano")
        {
            // Set before InitializeComponent so that the DevExpress controls created there pick up
            // this default font.
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new Font("Tahoma", 8.25f);
            this.InitializeComponent();
            this.oldXmlTypeSelected = -1;
            defaultLookAndFeel1.LookAndFeel.SkinName = skinName;
            // Only "english" (in any case) selects the en culture; "italiano" and every other
            // value fall back to it.
            if (language.ToLower().Equals("italiano"))
                cul = CultureInfo.CreateSpecificCulture("it");
            else if (language.ToLower().Equals("english"))
                cul = CultureInfo.CreateSpecificCulture("en");
            else
                cul = CultureInfo.CreateSpecificCulture("it");
            // Changes the UI culture of the calling thread, not only of this form.
            Thread.CurrentThread.CurrentUICulture = cul;
            signTools = new CSignTools(null);
            CompanyPIVA = companyPIVA;
        }

        /// <summary>
        /// Il primo pulsante permette di cercare un file .xml il cui percorso verrà inserito nel campo,
        /// il secondo legge il file indicato e ne riporta i dati nella maschera
        /// </summary>
        private void btXMLName_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            // The handler is wired only to btXMLName, so the sender is that ButtonEdit and its
            // Text holds the file path.
            DevExpress.XtraEditors.ButtonEdit _sender = (sender as DevExpress.XtraEditors.ButtonEdit);
            // Button 0 browses for a file; button 1 validates and reads the file whose path is in
            // the editor.
            if (e.Button.Index == 0)
            {
                // Clears all fields and disables them, so data read from a previous file can't
                // stay mixed with a new one.
                ClearField();
                // Reset wipes the dialog's settings, so every option is set again here on each
                // browse; the filter here also accepts signed .p7m files.
                this.xtraOpenFileDialog1.Reset();
                this.xtraOpenFileDialog1.UseParentFormIcon = true;
                this.xtraOpenFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                this.xtraOpenFileDialog1.FileName = "";
                this.xtraOpenFileDialog1.Filter = "File XML-P7M|*.xml;*.p7m|Tutti i file|*.*";
                this.xtraOpenFileDialog1.FilterIndex = 1;
                this.xtraOpenFileDialog1.AddExtension = true;
                this.xtraOpenFileDialog1.AllowDragDrop = true;
                this.xtraOpenFileDialog1.CheckFileExists = true;
                this.xtraOpenFileDialog1.CheckPathExists = true;
                this.xtraOpenFileDialog1.Multiselect = false;
                this.xtraOpenFileDialog1.ValidateNames = true;
                // Starts the dialog on the current path only when it names an existing file;
                // otherwise the dialog opens in the user's documents folder.
                if (!string.IsNullOrEmpty(_sender.Text))
                    if (File.Exists(_sender.Text))
                        this.xtraOpenFileDialog1.FileName = _sender.Text;
                if (this.xtraOpenFileDialog1.ShowDialog() == DialogResult.OK)
                {
                    _sender.Text = this.xtraOpenFileDialog1.FileName;
                    
                }
            }
            else if (e.Button.Index == 1)
            {
                // An empty path stops here, before any length or existence check.
                if (string.IsNullOrEmpty(_sender.Text))
                {
                    AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Nome file non impostato.", "Fattura Elettronica Pro");
                    return;
                }
                // Length is measured on the file name without folder or extension: notifications
                // and metadata may use up to 64 characters, every other type up to 32. For example
                // "ABC_123.xml" counts as 7.
                if (cbXmlType.SelectedIndex == 2 || cbXmlType.SelectedIndex == 4)
                {
                    if (Path.GetFileNameWithoutExtension(_sender.Text).Length > 64)
                    {
                        AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Il nome file della notifica che è stato indicato è troppo lungo (lunghezza massima 64 caratteri).", "Fattura Elettronica Pro");
                        return;
                    }
                }
                else if (Path.GetFileNameWithoutExtension(_sender.Text).Length > 32)
                {
                    // An overlong order name gets its own message; invoices get the generic one
                    // below.
                    if (cbXmlType.SelectedIndex == 3)
                    {
                        AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Il nome file dell'ordine NSO indicato è troppo lungo (lunghezza massima 32 caratteri).", "Fattura Elettronica Pro");
                        return;
                    }
                    AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Il nome file della fattura che è indicato è troppo lungo (lunghezza massima 32 caratteri).", "Fattura Elettronica Pro");
                    return;
                }

                if (File.Exists(_sender.Text))
                {
                    // For a notification the type code is the third '_'-separated part of the
                    // name: "A_B_C.xml" yields "C", which must be a key of
                    // InvoiceStatus.Notifications.
                    if (cbXmlType.SelectedIndex == 2)
                    {
                        string[] nameSplit = Path.GetFileNameWithoutExtension(_sender.Text).Split('_');
                        string tipoNotifica = "";
                        try
                        {
                            // A name with fewer than three parts throws IndexOutOfRange here; the
                            // catch turns it into an empty code, reported by the else branch
                            // below.
                            tipoNotifica = nameSplit[2].ToUpper().Trim();
                        }
                        catch (Exception ex)
                        {
                            tipoNotifica = "";
                        }
                        if (!string.IsNullOrEmpty(tipoNotifica))
                        {
                            AlmeDex.OBVARIX.DashBoard.Common.InvoiceStatus.NotificationItem notifica;
                            if (!InvoiceStatus.Notifications.TryGetValue(tipoNotifica, out notifica))
                            {
                                AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Il tipo di notifica (" + tipoNotifica + ") indicato nel nome file non corrisponde a nessuno dei codici tipo previsti dallo standard della fattura elettronica.", "Fattura Elettronica Pro");
                                return;
                            }
                        }
                        else
                        {
                            AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Il nome file della notifica deve necessariamente contenere il tipo di notifica." + Environment.NewLine + "Es. XX...XX_XXXXX_<tipo notifica>.xml o XX...XX_XXXXX_<tipo notifica>_XXX.xml", "Fattura Elettronica Pro");
                            return;
                        }
                    }
                    // For order metadata the fourth '_'-separated part must be "OT" in any case:
                    // "A_B_C_OT.xml" passes, while "A_B_C.xml" has no fourth part and is rejected.
                    if (cbXmlType.SelectedIndex == 4)
                    {
                        string[] nameSplit = Path.GetFileNameWithoutExtension(_sender.Text).Split('_');
                        string tipoNotifica = "";
                        try
                        {
                            tipoNotifica = nameSplit[3].ToUpper().Trim();
                        }
                        catch (Exception ex)
                        {
                            tipoNotifica = "";
                        }
                        if (!string.IsNullOrEmpty(tipoNotifica))
                        {
                            if (!tipoNotifica.ToUpper().Equals("OT"))
                            {
                                AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Il tipo di notifica (" + tipoNotifica + ") indicato nel nome file non corrisponde al codice previsto dallo standard ordini NSO.", "Fattura Elettronica Pro");
                                return;
                            }
                        }
                        else
                        {
                            AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Il nome file dei metadati deve necessariamente contenere il tipo di notifica. Nome file non corretto.", "Fattura Elettronica Pro");
                            return;
                        }
                    }

                    // NSO orders are read directly here and the handler returns, so they skip the
                    // signature handling and invoice-body logic further down.
                    if (cbXmlType.SelectedIndex == 3)
                    {
                        MemoryStream memStream = new MemoryStream(File.ReadAllBytes(_sender.Text));
                        XmlReaderClass xmlClass = new XmlReaderClass();
                        // OpenFile returns 0 on success; any other value stops the read with an
                        // error message.
                        if (xmlClass.OpenFile(memStream) != 0)
                        {
                            memStream.Close();
                            memStream.Dispose();
                            AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Impossibile leggere il file XML selezionato", "Fattura Elettronica Pro");
                            return;
                        }
                        object _val = null;
                        int iBody = 1;
                        XmlNode node = null;
                        // local-name() makes the paths match whatever namespace the document uses;
                        // an Order wrapped in a StandardBusinessDocument is tried first, then an
                        // Order at the root.
                        XmlNodeList body = xmlClass.GetNodesValue(@"/*[local-name() = 'StandardBusinessDocument']/*[local-name() = 'Order']");
                        if (body.Count == 0)
                            body = xmlClass.GetNodesValue("/*[local-name() = 'Order']");
                        if (body.Count == 0)
                        {
                            AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Errore lettura corpo ordine", "Fattura Elettronica Pro");
                            return;
                        }
                        // iBody is fixed at 1, so only the first Order node found is read.
                        edInvioceNum.Text = ((node = body[iBody - 1].SelectSingleNode("*[local-name() = 'ID']")) != null ? node.InnerText.Trim() : "");
                        // Buyer identifier is built from the EndpointID schemeID, the EndpointID
                        // and the tax CompanyID, each followed by '_' only when present: parts S,
                        // E and C give "S_E_C_"; with the schemeID missing it becomes "E_C_".
                        edFiscalId.Text = (node = body[iBody - 1].SelectSingleNode("*[local-name() = 'BuyerCustomerParty']/*[local-name() = 'Party']/*[local-name() = 'EndpointID']/@schemeID")) != null ? node.InnerText.Trim() + "_" : "";
                        edFiscalId.Text += (node = body[iBody - 1].SelectSingleNode("*[local-name() = 'BuyerCustomerParty']/*[local-name() = 'Party']/*[local-name() = 'EndpointID']")) != null ? node.InnerText.Trim() + "_" : "";
                        edFiscalId.Text += (node = body[iBody - 1].SelectSingleNode("*[local-name() = 'BuyerCustomerParty']/*[local-name() = 'Party']/*[local-name() = 'PartyTaxScheme']/*[local-name() = 'CompanyID']")) != null ? node.InnerText.Trim() + "_" : "";
                        _val = (node = body[iBody - 1].SelectSingleNode("*[local-name() = 'IssueDate']")) != null ? node.InnerText.Trim() : "";
                        // Dashes are stripped so a yyyy-MM-dd issue date parses as yyyyMMdd; the
                        // editor then gets a dd/MM/yyyy string, which is why btOK_Click parses the
                        // text of edInvoiceDate for orders instead of casting its EditValue.
                        edInvoiceDate.EditValue = string.IsNullOrEmpty(_val.ToString().Trim()) ? "" : DateTime.ParseExact(_val.ToString().Trim().Replace("-", ""), "yyyyMMdd", null).ToString("dd/MM/yyyy");
                        edReceivedDate.Enabled = true;
                        _val = (node = body[iBody - 1].SelectSingleNode("*[local-name() = 'ProfileID']")) != null ? node.InnerText.Trim() : "";
                        if (_val != null && !string.IsNullOrEmpty(_val.ToString()))
                        {
                            // The document type is the second-to-last ':'-separated part of
                            // ProfileID: "a:b:c" gives "b".
                            string[] tmp = _val.ToString().Trim().Split(':');
                            edDocType.Text = tmp[tmp.Length - 2];
                        }
                        else
                        {
                            edDocType.Text = "";
                        }
                        return;
                    }
                    // Order metadata is not parsed: the fields are only enabled so the user can
                    // type them.
                    if (cbXmlType.SelectedIndex == 4)
                    {
                        edInvioceNum.Enabled = true;
                        edInvoiceDate.Enabled = true;
                        edDocType.Enabled = false;
                        edFiscalId.Enabled = true;
                        edReceivedDate.Enabled = true;
                        return;
                    }

                    byte[] bufferXml = new byte[0];
                    string _xmlContent = "";
                    string encoding = "";
                    // A .p7m is unwrapped by CSignTools.GetXmlContent, which returns 0 on success;
                    // the text is then encoded back with the encoding it reports, UTF-8 when none
                    // is reported, so the bytes agree with the XML declaration.
                    if (Path.GetExtension(_sender.Text).ToLower().Equals(".p7m"))
                    {
                        if (CSignTools.GetXmlContent(_sender.Text, out _xmlContent, out encoding) == 0)
                        {
                            if (!string.IsNullOrEmpty(encoding) && !encoding.Equals("UTF-8"))
                                bufferXml = Encoding.GetEncoding(encoding).GetBytes(_xmlContent);
                            else
                                bufferXml = Encoding.UTF8.GetBytes(_xmlContent);
                        }
                        else
                        {
                            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btXMLName_ButtonClick - Reperimento xml content fallito. (RetVal = -2).");
                            AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Errore lettura file con firma xAdes.", "Fattura Elettronica Pro");
                            return;
                        }
                    }
                    else
                    {
                        // Plain XML files are read as bytes, with the detected encoding returned
                        // through the out parameter.
                        bufferXml = CSignTools.GetXmlFileByteByEncoding(_sender.Text, out encoding);
                    }

                    MemoryStream stream = new MemoryStream(bufferXml);
                    stream.Seek(0, SeekOrigin.Begin);

                    XmlReaderClass xmlClssSigned = new XmlReaderClass();
                    if (xmlClssSigned.OpenFile(stream) != 0)
                    {
                        stream.Close();
                        stream.Dispose();
                        AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Impossibile leggere il file XML selezionato : " + xmlClssSigned.LastErrorMsg, "Fattura Elettronica Pro");
                        return;
                    }
                    // Enabled for manual entry; for invoices they are disabled again below,
                    // because the values come from the chosen body.
                    edInvioceNum.Enabled = true;
                    edInvoiceDate.Enabled = true;
                    edDocType.Enabled = true;

                    // Going through -1 first makes the later assignment of 0 raise
                    // SelectedIndexChanged even when 0 was already selected, so the fields are
                    // refilled from the new file's first body.
                    cbNumFatt.SelectedIndex = -1;
                    if (cbXmlType.SelectedIndex == 0 || cbXmlType.SelectedIndex == 1)
                    {
                        cbNumFatt.Enabled = true;
                        // One entry per invoice body, numbered from 1: a file with three bodies
                        // offers 1, 2 and 3, mapping to BodyNodes[0..2].
                        BodyNodes = xmlClssSigned.GetNodesValue("FatturaElettronicaBody");
                        cbNumFatt.Properties.Items.Clear();
                        for (int i = 1; i <= BodyNodes.Count; i++)
                            cbNumFatt.Properties.Items.Add(i);
                        // The body selector stays disabled when the file holds a single invoice.
                        cbNumFatt.Enabled = (cbNumFatt.Properties.Items.Count > 1);
                        // This raises cbNumFatt_SelectedIndexChanged, which fills number, date and
                        // type from the first body and enables the optional fields.
                        cbNumFatt.SelectedIndex = 0;

                        edInvioceNum.Enabled = false;
                        edInvoiceDate.Enabled = false;
                        edDocType.Enabled = false;
                    }
                    else
                    {
                        cbNumFatt.Enabled = false;
                    }
                    if(cbXmlType.SelectedIndex == 1)
                        edFiscalId.Enabled = false;
                    else
                    {
                        // The received date can be entered for every type except issued invoices.
                        edReceivedDate.Enabled = true;
                    }
                    // Decides the final enabled state of the fiscal id: editable only for
                    // notifications; for invoices it is filled from the supplier block below.
                    edFiscalId.Enabled = (cbXmlType.SelectedIndex == 2);
                    if ((cbXmlType.SelectedIndex == 0 || cbXmlType.SelectedIndex == 1))
                    {
                        try
                        {
                            // When FormatoTrasmissione starts with "FSM" the supplier id is read
                            // directly under CedentePrestatore/IdFiscaleIVA; otherwise under
                            // DatiAnagrafici. Any failure along the way, including a missing node,
                            // leaves the field empty.
                            if (xmlClssSigned.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/FormatoTrasmissione").ToString().Trim().ToUpper().StartsWith("FSM"))
                                edFiscalId.Text = xmlClssSigned.GetNodeValue("FatturaElettronicaHeader/CedentePrestatore/IdFiscaleIVA/IdCodice").ToString().Trim();
                            else
                                edFiscalId.Text = xmlClssSigned.GetNodeValue("FatturaElettronicaHeader/CedentePrestatore/DatiAnagrafici/IdFiscaleIVA/IdCodice").ToString().Trim();
                        }
                        catch (Exception ex)
                        {
                            edFiscalId.Text = "";
                        }
                    }
                    stream.Close();
                    stream.Dispose();

                    // For issued invoices the supplier id read above is compared with the
                    // company's VAT number; if they differ and the user answers No, the form is
                    // cleared.
                    if (cbXmlType.SelectedIndex == 1 && !CompanyPIVA.Equals(edFiscalId.Text) && WinControls.WinControl.DPAskMessage("Il documento letto non risulta essere relativo all'azienda su sui si effettua l'importazione. Procedere ugualmente?", "Fattura Elettronica Pro") == DialogResult.No)
                    {
                        ClearField();
                        return;
                    }
                }
                else
                {
                    // Reached only when the path passed the name checks but no file exists at it.
                    AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Il file XML indicato non esiste o non è raggiungibile.", "Fattura Elettronica Pro");
                    return;
                }
            }
        }

        private void ManualImportXmlForm_Shown(object sender, EventArgs e)
        {
            // File-system autocomplete is set here on the inner text box, once the form is shown.
            btXMLName.MaskBox.AutoCompleteSource = AutoCompleteSource.FileSystem;
            btXMLName.MaskBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend;

            // Captured at first display, before any layout change; the order layouts subtract from
            // this value.
            OriginalFormHeight = this.Height;
        }

        private void cbXmlType_SelectedIndexChanged(object sender, EventArgs e)
        {
            // SelectedIndex -1 happens only when nothing is chosen and is ignored.
            if (cbXmlType.SelectedIndex >= 0)
            {
                if (oldXmlTypeSelected != -1)
                {
                    // Changing to a different type asks for confirmation, since fields read under
                    // the old type would be cleared.
                    if (cbXmlType.SelectedIndex != oldXmlTypeSelected)
                    {
                        if (WinControls.WinControl.DPAskMessage("E' stato modificato il tipo di Xml da importare. Procedendo con l'operazione eventuali dati impostati andranno persi. Continuare?", "Fattura Elettronica Pro") == DialogResult.Yes)
                        {
                            ClearField();
                            oldXmlTypeSelected = cbXmlType.SelectedIndex;
                        }
                        else
                            cbXmlType.SelectedIndex = oldXmlTypeSelected;
                    }
                }
                else
                {
                    oldXmlTypeSelected = cbXmlType.SelectedIndex;
                }

                btXMLName.Enabled = true;
                // Orders and order metadata move the customer id into the hidden body selector's
                // row, widen it to the file editor's width and hide the optional group. With the
                // designer group height of 182, a form of height H shrinks to H - 182.
                if (cbXmlType.SelectedIndex == 3 || cbXmlType.SelectedIndex == 4)
                {
                    lFiscalID.Location = new Point(labelControl2.Left, labelControl2.Top);
                    lFiscalID.Text = "Identific. cliente";
                    edFiscalId.Location = new Point(cbNumFatt.Left, cbNumFatt.Top);
                    edFiscalId.Width = btXMLName.Width;
                    edFiscalId.Properties.MaxLength = 32;

                    lInvoiceName.Text = "Numero ordine";
                    lInvoiceDate.Text = "Data ordine";

                    labelControl2.Visible = false;
                    cbNumFatt.Visible = false;
                    groupDatiFacoltativi.Visible = false;
                    this.Height = OriginalFormHeight - groupDatiFacoltativi.Height;
                }
                else
                {
                    // Invoice and notification layouts put the VAT number back beside the body
                    // selector and restore the original height.
                    lFiscalID.Location = new Point(lInvoiceDate.Left, labelControl2.Top);
                    lFiscalID.Text = "Partita IVA";
                    edFiscalId.Location = new Point(edInvoiceDate.Left, cbNumFatt.Top);
                    edFiscalId.Width = cbNumFatt.Width;
                    edFiscalId.Properties.MaxLength = 20;

                    lInvoiceName.Text = "Numero fattura";
                    lInvoiceDate.Text = "Data fattura";

                    labelControl2.Visible = true;
                    cbNumFatt.Visible = true;
                    groupDatiFacoltativi.Visible = true;
                    this.Height = OriginalFormHeight;
                }
            }
        }

        private void btOK_Click(object sender, EventArgs e)
        {
            // Holds the name of only the first missing field; each later group of checks runs only
            // while it is still empty.
            string errorFields = "";
            // Received invoices and NSO orders require a received date.
            if (cbXmlType.SelectedIndex == 0 || cbXmlType.SelectedIndex == 3)
            {
                if (string.IsNullOrEmpty(edReceivedDate.Text))
                {
                    errorFields = "data ricezione";
                }
            }
            if (cbXmlType.SelectedIndex == 2 || cbXmlType.SelectedIndex == 4)
            {
                // Notifications whose document type is TD16, TD17, TD18 or TD19 don't need a
                // fiscal id; every other notification, and all order metadata, do.
                if ((edDocType.Text.Trim().ToUpper().Equals("TD17") || edDocType.Text.Trim().ToUpper().Equals("TD18") || edDocType.Text.Trim().ToUpper().Equals("TD19") || edDocType.Text.Trim().ToUpper().Equals("TD16")) && cbXmlType.SelectedIndex == 2) { }
                else
                if (string.IsNullOrEmpty(edFiscalId.Text))
                {
                    errorFields = cbXmlType.SelectedIndex == 4 ? "codice cliente" : "partita IVA";
                }
            }
            if (string.IsNullOrEmpty(errorFields))
            {
                // Invoices and orders require number, date and document type, checked in that
                // order.
                if (cbXmlType.SelectedIndex == 0 || cbXmlType.SelectedIndex == 1 || cbXmlType.SelectedIndex == 3)
                {
                    if (string.IsNullOrEmpty(edInvioceNum.Text))
                    {
                        errorFields = cbXmlType.SelectedIndex == 3 ? "numero ordine" : "numero fattura";
                    }
                    else if (string.IsNullOrEmpty(edInvoiceDate.Text))
                    {
                        errorFields = cbXmlType.SelectedIndex == 3 ? "data ordine" : "data fattura";
                    }
                    else if (string.IsNullOrEmpty(edDocType.Text))
                    {
                        errorFields = "tipo documento";
                    }
                }
            }
            if (!string.IsNullOrEmpty(errorFields))
            {
                WinControls.WinControl.DPErrorMessage("Parametro '" + errorFields + "' non impostato o non valido. Impossibile procedere.", "Fattura Elettronica Pro");
                return;
            }
            string _message = "";
            {
                // A multi-body invoice file asks whether to remove the file after this body is
                // inserted; every other case uses the single-document question.
                if (cbXmlType.SelectedIndex == 0 || cbXmlType.SelectedIndex == 1)
                    _message = (BodyNodes.Count > 1 ? "Il file XML descrive più di una fattura. Rimuovere il file al termine dell'inserimento di questa fattura?" : "Al termine dell'operazione, in caso di successo, il file XML può essere rimosso?");
                else if (cbXmlType.SelectedIndex == 2 || cbXmlType.SelectedIndex == 3 || cbXmlType.SelectedIndex == 4)
                    _message = "Al termine dell'operazione, in caso di successo, il file XML può essere rimosso?";
            }
            // The answer is passed to SetInvoiceToDB or SetNSOorderToDB, used for the companion
            // files, and used below to delete a notification file.
            bool _remove = WinControls.WinControl.DPAskMessage(_message, "Fattura Elettronica Pro") == DialogResult.Yes;

            int retVal = 0;
            // Name of the MainDll call made, so Utility.GetErrorMsgByCode can translate that
            // call's own return codes.
            string _func = "SetInvoiceToDB";
            if (cbXmlType.SelectedIndex == 0 || cbXmlType.SelectedIndex == 1)
            {                
                string status = "00000000";
                
                // Received invoices get one of two status codes chosen by the "Da contabilizzare"
                // checkbox; issued invoices keep the all-zero default.
                if (cbXmlType.SelectedIndex == 0) // CODICI per le fatture in ENTRATA (NEW)
                {
                    if (cbContabSN.Checked)    //da contabilizzare
                        status = "00030000";    //<cod 2> da contabilizzare
                    else
                        status = "00020000";    //<cod 2> esclusa contabilizzazione
                }

                // Received date as yyyyMMdd, or empty when the editor is blank; the invoice date
                // is a DateTime set from the body, so it is cast directly.
                string _Date = !string.IsNullOrEmpty(edReceivedDate.Text) ? ((DateTime)edReceivedDate.EditValue).ToString("yyyyMMdd") : "";
                // File path and invoice number are wrapped in CDATA; the other values are inserted
                // as typed, within the editors' MaxLength limits.
                string xml_import = @"<PARAM>" +
                    @"<FILE><![CDATA[" + btXMLName.Text + "]]></FILE>" +
                    @"<TNUM>" + edTesDocumNum.Text + "</TNUM>" +
                    @"<NUM>" + edMovCoNum.Text + "</NUM>";
                // TIPO is A with an empty register for received invoices, V with the register from
                // edRegIva for issued ones.
                if (cbXmlType.SelectedIndex == 0)
                {
                    xml_import += @"<REG></REG>" +
                    @"<TIPO>A</TIPO>";
                }
                else if (cbXmlType.SelectedIndex == 1)
                {
                    xml_import += @"<REG>" + edRegIva.Text + "</REG>" +
                    @"<TIPO>V</TIPO>";
                }
                xml_import += @"<STATUS>" + status + "</STATUS>" +
                    @"<DTRIC>" + _Date + "</DTRIC>" +
                    @"<INUM><![CDATA[" + edInvioceNum.Text + "]]></INUM>" +
                    @"<IDATE>" + ((DateTime)edInvoiceDate.EditValue).ToString("yyyyMMdd") + "</IDATE>" +
                @"<ITYPE>" + edDocType.Text + "</ITYPE>" +
                @"<IDHUB>" + edIdHUB.Text + "</IDHUB>" +
                    @"<POSXML>" + cbNumFatt.EditValue.ToString().Trim() + "</POSXML>" +
                @"<CFGSET>S</CFGSET>" +
            @"</PARAM>";
                _func = "SetInvoiceToDB";
                retVal = MainDll.SetInvoiceToDB(xml_import, _remove);

                // After a received invoice is inserted, a companion file named like the invoice
                // plus "_MT_001.xml" in the same folder is loaded as a notification: "F1.xml"
                // leads to "F1_MT_001.xml".
                if (retVal == 0 && cbXmlType.SelectedIndex == 0 &&
                    File.Exists(Path.GetDirectoryName(btXMLName.Text) + "\\" + Path.GetFileNameWithoutExtension(btXMLName.Text) + "_MT_001.xml"))
                {
                    xml_import = @"<PARAM><DATE>" + _Date + "</DATE>" +
                        @"<FILE><![CDATA[" + Path.GetDirectoryName(btXMLName.Text) + "\\" + Path.GetFileNameWithoutExtension(btXMLName.Text) + "_MT_001.xml]]></FILE>" +
                        @"<INUM><![CDATA[" + edInvioceNum.Text + "]]></INUM>" +
                        @"<IDATE>" + ((DateTime)edInvoiceDate.EditValue).ToString("yyyyMMdd") + "</IDATE>" +
                    @"<ITYPE>" + edDocType.Text + "</ITYPE>" +
                    @"<IFISID>" + edFiscalId.Text + "</IFISID>" +
                        @"<CFGSET>S</CFGSET>" +
                    @"</PARAM>";
                    // The companion's result is shown on its own; retVal keeps the invoice's result
                    // for the message shown below.
                    int retNotif = MainDll.InsertNotificationToDB(xml_import);
                    // Negative codes are shown as errors, positive ones as messages; zero shows
                    // nothing.
                    if (retNotif < 0)
                        WinControls.WinControl.DPErrorMessage(Utility.GetErrorMsgByCode("InsertNotificationToDB", retNotif), "Fattura Elettronica Pro");
                    else if (retNotif > 0)
                        WinControls.WinControl.DPMessage(Utility.GetErrorMsgByCode("InsertNotificationToDB", retNotif), "Fattura Elettronica Pro");
                    // The companion is deleted whenever the user agreed to removal; a failed
                    // delete only shows the exception message.
                    if (_remove)
                    {
                        try
                        {
                            File.Delete(Path.GetDirectoryName(btXMLName.Text) + "\\" + Path.GetFileNameWithoutExtension(btXMLName.Text) + "_MT_001.xml");
                        }
                        catch (Exception ex) {
                            AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Impossibile cancellare il file. Eccezione: " + ex.Message, "Fattura Elettronica Pro");
                        }
                    }
                }
            }
            else if (cbXmlType.SelectedIndex == 3)
            {
                // Orders are always sent with the all-zero status.
                string status = "00000000";
                string _Date = !string.IsNullOrEmpty(edReceivedDate.Text) ? ((DateTime)edReceivedDate.EditValue).ToString("yyyyMMdd") : "";
                string xml_import = @"<PARAM>" +
                    @"<FILE><![CDATA[" + btXMLName.Text + "]]></FILE>" +
                    @"<STATUS>" + status + "</STATUS>" +
                    @"<INUM><![CDATA[" + edInvioceNum.Text + "]]></INUM>" +
                    @"<IDATE>" + DateTime.ParseExact(edInvoiceDate.Text, "dd/MM/yyyy", null).ToString("yyyyMMdd") + "</IDATE>" +
                    @"<DTRIC>" + _Date + "</DTRIC>" +
                    @"<ITYPE></ITYPE>" +
                    @"<IDHUB></IDHUB>" +
                    @"<PROTHUB></PROTHUB>" +
                @"</PARAM>";
                _func = "SetNSOorderToDB";
                retVal = MainDll.SetNSOorderToDB(xml_import, _remove);

                // After a successful order insert, a companion "_OT_001.xml" file beside it is
                // loaded as NSO metadata with the same order number, date and customer id.
                if (retVal == 0 &&
                    File.Exists(Path.GetDirectoryName(btXMLName.Text) + "\\" + Path.GetFileNameWithoutExtension(btXMLName.Text) + "_OT_001.xml"))
                {
                    xml_import = @"<PARAM><DATE>" + _Date + "</DATE>" +
                        @"<FILE><![CDATA[" + Path.GetDirectoryName(btXMLName.Text) + "\\" + Path.GetFileNameWithoutExtension(btXMLName.Text) + "_OT_001.xml]]></FILE>" +
                        @"<INUM><![CDATA[" + edInvioceNum.Text + "]]></INUM>" +
                        @"<IDATE>" + DateTime.ParseExact(edInvoiceDate.Text, "dd/MM/yyyy", null).ToString("yyyyMMdd") + "</IDATE>" +
                    @"<ITYPE></ITYPE>" +
                    @"<IIDHUB></IIDHUB>" +
                    @"<IFISID>" + edFiscalId.Text + "</IFISID>" +
                        @"<CFGSET>S</CFGSET>" +
                    @"</PARAM>";
                    int retMeta = MainDll.InsertNSOmetadataToDB(xml_import);
                    if (retMeta < 0)
                        WinControls.WinControl.DPErrorMessage(Utility.GetErrorMsgByCode("InsertNSOmetadataToDB", retMeta), "Fattura Elettronica Pro");
                    else if (retMeta > 0)
                        WinControls.WinControl.DPMessage(Utility.GetErrorMsgByCode("InsertNSOmetadataToDB", retMeta), "Fattura Elettronica Pro");
                    // The metadata companion is deleted only if its own insert returned 0 and the
                    // user agreed to removal.
                    if (retMeta == 0 && _remove)
                    {
                        try
                        {
                            File.Delete(Path.GetDirectoryName(btXMLName.Text) + "\\" + Path.GetFileNameWithoutExtension(btXMLName.Text) + "_OT_001.xml");
                        }
                        catch (Exception ex)
                        {
                            AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Impossibile cancellare il file. Eccezione: " + ex.Message, "Fattura Elettronica Pro");
                        }
                    }
                }
            }
            else if (cbXmlType.SelectedIndex == 4)
            {
                string _Date = !string.IsNullOrEmpty(edReceivedDate.Text) ? ((DateTime)edReceivedDate.EditValue).ToString("yyyyMMdd") : "";
                string xml_import = @"<PARAM>" +
                @"<DATE>" + _Date + "</DATE>" +
                    @"<FILE><![CDATA[" + btXMLName.Text + "]]></FILE>" +
                @"<INUM><![CDATA[" + edInvioceNum.Text + "]]></INUM>" +
            @"<IDATE>";
                // The metadata date is optional; when blank, IDATE is sent empty.
                if (string.IsNullOrEmpty(edInvoiceDate.Text))
                    xml_import += "";
                else
                    xml_import += DateTime.ParseExact(edInvoiceDate.Text, "dd/MM/yyyy", null).ToString("yyyyMMdd");
                xml_import += @"</IDATE>" +
                    @"<ITYPE></ITYPE>" +
                    @"<IIDHUB></IIDHUB>" +
                @"<IFISID>" + edFiscalId.Text + "</IFISID>" +
                @"<CFGSET>S</CFGSET>" +
            @"</PARAM>";
                _func = "InsertNSOmetadataToDB";
                retVal = MainDll.InsertNSOmetadataToDB(xml_import);
            }
            else
            {
                // Both dates are optional for notifications and are sent empty when blank.
                string _Date = !string.IsNullOrEmpty(edReceivedDate.Text) ? ((DateTime)edReceivedDate.EditValue).ToString("yyyyMMdd") : "";
                string _InvoiceDate = !string.IsNullOrEmpty(edInvoiceDate.Text) ? ((DateTime)edInvoiceDate.EditValue).ToString("yyyyMMdd") : "";
                string xml_import = @"<PARAM>" +
                    @"<DATE>" + _Date + "</DATE>" +
                        @"<FILE><![CDATA[" + btXMLName.Text + "]]></FILE>" +
                        @"<INUM><![CDATA[" + edInvioceNum.Text + "]]></INUM>" +
                        @"<IDATE>" + _InvoiceDate + "</IDATE>" +
                    @"<ITYPE>" + edDocType.Text + "</ITYPE>" +
                    @"<IFISID>" + edFiscalId.Text + "</IFISID>" +
                        @"<CFGSET>S</CFGSET>" +
                    @"</PARAM>";
                _func = "InsertNotificationToDB";
                retVal = MainDll.InsertNotificationToDB(xml_import);
            }
            // Zero means success; a negative value is an error and a positive one a notice, both
            // translated for the call named in _func.
            if (retVal == 0)
            {
                WinControls.WinControl.DPMessage("Documento correttamente inserito", "Fattura Elettronica Pro");
                // The form deletes the main file itself only for notifications; for invoices and
                // orders the removal flag was handed to the MainDll call.
                if (cbXmlType.SelectedIndex == 2 && _remove)
                {
                    try
                    {
                        File.Delete(btXMLName.Text);
                    }
                    catch (Exception ex) {
                        AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage("Impossibile cancellare il file. Eccezione: " + ex.Message, "Fattura Elettronica Pro");
                    }
                }
            }
            else if (retVal < 0)
            {
                WinControls.WinControl.DPErrorMessage(Utility.GetErrorMsgByCode(_func, retVal), "Fattura Elettronica Pro");
            }
            else
            {
                WinControls.WinControl.DPMessage(Utility.GetErrorMsgByCode(_func, retVal), "Fattura Elettronica Pro");
            }
            // Runs on every outcome, so after an error the file must be chosen and read again.
            ClearField();
        }

        /// <summary>
        /// With complete false the file path and the enabled states are kept and only the values
        /// are reset; cbNumFatt uses this when switching bodies. The checkbox always returns to
        /// checked.
        /// </summary>
        private void ClearField(bool complete = true)
        {
            if (complete)
                btXMLName.Text = "";
            edInvioceNum.Text = edInvoiceDate.Text = edDocType.Text = edFiscalId.Text = "";
            edReceivedDate.Text = edIdHUB.Text = edTesDocumNum.Text = edMovCoNum.Text = "";
            edRegIva.Text = "";
            cbContabSN.Checked = true;

            if (complete)
            {
                edInvioceNum.Enabled = edInvoiceDate.Enabled = edDocType.Enabled = edFiscalId.Enabled = false;
                edReceivedDate.Enabled = edIdHUB.Enabled = edTesDocumNum.Enabled = edMovCoNum.Enabled = false;
                edRegIva.Enabled = cbContabSN.Enabled = cbNumFatt.Enabled = false;
            }
        }

        private void btCancel_Click(object sender, EventArgs e)
        {
            // The form closes only when the user confirms.
            if(WinControls.WinControl.DPAskMessage("Funzione annullata dall'utente. Proseguendo con l'operazione i dati impostati andranno persi. Continuare?", "Fattura Elettronica Pro") == DialogResult.Yes)
                this.Close();
        }

        private void ManualImportXmlForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Passes this window's handle to MainDll when the form closes.
            MainDll.CloseWindowsForm(this.Handle);
        }

        private void cbNumFatt_SelectedIndexChanged(object sender, EventArgs e)
        {
            // -1 is ignored; it is set briefly while the body list is rebuilt.
            if (cbNumFatt.SelectedIndex >= 0)
            {
                // Clears values from the previous body but keeps the path and enabled states.
                ClearField(false);
                edInvioceNum.Text = BodyNodes[cbNumFatt.SelectedIndex].SelectSingleNode("DatiGenerali/DatiGeneraliDocumento/Numero") != null ? BodyNodes[cbNumFatt.SelectedIndex].SelectSingleNode("DatiGenerali/DatiGeneraliDocumento/Numero").InnerText.Trim() : "";
                string _dt = BodyNodes[cbNumFatt.SelectedIndex].SelectSingleNode("DatiGenerali/DatiGeneraliDocumento/Data") != null ? BodyNodes[cbNumFatt.SelectedIndex].SelectSingleNode("DatiGenerali/DatiGeneraliDocumento/Data").InnerText.Trim() : "";
                // Only the first 10 characters are parsed as yyyy-MM-dd, so any text after the
                // date is dropped; an empty date leaves the editor blank.
                if (_dt.Length > 10)
                    _dt = _dt.Substring(0, 10);
                if (!string.IsNullOrEmpty(_dt))
                    edInvoiceDate.EditValue = DateTime.ParseExact(_dt, "yyyy-MM-dd", CultureInfo.InvariantCulture);
                edDocType.Text = BodyNodes[cbNumFatt.SelectedIndex].SelectSingleNode("DatiGenerali/DatiGeneraliDocumento/TipoDocumento") != null ? BodyNodes[cbNumFatt.SelectedIndex].SelectSingleNode("DatiGenerali/DatiGeneraliDocumento/TipoDocumento").InnerText.Trim() : "";
                // Optional fields open only once a body is chosen: the VAT register only for
                // issued invoices, the posting checkbox only for received ones.
                edIdHUB.Enabled = edTesDocumNum.Enabled = edMovCoNum.Enabled = true;
                edRegIva.Enabled = (cbXmlType.SelectedIndex == 1);
                cbContabSN.Enabled = (cbXmlType.SelectedIndex == 0);
                cbContabSN.Checked = true;
            }
        }
    }
}
