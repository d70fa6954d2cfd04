/*
 * Renders a FatturaElettronica invoice or an NSO order to PDF through an XSL stylesheet, driven by
 * one XML parameter string; it can show the PDF, save it, or answer existence and attachment
 * queries. The single static method parses PARAM and checks that the chosen action has the
 * identifiers it needs, then looks the document up in a database header table. A single matching
 * row supplies the XML bytes and flags; otherwise a file on disk is read. Attachments from the
 * selected body go into a list and a temporary wrapper file. A stylesheet is chosen from the
 * parameter, the configuration or a dialog, and the PDF from WkHtmlWrapper goes to a viewer, to a
 * file next to the source, or the attachment form opens instead.
 */
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using AlmeDex.OBVARIX.Logger;
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Xml;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainDll
    {
        /// <summary>
        /// Returns 0 on success and on a positive QX/QA answer, and 1 when a disk file is missing
        /// or QA finds no attachments. Failures return negative codes: -1 missing identifiers, -2
        /// unreadable file, -3 bad position, -4 transform, conversion or save failure, -5 no
        /// attachments for A, -6 no database row, -7 picker cancelled, plus the parameter-reading
        /// errors. A nonzero parentHandle is the caller's window, which owns the viewer and the
        /// attachment form.
        /// </summary>
        public static int ViewXmlFile(string parameter, uint parentHandle = 0)
        {
            // retVal holds the 1-based invoice position, not the result; every return statement
            // uses its own literal or constant.
            int retVal = 0;
            // XSL_NOTFOUND means no XSL was requested, which leaves the stylesheet choice to the
            // configuration or the dialog later on.
            int inXsl = (int)AssoResources.XSL_TYPE.XSL_NOTFOUND;
            // When true, the lookup uses the NSO header table, the identifier checks are skipped,
            // and the disk fallback is not allowed.
            bool isNSO = false;

            string fileXml = "";
            string wkActn = "";
            string xslAssoFileName = "";
            string xslAdEFileName = "";
            string xslAdEPAFileName = "";
            string numMovco = "";
            string numTesdocum = "";

            DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_DEBUG, "Inizio esecuzione");

            // An empty parameter ends the call before any parsing; the log records it as -1101.
            if (string.IsNullOrEmpty(parameter))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "Stringa xml dei parametri nulla (RetVal = -1101)");
                return FncRetCodeClass.EmptyParameterString;
            }

            XmlDocument xmldoc = new XmlDocument();
            try
            {
                // Missing elements fall back to the defaults below. Malformed XML, or POS and XSL
                // texts that Convert.ToInt32 cannot parse, throw into the catch and end the call
                // with the parameter-reading error.
                xmldoc.LoadXml(parameter);
                XmlNode node = xmldoc.SelectSingleNode("/PARAM/FILE");
                fileXml = node != null ? node.InnerText.Trim() : "";

                node = xmldoc.SelectSingleNode("/PARAM/TYPE");
                wkActn = node != null ? node.InnerText.Trim() : "";

                node = xmldoc.SelectSingleNode("/PARAM/POS");
                // A missing POS gives position 1; the value is normalised again where the
                // file-name filter is built.
                retVal = node != null ? Convert.ToInt32(node.InnerText.Trim()) : 1;

                node = xmldoc.SelectSingleNode("/PARAM/XSL");
                inXsl = node != null ? Convert.ToInt32(node.InnerText.Trim()) : (int)AssoResources.XSL_TYPE.XSL_NOTFOUND;

                node = xmldoc.SelectSingleNode("/PARAM/TNUM");
                numTesdocum = node != null ? node.InnerText.Trim() : "";

                node = xmldoc.SelectSingleNode("/PARAM/NUM");
                numMovco = node != null ? node.InnerText.Trim() : "";

                node = xmldoc.SelectSingleNode("/PARAM/ISNSO");
                // The comparison is case sensitive, so "s" or "SI" leaves isNSO false.
                isNSO = node != null ? node.InnerText.Trim().Equals("S") : false;
            }
            catch (Exception exc)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "Eccezione in lettura dei parametri: " + exc.Message);
                DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "Param: " + parameter + " (RetVal = -1100)");
                return FncRetCodeClass.ErrorReadingParameterString;
            }

            try
            {
                // These three paths under the common application data folder are used only when
                // the caller passes an explicit XSL value; without one, the paths in ConfigData
                // apply.
                xslAssoFileName = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) +
                                  "\\" + DataModule.SubDataFolder + "\\" + DataModule.XSLASSOSOFTWARE;
                xslAdEFileName = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) +
                                  "\\" + DataModule.SubDataFolder + "\\" + DataModule.XSLAdE;
                xslAdEPAFileName = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) +
                                  "\\" + DataModule.SubDataFolder + "\\" + DataModule.XSLAdEPA;
            }
            catch (Exception exc)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "Eccezione in preparazione percorso fogli di stile: " + exc.Message);
                return -1100;
            }

            // Identifier checks apply to invoices only, and ToUpper makes the action
            // case-insensitive. X, QX and A may name the document by file, MOVCO number or
            // TESDOCUM number, preferred in that order, and fail with -1 only when all three are
            // empty. Every other action requires a file name.
            if (!isNSO)
            {
                if (wkActn.ToUpper().Equals("X") || wkActn.ToUpper().Equals("QX") || wkActn.ToUpper().Equals("A"))
                {
                    if (fileXml.Length == 0)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_DEBUG, "(X|QX|A) Nome file xml nullo");
                        if (numMovco.Length == 0)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_DEBUG, "(X|QX|A) Numero MOVCO nullo");
                            if (numTesdocum.Length == 0)
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_DEBUG, "(X|QX|A) Numero TESDOCUM nullo");
                                DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "(X|QX|A) Parametri insufficienti (RetVal = -1)");
                                return -1;
                            }
                            else
                            {
                                DPSLogger.WriteLogIf(wkActn.ToUpper().Equals("X"), DPSLogger.LogLevel.OBVARIX_DEBUG, "Visualizzazione file per num. tesdocum: " + numTesdocum);
                                DPSLogger.WriteLogIf(wkActn.ToUpper().Equals("QX"), DPSLogger.LogLevel.OBVARIX_DEBUG, "Ricerca file per num. tesdocum: " + numTesdocum);
                                DPSLogger.WriteLogIf(wkActn.ToUpper().Equals("A"), DPSLogger.LogLevel.OBVARIX_DEBUG, "Visualizzazione file per num. tesdocum: " + numTesdocum);
                            }
                        }
                        else
                        {
                            DPSLogger.WriteLogIf(wkActn.ToUpper().Equals("X"), DPSLogger.LogLevel.OBVARIX_DEBUG, "Visualizzazione file per num. movco: " + numMovco);
                            DPSLogger.WriteLogIf(wkActn.ToUpper().Equals("QX"), DPSLogger.LogLevel.OBVARIX_DEBUG, "Ricerca file per num. movco: " + numMovco);
                            DPSLogger.WriteLogIf(wkActn.ToUpper().Equals("A"), DPSLogger.LogLevel.OBVARIX_DEBUG, "Ricerca file per num. movco: " + numMovco);
                        }
                    }
                    else
                    {
                        DPSLogger.WriteLogIf(wkActn.ToUpper().Equals("X"), DPSLogger.LogLevel.OBVARIX_DEBUG, "Visualizzazione file: " + fileXml);
                        DPSLogger.WriteLogIf(wkActn.ToUpper().Equals("QX"), DPSLogger.LogLevel.OBVARIX_DEBUG, "ViewXmlFile - Ricerca file: " + fileXml);
                        DPSLogger.WriteLogIf(wkActn.ToUpper().Equals("A"), DPSLogger.LogLevel.OBVARIX_DEBUG, "ViewXmlFile - Ricerca file: " + fileXml);
                    }
                }
                else
                {
                    if (fileXml.Length == 0)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "Nome file xml nullo (RetVal = -1)");
                        return -1;
                    }
                }
            }
            // QA and S are logged here because they went through the branch above that requires a
            // file name.
            DPSLogger.WriteLogIf(wkActn.ToUpper().Equals("QA"), DPSLogger.LogLevel.OBVARIX_DEBUG, "Ricerca allegati file: " + fileXml);
            DPSLogger.WriteLogIf(wkActn.ToUpper().Equals("S"), DPSLogger.LogLevel.OBVARIX_DEBUG, "Salvataggio in pdf file: " + fileXml);

            ///////////////////////////////////////////////
            // LETTURA FILE XML
            ///////////////////////////////////////////////
            XmlReaderClass ix = new XmlReaderClass();
            MainDllUtl.dataModule.dbTableTestaXml.ClearAllFieldsValue();
            MainDllUtl.dataModule.dbTableTestaNso.ClearAllFieldsValue();
            string dbFilter = "";
            if (fileXml.Length > 0)
            {
                // POS doubles as the invoice position; when it is missing it defaults to 1, and a
                // POS of 0 or -1 is read as position 1, for the database filter and the file alike.
                // Example: POS=3 gives "POSIZXML = 3".
                int p = retVal = (retVal) == -1 || (retVal) == 0 ? 1 : retVal;
                // Single quotes are doubled for the SQL literal, and the folder and extension are
                // dropped, so the row matches by bare name. Example: FILE A'B.xml with POS 2 gives
                // NOMEXML = 'A''B' AND POSIZXML = 2 AND STATO = 'S'. NSO leaves out the position
                // term.
                dbFilter = !isNSO ? "NOMEXML = '" + Path.GetFileNameWithoutExtension(fileXml).Replace("'", "''") + "' AND POSIZXML = " + p + " AND STATO = 'S'" :
                                    "NOMEXML = '" + Path.GetFileNameWithoutExtension(fileXml).Replace("'", "''") + "' AND STATO = 'S'";
            }
            else if (numMovco.Length > 0)
            {
                // Used only without a file name. TESDOCUM comes last; for NSO, which skips the
                // checks above, it may be empty and yield NUMTEDOC = ''.
                dbFilter = "NUMMOVCO = '" + numMovco.Replace("'", "''") + "' AND STATO = 'S'";
            }
            else
            {
                dbFilter = "NUMTEDOC = '" + numTesdocum.Replace("'", "''") + "' AND STATO = 'S'";
            }
            // A null result counts as no row. selListXml keeps every match until the picker or the
            // count test below narrows it.
            List<DBTableObj> selListXml = isNSO ? MainDllUtl.dataModule.dbTableTestaNso.Select(dbFilter) : MainDllUtl.dataModule.dbTableTestaXml.Select(dbFilter);
            bool fileFromDB = false;

            if (selListXml != null)
            {
                // The picker is only offered for lookups by MOVCO that return several rows, and
                // only when InternalOBVARIXVer is 3 or higher. QX only asks whether the document
                // exists, so it skips the dialog.
                if (numMovco.Length > 0 && selListXml.Count > 1 && MainDllUtl.dataModule.ConfigData.InternalOBVARIXVer >= 3 && !wkActn.ToUpper().Equals("QX"))
                {
                    // Keys run 0, 1, 2 in list order, so the key the form returns indexes
                    // selListXml directly.
                    InvoiceListForm invoiceListForm = new InvoiceListForm();
                    object tVal = null;
                    int j = 0;
                    foreach (DBTableObj row in selListXml)
                    {
                        InvoiceListElement element = new InvoiceListElement();
                        element.numfat = (tVal = row.GetFieldValue("NUMFAT")) != null ? Convert.ToString(tVal) : "";
                        // DATAFAT is read as YYYYMMDD text and rebuilt as DD/MM/YYYY from
                        // characters 6-7, 4-5 and 0-3.
                        element.datafat = (tVal = row.GetFieldValue("DATAFAT")) != null ? Convert.ToString(tVal).Substring(6, 2) + "/" +
                                                                                          Convert.ToString(tVal).Substring(4, 2) + "/" +
                                                                                          Convert.ToString(tVal).Substring(0, 4) : "";
                        element.tipo = (tVal = row.GetFieldValue("TIPO")) != null ? Convert.ToString(tVal) : "";
                        element.acq_ven = (tVal = row.GetFieldValue("TIPOREG")) != null ? Convert.ToString(tVal) : "";
                        invoiceListForm.InvoiceListElements.Add(j, element);
                        j++;
                    }
                    if (invoiceListForm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                    {
                        // A confirmed dialog with no row picked still returns -7. Otherwise the
                        // list is cut to the chosen row, so the count test below accepts it.
                        if (invoiceListForm.ItemKeyRetVal != -1)
                        {
                            DBTableObj selected = selListXml[invoiceListForm.ItemKeyRetVal];
                            selListXml.Clear();
                            selListXml.Add(selected);
                        }
                        else
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "Selezione documento fallita od annullata dall'utente.");
                            return -7;
                        }
                    }
                    else
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "Selezione documento fallita od annullata dall'utente.");
                        return -7;

                    }
                }

                // Exactly one row means the XML comes from the database. Zero rows fall back to
                // the file on disk. So do several rows when the picker was not offered: file or
                // TESDOCUM lookups, InternalOBVARIXVer below 3, or QX.
                fileFromDB = selListXml.Count == 1 ? true : false;
            }


            // This reduces to: no single row, and either no file name or an NSO document. NSO
            // orders are therefore served only from the database, and invoices reach the disk only
            // when FILE was given. Example: a MOVCO lookup that finds two rows under QX ends here
            // with -6.
            if (!fileFromDB && (fileXml.Length == 0 || (isNSO && !fileFromDB)))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "File Xml riferito tramite numero di movco/tesdocum non presente nel db (RetVal = -6)");
                return -6;
            }
            else
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_DEBUG, "File Xml " + (fileFromDB ? "presente" : "non presente") + " nel db");
            }

            ///////////////////////////////////////////////
            // LETTURA ALLEGATI
            ///////////////////////////////////////////////
            List<CAttachedFiles> allAttach = new List<CAttachedFiles>();
            // Both flags hold "S" or "N" strings, the same form as the database columns they are
            // filled from.
            string fatPASn = "N";
            string Allegati_SN = "N";
            XmlNodeList nodeAllegatiList = null;
            // Set only on the database path; the X/S branch reads it only when fileFromDB is true.
            MemoryStream FILEXML_STREAM = null;
            // On the disk path the file must exist, and the position and attachment flag come from
            // the XML itself rather than from database columns.
            if (!fileFromDB)
            {
                if (!File.Exists(fileXml))
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "File xml non presente su disco (RetVal = 1)");
                    return 1;
                }

                // QX on disk only needs the file to exist; the XML is not parsed.
                if (wkActn.ToUpper().Equals("QX"))
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "QX file xml presente su disco (RetVal = 0)");
                    return 0;
                }

                // recupera il file in formato bytes ,senza signTools la data formattata cambila lingua del pdf (Mi fa arrabbiare!!!)
                string encName;
                byte[] fileXmlByte = CSignTools.GetXmlFileByteByEncoding(fileXml, out encName);

                // Lettura del file xml
                if (ix.OpenFile(new System.IO.MemoryStream(fileXmlByte)) != 0)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "Lettura file " + fileXml + " fallita (RetVal = -2)");
                    return -2;
                }

                // A FormatoTrasmissione starting with FPA marks a public administration invoice
                // and later selects the AdE PA stylesheet. FPA12 gives "S" and FPR12 gives "N".
                fatPASn = ix.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/FormatoTrasmissione").ToString().Trim().ToUpper().StartsWith("FPA") ? "S" : "N";

                // Lettura documento
                XmlNodeList nodeList = ix.GetNodesValue("FatturaElettronicaBody");
                // retVal is the 1-based position of the FatturaElettronicaBody inside the file.
                // With 2 bodies, POS=3 fails here and POS=2 reads nodeList[1]. A POS below -1
                // passes this check, and the index below goes negative.
                if (nodeList.Count < retVal)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "Posizione fattura, nel file Xml, non valida (RetVal = -3)");
                    return -3;
                }

                //lettura allegati
                Allegati_SN = nodeList[retVal - 1].SelectSingleNode("Allegati") == null ? "N" : "S";
                nodeAllegatiList = nodeList[retVal - 1].SelectNodes("Allegati");
                if (wkActn.ToUpper().Equals("QA"))
                {
                    DPSLogger.WriteLogIf(Allegati_SN.Equals("S"), DPSLogger.LogLevel.OBVARIX_DEBUG, "QA allegati presenti (RetVal = 0)");
                    DPSLogger.WriteLogIf(Allegati_SN.Equals("N"), DPSLogger.LogLevel.OBVARIX_DEBUG, "QA allegati non presenti (RetVal = 1)");

                    if (Allegati_SN.Equals("S"))
                    {
                        return 0;
                    }
                    else
                    {
                        return 1;
                    }
                }
            }
            else
            {
                // On the database path the position, PA flag and attachment flag come from the
                // row's columns. NSO rows keep fatPASn at "N"; the NSO stylesheet does not depend
                // on it.
                if (!isNSO)
                {
                    // verifica della posizione indicata in input con quella del file mentre se non è indicata prendo quella che è riportata sul db
                    if (fileXml.Length == 0)
                    {
                        try
                        {
                            // With a file name, the position already came from POS and matched
                            // POSIZXML in the filter. A MOVCO or TESDOCUM lookup takes the stored
                            // POSIZXML instead, and a value that fails to convert becomes position
                            // 1.
                            retVal = Convert.ToInt32(selListXml[0].GetFieldValue("POSIZXML"));
                        }
                        catch (Exception)
                        {
                            retVal = 1;
                        }
                    }
                    // The value is trimmed and uppercased first, so " s " also counts as "S".
                    fatPASn = Convert.ToString(selListXml[0].GetFieldValue("FATPA_SN")).Trim().ToUpper().Equals("S") ? "S" : "N";
                }


                // Unlike the disk path, the attachment answer comes from the ALLEG_SN column, so
                // QA never parses the stored XML.
                string allegati = Convert.ToString(selListXml[0].GetFieldValue("ALLEG_SN")).Trim().ToUpper(); // Infos allegati dal database
                Allegati_SN = allegati.Equals("S") ? "S" : "N";
                if (wkActn.ToUpper().Equals("QX"))
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_DEBUG, "QX file xml presente (RetVal = 0)");
                    return 0;
                }
                else if (wkActn.ToUpper().Equals("QA"))
                {
                    DPSLogger.WriteLogIf(Allegati_SN.Equals("S"), DPSLogger.LogLevel.OBVARIX_DEBUG, "QA allegati presenti (RetVal = 0)");
                    DPSLogger.WriteLogIf(Allegati_SN.Equals("N"), DPSLogger.LogLevel.OBVARIX_DEBUG, "QA allegati non presenti (RetVal = 1)");

                    if (Allegati_SN.Equals("S"))
                    {
                        return 0;
                    }
                    else
                    {
                        return 1;
                    }
                }

                // The FILEXML column must hold a byte array. The X/S branch rewinds this stream
                // before reading it again.
                FILEXML_STREAM = new MemoryStream((Byte[])selListXml[0].GetFieldValue("FILEXML"));
                ix.OpenFile(FILEXML_STREAM);
                if (Allegati_SN.Equals("S"))
                {
                    if (!isNSO)
                    {
                        // The position is checked again here because a position taken from
                        // POSIZXML has not yet been tested against the stored document.
                        XmlNodeList nodeList = ix.GetNodesValue("FatturaElettronicaBody");
                        if (nodeList.Count < retVal)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "Posizione fattura, nel file Xml, non valida (RetVal = -3)");
                            return -3;
                        }

                        nodeAllegatiList = nodeList[retVal - 1].SelectNodes("Allegati");
                    }
                    else
                    {
                        // local-name() matches Order and AdditionalDocumentReference whatever
                        // namespace the order document declares.
                        nodeAllegatiList = ix.GetNodesValue("*[local-name() = 'Order']/*[local-name() = 'AdditionalDocumentReference']");
                    }
                }
            }

            /////////////////////////////////////
            // creo il file xml sulla punto degli allegati
            /////////////////////////////////////
            string tmpFileXml = Path.GetTempFileName();

            // file xml con allegati b64
            if (Allegati_SN.Equals("S"))
            {
                // The wrapper places every attachment node's outer XML under one AllAttach root,
                // so a single temporary file carries them all.
                string tmpAllegati = "<AllAttach>";
                int i = 0;
                foreach (XmlNode node in nodeAllegatiList)
                {
                    // This happens before the NSO check below, so an NSO node skipped for lacking
                    // an embedded object still appears in the wrapper but gets no list entry.
                    tmpAllegati += node.OuterXml;
                    CAttachedFiles item = new CAttachedFiles();
                    if (!isNSO)
                    {
                        item.algoritmoCompressione = node["AlgoritmoCompressione"] != null ? node["AlgoritmoCompressione"].InnerText.Trim() : "";
                    }
                    else
                    {
                        item.algoritmoCompressione = "";
                    }

                    if (!isNSO)
                    {
                        item.fileName = node["NomeAttachment"].InnerText.Trim();
                        item.tipoFile = node["FormatoAttachment"] != null ? node["FormatoAttachment"].InnerText.Trim().ToUpper() : "";
                        // The description falls back to the attachment name when
                        // DescrizioneAttachment is absent.
                        item.fileDesrc = node["DescrizioneAttachment"] != null ? node["DescrizioneAttachment"].InnerText.Trim() : item.fileName;
                    }
                    else
                    {
                        XmlNode nodeAllegato = node.SelectSingleNode("*[local-name() = 'Attachment']/*[local-name() = 'EmbeddedDocumentBinaryObject']");
                        if (nodeAllegato == null)
                            continue;
                        // The filename attribute is matched case-insensitively; if several match,
                        // the last one wins.
                        for (int j = 0; j < (nodeAllegato.Attributes.Count); j++)
                        {
                            if (nodeAllegato.Attributes[j].Name.ToLower().Equals("filename"))
                            {
                                item.fileName = nodeAllegato.Attributes[j].Value.Trim();
                            }
                        }
                        // The extension loses its dot and is uppercased: scan.pdf gives PDF.
                        item.tipoFile = Path.GetExtension(item.fileName).ToUpper().Substring(1, Path.GetExtension(item.fileName).Length - 1);
                        item.fileDesrc = node["*[local-name() = 'DocumentType']"] != null ? node["*[local-name() = 'DocumentType']"].InnerText.Trim() : "";
                    }
                    item.fileImgIx = item.GetIndexImageFileType(!string.IsNullOrEmpty(item.tipoFile) ? item.tipoFile : "");
                    // i advances only for items actually added, so Tag equals the item's index in
                    // allAttach even when NSO nodes are skipped.
                    item.Tag = i;
                    ++i;

                    allAttach.Add(item);
                }

                tmpAllegati += "</AllAttach>";
                File.WriteAllText(tmpFileXml, tmpAllegati);
            }

            ///////////////////////////////////////////////
            // PREPARAZIONE DOCUMENTO
            ///////////////////////////////////////////////
            if (wkActn.ToUpper().Equals("X") || wkActn.ToUpper().Equals("S"))
            {
                string xml = "";
                Byte[] xmlBytes = new Byte[0];
                if (fileFromDB)
                {
                    try
                    {
                        // The stream is rewound before each read so that the text and the bytes
                        // both cover the whole document. The bytes are copied before reader.Close,
                        // because closing the StreamReader also closes the underlying stream. A
                        // failure leaves xml empty, which skips rendering and still reaches the
                        // success return.
                        FILEXML_STREAM.Position = 0;
                        StreamReader reader = new StreamReader(FILEXML_STREAM);
                        xml = reader.ReadToEnd();
                        DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_DEBUG, "Letto file da db in StreamReader");
                        System.Diagnostics.Trace.WriteLine("ViewXmlFile - letto file da db in StreamReader");
                        FILEXML_STREAM.Position = 0;
                        xmlBytes = new Byte[FILEXML_STREAM.Length];
                        FILEXML_STREAM.Read(xmlBytes, 0, (int)FILEXML_STREAM.Length);
                        DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_DEBUG, "Letto file da db in byte[]");
                        System.Diagnostics.Trace.WriteLine("ViewXmlFile - letto file da db in byte[]");
                        reader.Close();
                        reader.Dispose();
                    }
                    catch (Exception exc)
                    {
                        xml = "";
                        DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "Eccezione in lettura dello stream xml: " + exc.Message);
                    }
                    FILEXML_STREAM.Dispose();
                }
                else
                {
                    // The text serves only the emptiness test below; the transform receives the
                    // raw bytes.
                    xml = File.ReadAllText(fileXml);
                    xmlBytes = File.ReadAllBytes(fileXml);
                }

                if (!string.IsNullOrEmpty(xml))
                {
                    TextReader reader = null;
                    if (isNSO)
                    {
                        try
                        {
                            // NSO orders use the configured order stylesheet whatever XSL says. If
                            // it cannot be opened, reader stays null and an empty stylesheet goes
                            // to the transform.
                            reader = File.OpenText(MainDllUtl.dataModule.ConfigData.XslOrdNSO.Trim());
                        }
                        catch (Exception exc)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "Eccezione : " + exc.Message);
                            reader = null;
                        }
                    }
                    else
                    {
                        try
                        {
                            // Without an XSL parameter the choice comes from configuration.
                            // AskTypeXsl XSL_CONFIG, or any S request, uses DefaultXsl, so saving
                            // never opens a dialog; XSL_ASK shows the picker. Any other setting,
                            // or a DefaultXsl that matches no case, leaves reader null.
                            if (inXsl == (int)AssoResources.XSL_TYPE.XSL_NOTFOUND)
                            {
                                if (MainDllUtl.dataModule.ConfigData.AskTypeXsl == (int)AssoResources.XSL_TYPE.XSL_CONFIG || wkActn.ToUpper().Equals("S"))
                                {
                                    switch (MainDllUtl.dataModule.ConfigData.DefaultXsl)
                                    {
                                        // Foglio di stile generale
                                        case (int)AssoResources.XSL_TYPE.XSL_ASSOSOFT:
                                            reader = File.OpenText(MainDllUtl.dataModule.ConfigData.XslAssoSoftware.Trim());
                                            break;

                                        case (int)AssoResources.XSL_TYPE.XSL_ADE:
                                            // Il foglio di stile (in base al tipo di fattura)
                                            reader = (fatPASn.Equals("S") ? File.OpenText(MainDllUtl.dataModule.ConfigData.XslAdEPA.Trim()) : File.OpenText(MainDllUtl.dataModule.ConfigData.XslAdE.Trim()));
                                            break;

                                        case (int)AssoResources.XSL_TYPE.XSL_VARHUB:
                                            // Foglio di stile varhub
                                            reader = File.OpenText(MainDllUtl.dataModule.ConfigData.XslVarHub.Trim());
                                            break;

                                        case (int)AssoResources.XSL_TYPE.XSL_CUSTOM:
                                            // Personalizzato dal cliente
                                            reader = File.OpenText(MainDllUtl.dataModule.ConfigData.XslCustom.Trim());
                                            break;
                                    }
                                }
                                else if (MainDllUtl.dataModule.ConfigData.AskTypeXsl == (int)AssoResources.XSL_TYPE.XSL_ASK)
                                {
                                    SelectStyleSheetForm styleSheetForm = new SelectStyleSheetForm(System.Globalization.CultureInfo.CurrentCulture);
                                    styleSheetForm.ShowDialog();
                                    // A negative Retval leaves reader null; the form is disposed
                                    // either way.
                                    if (styleSheetForm.Retval >= 0)
                                    {
                                        switch (styleSheetForm.Retval)
                                        {
                                            // Foglio di stile generale
                                            case (int)AssoResources.XSL_TYPE.XSL_ASSOSOFT:
                                                reader = File.OpenText(MainDllUtl.dataModule.ConfigData.XslAssoSoftware.Trim());
                                                break;

                                            case (int)AssoResources.XSL_TYPE.XSL_ADE:
                                                // Il foglio di stile (in base al tipo di fattura)
                                                reader = (fatPASn.Equals("S") ? File.OpenText(MainDllUtl.dataModule.ConfigData.XslAdEPA.Trim()) : File.OpenText(MainDllUtl.dataModule.ConfigData.XslAdE.Trim()));
                                                break;

                                            case (int)AssoResources.XSL_TYPE.XSL_VARHUB:
                                                // Foglio di stile varhub
                                                reader = File.OpenText(MainDllUtl.dataModule.ConfigData.XslVarHub.Trim());
                                                break;

                                            case (int)AssoResources.XSL_TYPE.XSL_CUSTOM:
                                                // Personalizzato dal cliente
                                                reader = File.OpenText(MainDllUtl.dataModule.ConfigData.XslCustom.Trim());
                                                break;
                                        }
                                    }
                                    styleSheetForm.Dispose();
                                    styleSheetForm = null;
                                }
                            }
                            else if (inXsl == (int)AssoResources.XSL_TYPE.XSL_ASSOSOFT)
                            {
                                // An explicit XSL value reads the stylesheets under the common
                                // data folder built earlier, not the configured paths.
                                reader = File.OpenText(xslAssoFileName.Trim());
                            }
                            else
                            {
                                // Every explicit XSL other than XSL_ASSOSOFT lands here,
                                // XSL_VARHUB and XSL_CUSTOM included, and uses the AdE pair chosen
                                // by fatPASn.
                                if (fatPASn.Equals("S"))
                                    reader = File.OpenText(xslAdEPAFileName.Trim());
                                else
                                    reader = File.OpenText(xslAdEFileName.Trim());
                            }
                        }
                        catch (Exception exc)
                        {
                            // A stylesheet that cannot be opened is logged and leaves reader null,
                            // so the transform below runs with an empty stylesheet.
                            DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "Eccezione : " + exc.Message);
                            reader = null;
                        }
                    }

                    //read all xsl files
                    string xsl = reader != null ? reader.ReadToEnd() : "";
                    if (reader != null)
                    {
                        reader.Close();
                        reader.Dispose();
                    }

                    // Visualizzazione della fattura
                    string err = "";
                    // Xml2Html reports failures through err; any text there ends the call with -4
                    // before the HTML and PDF temporary files exist.
                    string xmlConv = XmlReaderClass.Xml2Html(xsl, xmlBytes, ref err);
                    if (!string.IsNullOrEmpty(err))
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, err);

                        return -4;
                    }
                    if (!string.IsNullOrEmpty(xmlConv))
                    {
                        //write html file
                        string tmpHtml = Path.GetTempFileName().Replace(".tmp", ".html");
                        string tmpPdf = Path.GetTempFileName().Replace(".tmp", ".pdf");

                        System.IO.File.Delete(tmpHtml.Replace(".html", ".tmp"));
                        System.IO.File.Delete(tmpPdf.Replace(".pdf", ".tmp"));

                        System.IO.File.WriteAllText(tmpHtml, xmlConv);

                        //Convert to UTF8 (to allow all char-sets)
                        byte[] utfStrUnicode = Encoding.Unicode.GetBytes(tmpHtml);
                        byte[] utfStrConvert = Encoding.Convert(Encoding.Unicode, Encoding.UTF8, utfStrUnicode);
                        byte[] utfStrUnicode2 = Encoding.Unicode.GetBytes(tmpPdf);
                        byte[] utfStrConvert2 = Encoding.Convert(Encoding.Unicode, Encoding.UTF8, utfStrUnicode2);


                        // A result of 0 means the PDF was written, so the HTML is no longer
                        // needed.
                        if (WkHtmlWrapper.WkHtmlDoConversion(Encoding.UTF8.GetString(utfStrConvert), Encoding.UTF8.GetString(utfStrConvert2)) == 0)
                        {
                            System.IO.File.Delete(tmpHtml);
                            if (wkActn.ToUpper().Equals("S"))
                            {
                                string pdfFile = Path.Combine(Path.GetDirectoryName(fileXml), Path.GetFileName(fileXml).ToUpper().Replace(".XML", ".PDF"));
                                // inserito Try per renderla immune ad altri processi esterni che stanno accedendo al file
                                try
                                {
                                    // S saves the PDF next to the source file, its name
                                    // uppercased with .XML replaced by .PDF; the folder keeps its
                                    // case. It only works when a file name was given.
                                    System.IO.File.Move(tmpPdf, pdfFile);
                                    // After the move, tmpPdf no longer exists, and File.Delete
                                    // does not throw for a missing file. The attachment wrapper is
                                    // removed because S shows nothing.
                                    System.IO.File.Delete(tmpPdf);
                                    System.IO.File.Delete(tmpFileXml);
                                }
                                catch (Exception exc)
                                {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "Salvataggio file pdf: " + pdfFile + " fallito, eccezione: " + exc.Message + " (RetVal = -4)");

                                    return -4;
                                }
                            }
                            // Visualizzazione documento
                            else if (wkActn.ToUpper().Equals("X"))
                            {
                                // The viewer kind follows LocalConfigData.UseWindowsPDFViewer. The
                                // PDF, the attachment flag and list, and the wrapper file path are
                                // passed together with the caller's window handle.
                                ShowPdfClass.ViewPdfAndAttachs(MainDllUtl.dataModule.ConfigData.LocalConfigData.UseWindowsPDFViewer ? ShowPdfClass.ViewerTypeEnum.AS_WINDOWS_VIEWER : ShowPdfClass.ViewerTypeEnum.AS_APP_VIEWER, MainDllUtl.dataModule, tmpPdf, Allegati_SN.Equals("S"), allAttach, tmpFileXml, new IntPtr(parentHandle), true, "Office 2013 Dark Gray");
                            }
                        }
                        else
                        {
                            // A failed conversion and an empty transform result both delete the
                            // attachment wrapper and return -4.
                            DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "Visualizzazione fattura fallita (RetVal = -4)");

                            if (File.Exists(tmpFileXml))
                            {
                                File.Delete(tmpFileXml);
                            }

                            return -4;
                        }
                    }
                    else
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "Visualizzazione fattura fallita (RetVal = -4)");

                        if (File.Exists(tmpFileXml))
                        {
                            File.Delete(tmpFileXml);
                        }

                        return -4;
                    }
                }

            }
            else if (wkActn.ToUpper().Equals("A"))
            {
                if (Allegati_SN.Equals("S"))
                {
                    // The form is shown modeless and, with a nonzero parentHandle, reparented
                    // under the caller's window through SetParent. Show returns at once, so the
                    // method returns 0 while the form stays open.
                    AttachListForm aform = new AttachListForm(MainDllUtl.dataModule, Allegati_SN.Equals("S"), allAttach, tmpFileXml, parentHandle);
                    if (parentHandle > 0)
                    {
                        SetParent(aform.Handle, new IntPtr(parentHandle));
                    }
                    aform.Show();
                }
                else
                {
                    // A on a document without attachments returns -5 and removes the wrapper file,
                    // which was never written.
                    DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_ERROR, "Nessun allegato disponibile (RetVal = -5)");

                    if (File.Exists(tmpFileXml))
                    {
                        File.Delete(tmpFileXml);
                    }

                    return -5;
                }
            }
            // Reached after X, S or A succeed, after an empty XML text skipped rendering, or after
            // any other action once the document has been read.
            DPSLogger.WriteLog(DPSLogger.LogLevel.OBVARIX_DEBUG, "Esecuzione terminata con successo (RetVal = 0)");
            return 0;
        }
    }
}
