/*
 * Reads values out of one loaded XML document (electronic invoices and orders) by XPath, and turns
 * XML into HTML or PDF through an XSLT stylesheet. OpenFile must succeed before GetNodeAttribute,
 * GetNodeValue or GetNodesValue are called, because all three use the stored document and evaluate
 * their XPath from its root element. Failures do not throw: they come back as return codes or
 * null, with the text in LastErrorMsg. The static Xml2Html runs the XSLT with Saxon.
 * GetPdfFromXmlByXsl builds on it: it writes that HTML to a temporary file and has WkHtmlWrapper
 * convert it to PDF. The constants are XPath strings or bare element names that callers pass to
 * the query methods.
 */
using System;
using System.IO;
using System.Xml;
using System.Text;
using System.Windows.Forms;
using Saxon.Api;
using System.Xml.XPath;
using System.Text.RegularExpressions;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    /// <summary>
    /// Each instance holds at most one loaded document, and every call to OpenFile replaces it, so
    /// queries always run against the most recent load.
    /// </summary>
    public class XmlReaderClass
    {
        //# Fattura
        public const string FatturaElBody = "FatturaElettronicaBody"; //serve per evitare di prendere la root

        /// <summary>
        /// These paths have no leading slash and start below the root element, because the query
        /// methods use DocumentElement as the context node; for an invoice root they begin at
        /// FatturaElettronicaHeader or FatturaElettronicaBody.
        /// </summary>
        public const string ProgressivoInvio = "FatturaElettronicaHeader/DatiTrasmissione/ProgressivoInvio";

        //# Fattura/Header        
        public const string CessionarioCommittente = "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/Anagrafica/Denominazione";
        public const string CessionarioCommittenteCognome = "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/Anagrafica/Cognome";
        public const string CessionarioCommittenteNome = "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/Anagrafica/Nome";
        public const string CessionarioCommittentePaese = "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/IdFiscaleIVA/IdPaese";
        public const string CessionarioCommittenteCodice = "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/IdFiscaleIVA/IdCodice";
        public const string CessionarioCommittenteCodiceFiscale = "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/CodiceFiscale";        
        
        public const string CedentePrestatore = "FatturaElettronicaHeader/CedentePrestatore/DatiAnagrafici/Anagrafica/Denominazione";
        public const string CedentePrestatoreCognome = "FatturaElettronicaHeader/CedentePrestatore/DatiAnagrafici/Anagrafica/Cognome";
        public const string CedentePrestatoreNome = "FatturaElettronicaHeader/CedentePrestatore/DatiAnagrafici/Anagrafica/Nome";

        //# Fattura BODY
        public const string NumeroFattura = "FatturaElettronicaBody/DatiGenerali/DatiGeneraliDocumento/Numero";
        /// <summary>
        /// The Body* variants drop the FatturaElettronicaBody step, so they are relative to a body
        /// element; passed to this class's methods, they would match only if DatiGenerali were a
        /// direct child of the root.
        /// </summary>
        public const string BodyNumeroFattura = "DatiGenerali/DatiGeneraliDocumento/Numero";
        public const string DataFattura = "FatturaElettronicaBody/DatiGenerali/DatiGeneraliDocumento/Data";
        public const string BodyDataFattura = "DatiGenerali/DatiGeneraliDocumento/Data";
        public const string TipoDocumento = "FatturaElettronicaBody/DatiGenerali/DatiGeneraliDocumento/TipoDocumento";
        public const string BodyTipoDocumento = "DatiGenerali/DatiGeneraliDocumento/TipoDocumento";
        public const string TotaleFattura = "FatturaElettronicaBody/DatiGenerali/DatiGeneraliDocumento/ImportoTotaleDocumento";
        public const string BodyTotaleFattura = "DatiGenerali/DatiGeneraliDocumento/ImportoTotaleDocumento";

        public const string CodiceDest = "FatturaElettronicaHeader/DatiTrasmissione/CodiceDestinatario";
        public const string EmailPEC = "FatturaElettronicaHeader/DatiTrasmissione/PECDestinatario";

        /// <summary>
        /// A document can contain several Allegati elements; GetNodeValue returns only the first
        /// match, while GetNodesValue returns them all.
        /// </summary>
        public const string Allegati = "FatturaElettronicaBody/Allegati";
        public const string BodyAllegati = "Allegati";
        public const string NomeAllegato = "FatturaElettronicaBody/Allegati/NomeAttachment";
        public const string TipoAllegato = "FatturaElettronicaBody/Allegati/FormatoAttachment";
        public const string TestoAllegato = "FatturaElettronicaBody/Allegati/Attachment";
        public const string DescrizioneAllegato = "FatturaElettronicaBody/Allegati/DescrizioneAttachment";

        public const string FormatoTrasmissione = "FatturaElettronicaHeader/DatiTrasmissione/FormatoTrasmissione";

        public const string CedentePrestatorePaese = "FatturaElettronicaHeader/CedentePrestatore/DatiAnagrafici/IdFiscaleIVA/IdPaese";
        public const string CedentePrestatoreCodice = "FatturaElettronicaHeader/CedentePrestatore/DatiAnagrafici/IdFiscaleIVA/IdCodice";


        //##### FSM METADATI
        public const string CessionarioCommittentePaese_FSM = "FatturaElettronicaHeader/CessionarioCommittente/IdentificativiFiscali/IdFiscaleIVA/IdPaese";
        public const string CessionarioCommittenteCodice_FSM = "FatturaElettronicaHeader/CessionarioCommittente/IdentificativiFiscali/IdFiscaleIVA/IdCodice";
        public const string CessionarioCommittenteCodiceFiscale_FSM = "FatturaElettronicaHeader/CessionarioCommittente/IdentificativiFiscali/CodiceFiscale";
        public const string CessionarioCommittente_FSM = "FatturaElettronicaHeader/CessionarioCommittente/AltriDatiIdentificativi/Denominazione";
        public const string CessionarioCommittenteCognome_FSM = "FatturaElettronicaHeader/CessionarioCommittente/AltriDatiIdentificativi/Cognome";
        public const string CessionarioCommittenteNome_FSM = "FatturaElettronicaHeader/CessionarioCommittente/AltriDatiIdentificativi/Nome";


        public const string CedentePrestatorePaese_FSM = "FatturaElettronicaHeader/CedentePrestatore/IdFiscaleIVA/IdPaese";
        public const string CedentePrestatoreCodice_FSM = "FatturaElettronicaHeader/CedentePrestatore/IdFiscaleIVA/IdCodice";
        public const string CedentePrestatore_FSM = "FatturaElettronicaHeader/CedentePrestatore/Denominazione";
        public const string CedentePrestatoreCognome_FSM = "FatturaElettronicaHeader/CedentePrestatore/Cognome";
        public const string CedentePrestatoreNome_FSM = "FatturaElettronicaHeader/CedentePrestatore/Nome";
        #region TAG Allegati

        /// <summary>
        /// These are bare element names, not paths, so they can be used as child names when walking
        /// an Allegati node.
        /// </summary>
        public const string TagAllegati = "Allegati";
        public const string TagNomeAllegato = "NomeAttachment";
        public const string TagDescrizioneAllegato = "DescrizioneAttachment";
        public const string TagTipoAllegato = "FormatoAttachment";
        public const string TagTestoAllegato = "Attachment";
        public const string TagAlgoritmoCompressione = "AlgoritmoCompressione";

        #endregion

        // Supporto tabella ORDINI
        
        // TAG Normativa SBDH 
        // OTT 2015

        // Order - TAG per il recupero delle info da tabella ordini
        public const string NSO_ID = "*[local-name() = 'Order']/" + "*[local-name() = 'ID']";
        public const string NSO_IssueDate = "*[local-name() = 'Order']/" + "*[local-name() = 'IssueDate']";
        public const string NSO_ProfileID = "*[local-name() = 'Order']/" + "*[local-name() = 'ProfileID']";
        public const string NSO_AttachHome = "*[local-name() = 'Order']/" + "*[local-name() = 'AdditionalDocumentReference']";


        // NSO = NameSpaceOrder
        // SBDH normativa, costituita da due parti obbligatorie : HEADER e ORDER

        // aggiunto per gestione SBDH - 07/10/2015
        public const string NSOorder = "/" + "*[local-name() = 'StandardBusinessDocument']/" + "*[local-name() = 'Order']";
        public const string NSOonlyOrder = "/" + "*[local-name() = 'Order']";

        // TAG per il recupero delle info da tabella ordini
        public const string NSOorder_ID = "*[local-name() = 'ID']";
        public const string NSOorder_IssueDate = "*[local-name() = 'IssueDate']";
        public const string NSOorder_ProfileID = "*[local-name() = 'ProfileID']";
        public const string NSOorder_TypeCode = "*[local-name() = 'OrderTypeCode']";
        public const string NSOorder_AttachHome = "*[local-name() = 'AdditionalDocumentReference']";
        public const string NSOorder_Attach = "*[local-name() = 'AdditionalDocumentReference']/" + "*[local-name() = 'Attachment']";
        /// <summary>
        /// This one is relative to an AdditionalDocumentReference node, such as one selected with
        /// NSOorder_AttachHome, not to Order.
        /// </summary>
        public const string NSOorder_AttachItem = "*[local-name() = 'Attachment']/" + "*[local-name() = 'EmbeddedDocumentBinaryObject']";
        public const string NSOorder_AttachDocType = "*[local-name() = 'DocumentType']";
        public const string NSOorder_OrderReference = "*[local-name() = 'OrderDocumentReference']/" + "*[local-name() = 'ID']";

        public const string NSO_SellerEndPoint = "*[local-name() = 'Order']/" + "*[local-name() = 'SellerSupplierParty']/" + "*[local-name() = 'Party']/" + "*[local-name() = 'EndpointID']";
        public const string NSO_BuyerEndPoint = "*[local-name() = 'Order']/" + "*[local-name() = 'BuyerCustomerParty']/" + "*[local-name() = 'Party']/" + "*[local-name() = 'EndpointID']";
        public const string NSO_BuyerEndPointDescr = "*[local-name() = 'Order']/" + "*[local-name() = 'BuyerCustomerParty']/" + "*[local-name() = 'Party']/" + "*[local-name() = 'PartyName']/" + "*[local-name() = 'Name']";
        public const string NSO_BuyerEndPointPIVA = "*[local-name() = 'Order']/" + "*[local-name() = 'BuyerCustomerParty']/" + "*[local-name() = 'Party']/" + "*[local-name() = 'PartyTaxScheme']/" + "*[local-name() = 'CompanyID']";


        public const string NSOorder_SellerEndPoint = "*[local-name() = 'SellerSupplierParty']/" + "*[local-name() = 'Party']/" + "*[local-name() = 'EndpointID']";
        /// <summary>
        /// This selects the schemeID attribute node itself; GetNodeValue returns its InnerText,
        /// which is the attribute value.
        /// </summary>
        public const string NSOorder_BuyerEndPoint_SchemaID = "*[local-name() = 'BuyerCustomerParty']/" + "*[local-name() = 'Party']/" + "*[local-name() = 'EndpointID']/@schemeID";
        public const string NSOorder_BuyerEndPoint = "*[local-name() = 'BuyerCustomerParty']/" + "*[local-name() = 'Party']/" + "*[local-name() = 'EndpointID']";
        public const string NSOorder_BuyerEndPointDescr = "*[local-name() = 'BuyerCustomerParty']/" + "*[local-name() = 'Party']/" + "*[local-name() = 'PartyName']/" + "*[local-name() = 'Name']";
        public const string NSOorder_BuyerEndPointPIVA = "*[local-name() = 'BuyerCustomerParty']/" + "*[local-name() = 'Party']/" + "*[local-name() = 'PartyTaxScheme']/" + "*[local-name() = 'CompanyID']";

        public const string NSOorder_BuyerContactName = "*[local-name() = 'BuyerCustomerParty']/" + "*[local-name() = 'Party']/" + "*[local-name() = 'Contact']/" +  "*[local-name() = 'Name']";

        public const string NSOorder_DeliveryStart = "*[local-name() = 'Delivery']/" + "*[local-name() = 'RequestedDeliveryPeriod']/" + "*[local-name() = 'StartDate']";
        public const string NSOorder_DeliveryEnd = "*[local-name() = 'Delivery']/" + "*[local-name() = 'RequestedDeliveryPeriod']/" + "*[local-name() = 'EndDate']";

        /// <summary>
        /// This is an absolute path into the SBDH header; the two TransactionScope paths that
        /// follow are relative to the Scope node it selects.
        /// </summary>
        public const string NSOorder_Transaction = "/" + "*[local-name() = 'StandardBusinessDocument']/" + "*[local-name() = 'StandardBusinessDocumentHeader']/" + "*[local-name() = 'BusinessScope']/" + "*[local-name() = 'Scope']";
        public const string NSOorder_TransactionScopeName = "*[local-name() = 'Type']";
        public const string NSOorder_TransactionScopeIdentifier = "*[local-name() = 'InstanceIdentifier']";

        /// <summary>
        /// OpenFile, GetNodeAttribute and GetNodeValue clear this at the start of each call, and
        /// every instance method sets it when it fails.
        /// </summary>
        public string LastErrorMsg = "";

        /// <summary>
        /// This stays null until the first OpenFile call. The query methods dereference it inside
        /// their try blocks, so querying before a load yields null and puts the exception text in
        /// LastErrorMsg.
        /// </summary>
        private XmlDocument xmlDoc;

        public XmlReaderClass()
        {

        }

        /// <summary>
        /// Returns 0 on success, -1 when the file does not exist and -2 when loading or parsing
        /// fails.
        /// </summary>
        public int OpenFile(string fileName)
        {
            LastErrorMsg = "";

            if (!File.Exists(fileName))
            {
                LastErrorMsg = "Percorso e/o nome file non validi";
                return -1;
            }

            try
            {
                // The new document is created before Load, so a failed load still discards any
                // earlier document. Its DocumentElement is then null, and later queries fail into
                // their catch blocks.
                xmlDoc = new XmlDocument();
                // With a null resolver, Load fetches no external resources such as DTDs or
                // external entities.
                xmlDoc.XmlResolver = null;
                xmlDoc.Load(fileName);
                return 0;
            }
            catch (Exception ex)
            {
                LastErrorMsg = ex.Message;
                return -2;
            }
        }

        /// <summary>
        /// Has the same return codes as the path overload. Load reads from the stream's current
        /// position, so a stream that was just written needs its Position reset by the caller.
        /// </summary>
        public int OpenFile(MemoryStream fileXML)
        {
            LastErrorMsg = "";

            if (fileXML == null)
            {
                LastErrorMsg = "Percorso e/o nome file non validi";
                return -1;
            }

            try
            {
                xmlDoc = new XmlDocument();
                xmlDoc.XmlResolver = null;
                xmlDoc.Load(fileXML);
                return 0;
            }
            catch (Exception ex)
            {
                LastErrorMsg = ex.Message;
                return -2;
            }
        }

        /// <summary>
        /// Returns the trimmed value of attribName on the first node that matches xpath, or null
        /// with LastErrorMsg set. The return type is object, but a match is always a string. The
        /// optional ns prefix is registered with nsUri, so xpath can use that prefix.
        /// </summary>
        public object GetNodeAttribute(string xpath, string attribName, string ns = "", string nsUri = "")
        {
            LastErrorMsg = "";

            if (String.IsNullOrEmpty(xpath))
            {
                LastErrorMsg = "XPath non indicato.";
                return null;
            }

            if (String.IsNullOrEmpty(attribName))
            {
                LastErrorMsg = "Nome attributo non indicato.";
                return null;
            }

            try
            {
                XmlNode nNode = null;
                XmlElement eRoot = xmlDoc.DocumentElement;

                // When ns is empty, no namespace manager is passed, so an XPath that uses a prefix
                // throws and ends in the catch.
                if (!String.IsNullOrEmpty(ns))
                {
                    XmlNamespaceManager nsManager = new XmlNamespaceManager(xmlDoc.NameTable);
                    nsManager.AddNamespace(ns, nsUri);

                    nNode = eRoot.SelectSingleNode(xpath, nsManager);
                }
                else
                {
                    nNode = eRoot.SelectSingleNode(xpath);
                }

                if (nNode != null)
                {
                    // Attributes are scanned in document order and the first match wins. The
                    // comparison uses the qualified Name and is case-sensitive, so "schemeID" does
                    // not match "SchemeID", and a prefixed attribute needs its prefix in
                    // attribName.
                    for (int i = 0; i < nNode.Attributes.Count; i++)
                    {
                        if (nNode.Attributes[i].Name.Equals(attribName))
                        {
                            return nNode.Attributes[i].InnerText.Trim();
                        }
                    }
                }

                LastErrorMsg = "Attributo non trovato.";
                return null;
            }
            catch (Exception ex)
            {
                LastErrorMsg = ex.Message;
                return null;
            }
        }
        
        /// <summary>
        /// Three outcomes can be told apart: the InnerText of the first match, "" when nothing
        /// matches (LastErrorMsg stays empty), and null on error. For
        /// &lt;Numero&gt;12&lt;/Numero&gt; it returns "12".
        /// </summary>
        public object GetNodeValue(string xpath, string ns = "", string nsUri = "")
        {
            LastErrorMsg = "";

            if (String.IsNullOrEmpty(xpath))
            {
                LastErrorMsg = "XPath non indicato.";
                return null;
            }

            try
            {
                XmlNode nNode = null;
                XmlElement eRoot = xmlDoc.DocumentElement;

                if (!String.IsNullOrEmpty(ns))
                {
                    XmlNamespaceManager nsManager = new XmlNamespaceManager(xmlDoc.NameTable);
                    nsManager.AddNamespace(ns, nsUri);

                    nNode = eRoot.SelectSingleNode(xpath, nsManager);
                }
                else
                {
                    nNode = eRoot.SelectSingleNode(xpath);
                }

                // InnerText joins the text of all descendants and is not trimmed, unlike the
                // result of GetNodeAttribute, so surrounding whitespace in the XML is kept.
                return nNode != null ? nNode.InnerText : "";
            }
            catch (Exception ex)
            {
                LastErrorMsg = ex.Message;
                return null;
            }
        }

        /// <summary>
        /// Returns every match, or an empty list when nothing matches. There is no namespace
        /// overload, so paths must use unprefixed names or local-name() tests, as the NSO constants
        /// do.
        /// </summary>
        public XmlNodeList GetNodesValue(string xpath)
        {
            if (String.IsNullOrEmpty(xpath))
            {
                LastErrorMsg = "XPath non indicato.";
                return null;
            }

            try
            {
                XmlElement eRoot = xmlDoc.DocumentElement;

                return eRoot.SelectNodes(xpath);
            }
            catch (Exception ex)
            {
                LastErrorMsg = ex.Message;
                return null;
            }
        }

        /// <summary>
        /// StreamWriter writes UTF-8 here. The writer is left undisposed because disposing it would
        /// also close the stream it returns. Position is reset to 0 so the XSLT compiler reads from
        /// the start.
        /// </summary>
        private static Stream GenerateStreamFromString(string s)
        {
            var stream = new MemoryStream();
            var writer = new StreamWriter(stream);
            writer.Write(s);
            writer.Flush();
            stream.Position = 0;
            return stream;
        }

        /// <summary>
        /// Compiles xslText with a new Saxon Processor on every call, applies it to the XML bytes
        /// and returns the serialized output decoded as UTF-8. On any failure it returns null and
        /// puts the message, prefixed, in eMsg.
        /// </summary>
        public static string Xml2Html(string xslText, byte[] xmlText, ref string eMsg) //file + xsl da stringa -> stringa                                 
        {
            eMsg = "";
            try
            {
                Processor processor = new Processor();
                // Load30 gives an XSLT 3.0 transformer. ApplyTemplates with a stream source starts
                // the transform at the parsed document node.
                Xslt30Transformer transformer = processor.NewXsltCompiler().Compile(GenerateStreamFromString(xslText)).Load30();

                MemoryStream outStream = new MemoryStream();
                Serializer receiver = processor.NewSerializer(outStream);

                MemoryStream xmlStream = new MemoryStream(xmlText);
                try
                {
                    transformer.ApplyTemplates(xmlStream, receiver);
                }
                catch (Exception) //Caso di caratteri non leciti in XML 1.0
                {
                    string sRes = Regex.Replace(Encoding.UTF8.GetString(xmlStream.ToArray()), @"\p{C}+", string.Empty);
                    xmlStream.Dispose();
                    xmlStream = new MemoryStream(Encoding.UTF8.GetBytes(sRes));
                    transformer.ApplyTemplates(xmlStream, receiver);
                }

                // MemoryStream.ToArray still works after Close, so the serialized bytes remain
                // readable.
                outStream.Close();
                return Encoding.UTF8.GetString(outStream.ToArray());
            }
            catch (Exception ex)
            {
                eMsg = "Errore creazione html da xml+xsl : " + ex.Message;
                return null;
            }
        }

        /// <summary>
        /// Crea un oggetto MemoryStream a partire da XML e XSL ricevuti
        /// </summary>
        public static MemoryStream GetPdfFromXmlByXsl(string xsl_text, string xml_text, ref string eMsg)  //Xml2Pdf, ritorna Stream di PDF
        {
            // Returns null when either step fails, with eMsg holding the message from the step
            // that failed.
            MemoryStream pdf_stream = null;
            eMsg = "";

            string html_cont = null;
            try
            {
                // The XML text goes in as UTF-8 bytes. Xml2Html catches its own errors and fills
                // eMsg itself, so a null html_cont with a message in eMsg is the usual failure
                // path, not this catch.
                html_cont = XmlReaderClass.Xml2Html(xsl_text, Encoding.UTF8.GetBytes(xml_text), ref eMsg);
            }
            catch (Exception ex)
            {
                eMsg = ex.Message;
            }

            byte[] pdf_content = null;

            if (html_cont != null)       //passo 1. XML + XSLT (TS0 -> HTML)
            {
                try
                {
                    // GetTempFileName creates an empty .tmp file and returns its name. The name is
                    // reused with a .html or .pdf extension, for example tmpAB12.tmp becomes
                    // tmpAB12.html, and the empty placeholders are deleted just below.
                    string html_name = System.IO.Path.GetTempFileName().Replace(".tmp", ".html");
                    string pdf_name = System.IO.Path.GetTempFileName().Replace(".tmp", ".pdf");

                    System.IO.File.Delete(html_name.Replace(".html", ".tmp"));
                    System.IO.File.Delete(pdf_name.Replace(".pdf", ".tmp"));

                    System.IO.File.WriteAllText(html_name, html_cont);

                    // Only a return value of 0 leads to the PDF being read. Any other value leaves
                    // pdf_content null, so the method returns null, possibly with an empty eMsg.
                    if (WkHtmlWrapper.WkHtmlDoConversion(html_name, pdf_name) == 0) //passo 2. HTML (TS0 -> PDF )
                    {
                        pdf_content = System.IO.File.ReadAllBytes(pdf_name);
                    }

                    // On the normal path, both temporary files are deleted after the PDF bytes are
                    // in memory, whether or not the conversion succeeded.
                    System.IO.File.Delete(html_name);
                    System.IO.File.Delete(pdf_name);
                }
                catch (System.Exception ex)
                {
                    eMsg = ex.Message;
                }
            }

            if (pdf_content != null)
            {
                // The PDF bytes are wrapped in a new stream positioned at 0, ready for the caller
                // to read.
                pdf_stream = new MemoryStream(pdf_content);
            }

            return pdf_stream;
        }



    }
}
