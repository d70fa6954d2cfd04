/*
 * Signs files with a smart card into CAdES PKCS#7 data and reads the declared encoding of XML
 * files, plain or signed. The static helpers share one way of parsing the encoding name out of the
 * XML declaration. They use it to return raw or re-encoded bytes, or to unwrap a signed file into
 * a temporary file and read its text. An instance keeps the PIN entered through a dialog in
 * ZapCardPin, so later signings on the same instance don't prompt again. SignFileZapCard checks
 * the file and the card, then SignByZap reads a certificate from the card and produces the signed
 * bytes through a temporary file. Failures come back as return codes, with the message in
 * lastError and the logs.
 */
using System;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.IO;
using it.cyberia.security.sign;
using it.cyberia.security.sign.common;
using it.cyberia.security.utility;
using AlmeDex.OBVARIX.Logger;

using System.Diagnostics;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    public class CSignTools
    {
        /// <summary>
        /// Signer used to check that a card is inserted, to connect and to list the card's
        /// certificates.
        /// </summary>
        ZapCardSigner Card;
        /// <summary>
        /// Message of the current call's failure; SignFileZapCard sets it to null once the source
        /// file is found, so an older message never shows up after a later failure.
        /// </summary>
        public string lastError;
        /// <summary>
        /// Empty means no PIN is known, so SignByZap prompts for one; it is cleared again only when
        /// building the signature request throws.
        /// </summary>
        string ZapCardPin = "";
        /// <summary>
        /// Parent window for the PIN dialog; when null, the dialog is shown without an owner.
        /// </summary>
        Form Owner;

        /// <summary>
        /// Returns the declared encoding in upper case. Returns "" when the text "encoding" doesn't
        /// appear or when reading or parsing throws; the exception is logged.
        /// </summary>
        public static string GetXmlFileEncoding(string file)
        {
            try
            {
                string encoding = "";
                string xml = System.IO.File.ReadAllText(file);
                if (xml.IndexOf("encoding") >= 0)
                {
                    // Takes the text between "encoding" and the first "?>". For example,
                    // encoding="utf-8"?> gives ="utf-8" after Trim.
                    encoding = xml.Substring(xml.IndexOf("encoding") + 8, xml.IndexOf("?>") - xml.IndexOf("encoding") - 8).Trim();

                    var charWithIndex = encoding.Select((c, i) => new { Char = c, Index = i });
               
                    // Finds the second double quote, the one that closes the value. In ="utf-8"
                    // that is at index 7.
                    var firstMatch = charWithIndex.Where(item => item.Char == '\"').Skip(1).FirstOrDefault();

                    if (firstMatch != null)
                    {
                        // Skips the '=' and the opening quote. Substring(2, 7 - 2) gives utf-8,
                        // which becomes UTF-8.
                        encoding = encoding.Substring(2, firstMatch.Index-2).ToUpper();
                    }
                    else
                    {
                        // This branch handles values without a second double quote, such as
                        // ='utf-8'. It drops two leading characters and keeps the text up to the closing quote.
                        encoding = encoding.Substring(2).Split('\'')[0].ToUpper();
                    }
                }
                return encoding;
            }
            catch (Exception e)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore reperendo l'encoding del file xml : " + e.Message);
            }
            
            return "";
        }

        /// <summary>
        /// Returns the file's bytes and sets encoding to the declared name, or "" when there is
        /// none.
        /// </summary>
        public static byte[] GetXmlFileByteByEncoding(string file , out string encoding)
        {
            encoding = "";
            try
            {
                string xml = System.IO.File.ReadAllText(file);
                if (xml.IndexOf("encoding") >= 0)
                {
                    encoding = xml.Substring(xml.IndexOf("encoding") + 8, xml.IndexOf("?>") - xml.IndexOf("encoding") - 8).Trim();

                    var charWithIndex = encoding.Select((c, i) => new { Char = c, Index = i });

                    var firstMatch = charWithIndex.Where(item => item.Char == '\"').Skip(1).FirstOrDefault();

                    if (firstMatch != null)
                    {
                        encoding = encoding.Substring(2, firstMatch.Index - 2).ToUpper();
                    }
                    else
                    {
                        encoding = encoding.Substring(2).Split('\'')[0].ToUpper();
                    }
                }
                // The name is already upper case, so a file declaring utf-8 lands here too. It
                // takes the raw-bytes branch, as does a file with no declaration.
                if (!string.IsNullOrEmpty(encoding) && !encoding.Equals("UTF-8"))
                {
                    // Encoding.GetEncoding throws for an unknown name. The catch below then
                    // returns an empty array.
                    var enc = System.Text.Encoding.GetEncoding(encoding);

                    xml = System.IO.File.ReadAllText(file, enc);
                        
                    // The text is decoded with the declared encoding and encoded back with the
                    // same encoding.
                    return enc.GetBytes(xml);                        
                }
                else
                {
                    return System.IO.File.ReadAllBytes(file);
                }
            }
            catch (Exception e)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore leggendo il file xml : " + e.Message);
            }

            // Reached only after an exception. By then encoding may already hold the parsed name.
            return new Byte[] {};
        }

        /// <summary>
        /// Extracts the signed content of a PKCS#7 file and reads it as text. Returns 0 on success,
        /// -2 when extraction reports failure and -1 when anything throws.
        /// </summary>
        public static int GetXmlContent(string p7mfile, out string xmlContent, out string encoding)
        {
            xmlContent = "";
            // Default kept when the content has no encoding declaration.
            encoding = "UTF-8";
            
            try
            {
                // Path.GetTempFileName creates an empty file; the extraction writes the content
                // into it.
                string ftmp = Path.GetTempFileName();

                if (Pkcs7Utility.ExtractDataFromPkcs7(p7mfile, ftmp) == true)
                {
                    xmlContent = File.ReadAllText(ftmp);
                    if (xmlContent.IndexOf("encoding") >= 0)
                    {
                        encoding = xmlContent.Substring(xmlContent.IndexOf("encoding") + 8, xmlContent.IndexOf("?>") - xmlContent.IndexOf("encoding") - 8).Trim();

                        var charWithIndex = encoding.Select((c, i) => new { Char = c, Index = i });

                        var firstMatch = charWithIndex.Where(item => item.Char == '\"').Skip(1).FirstOrDefault();

                        if (firstMatch != null)
                        {
                            encoding = encoding.Substring(2, firstMatch.Index - 2).ToUpper();
                        }
                        else
                        {
                            encoding = encoding.Substring(2).Split('\'')[0].ToUpper();
                        }
                    }

                    // Only a declared encoding other than UTF-8 causes a second read with that
                    // encoding.
                    if (!encoding.Equals("UTF-8"))
                    {
                        var enc = System.Text.Encoding.GetEncoding(encoding);

                        xmlContent = File.ReadAllText(ftmp, enc);
                    }

                    File.Delete(ftmp);

                    return 0;
                }
                else
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore extractdatafrompcks7 : " + Pkcs7Utility.LastErrorMessage);
                    return -2;
                }
            }
            catch (Exception e)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore extractdatafrompcks7 : " + e.Message);
                xmlContent = "";
                return -1;
            }
        }


        /// <summary>
        /// Activates the signing library before the signer is created, starts with no PIN and keeps
        /// owner for the PIN dialog.
        /// </summary>
        public CSignTools(Form owner = null)
        {
            License.Activate("YOUR_LICENSE_KEY");
            Card = new ZapCardSigner();
            ZapCardPin = "";
            Owner = owner;

            DPSLogger.AttachToLogger();
        }


        public int SignFileZapCard(string source_fname, ref byte[] p7mFile)
        {
            if (!File.Exists(source_fname))
            {
                lastError = "Il file " + source_fname + " non esiste.";
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, lastError);

                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] SignFileZapCard - " + lastError);
                return -1;
            }

            lastError = null;

            // The card check comes before SignByZap, so no PIN prompt appears when no card is
            // inserted.
            if (!Card.CheckCardInserted())
            {
                lastError = "SmartCard non disponibile.";
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, lastError);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] SignFileZapCard - " + lastError);

                return -3;
            }

            if (SignByZap(source_fname, ref p7mFile) == Pkcs7Result.Success)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Return ok");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] SignFileZapCard - retun ok");
                return 0;
            }
            else
            {
                // Keeps the message that SignByZap set, if any, and otherwise falls back to the
                // library's last error.
                if (String.IsNullOrEmpty(lastError))
                {
                    lastError = Pkcs7Utility.LastErrorMessage;
                }
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore : " + lastError);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] SignFileZapCard - Errore : " + Pkcs7Utility.LastErrorMessage);
            }

            // -2 means signing failed; -1 is a missing file and -3 a missing card.
            return -2;
        }


        /// <summary>
        /// Prompts for the PIN when none is cached, picks a certificate from the card and signs
        /// inFileName. On success p7mFile holds the signed bytes; on failure it returns
        /// InvalidFailure or the library's result.
        /// </summary>
        private Pkcs7Result SignByZap(string inFileName, ref byte[] p7mFile)
        {
            // if the pin isn't setted call me
            if (String.IsNullOrEmpty(ZapCardPin))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Pin non inserito, richiesta via form");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] SignByZap - Pin non inserito, richiesta via form");

                SignReqPinStd p_frm = new SignReqPinStd(Owner);

                // Modal dialog; only OK stores the PIN.
                if ((Owner!=null ? p_frm.ShowDialog(Owner) : p_frm.ShowDialog()) == DialogResult.OK)
                {
                    ZapCardPin = p_frm.Pin;
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Pin inserito correttamente");
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] SignByZap - pin inserito correttamente");
                }
                else
                {
                    lastError = "PIN non disponibile. Operazione terminata.";
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, lastError);
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] SignByZap - " + lastError);
                    // A cancelled dialog leaves ZapCardPin empty, so the next call prompts again.
                    return Pkcs7Result.InvalidFailure;
                }
            }

            X509Certificate2 cert;
            try
            {
                // Read the certificate used to sign the file
                Card.Connect();
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Card connected");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] SignByZap - card connected");

                var certs = Card.EnumCertificates();
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Find " + certs.Length + " certificates");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] SignByZap - Find " + certs.Length + " certificates");

                // select cert with nonrepudiation
                cert = certs[0];
                // One-based counter, used only in log lines.
                int index = 1;
                // A certificate whose Key Usage has NonRepudiation replaces the current choice. So
                // the last such certificate wins, and the first one stays when none has it. An
                // empty list throws at certs[0] and ends in the catch below.
                foreach (var certificate in certs)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Cert[" + index + "] = " + certificate.FriendlyName);
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] SignByZap - Cert[" + index + "] = " + certificate.FriendlyName);

                    var extEnum = certificate.Extensions.GetEnumerator();

                    while (extEnum.MoveNext())
                    {
                        X509Extension ext = extEnum.Current;

                        if (ext.Oid.FriendlyName == "Key Usage")
                        {
                            if ((((X509KeyUsageExtension)ext).KeyUsages & X509KeyUsageFlags.NonRepudiation) != 0)
                            {
                                cert = certificate;
                            }
                        }
                    }

                    index++;
                }

                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Selected certificate = " + cert.FriendlyName);

                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Certificato letto");

                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] SignByZap - Selected certificate = " + cert.FriendlyName);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] SignByZap - certificato letto");

            }
            catch (Exception e)
            {
                lastError = "Connessione/lettura certificato fallita : " + e.Message;
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore " + lastError);

                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] SignByZap - errore " + lastError);

                return Pkcs7Result.InvalidFailure;
            }
            finally
            {
                // Runs on both paths, so the card is disconnected before signing. The signing
                // itself works from the PIN and the certificate given to SignatureRequest.
                Card.Disconnect();
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Card disconnect");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] SignByZap - card disconnect");
            }

            // Initialize the structure
            SignatureRequest request = null;
            try
            {
                request = new SignatureRequest(ZapCardPin, cert);
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SignatureRequest eseguita");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] SignByZap - SignatureRequest eseguita");
            }
            catch (Exception e)
            {
                lastError = "Errore lettura carta : " + e.Message;
                // Clears the cached PIN, for example after a wrong PIN, so the next call prompts
                // again.
                ZapCardPin = "";
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "SignatureRequest error : " + e.Message);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] SignByZap - SignatureRequest error : " + e.Message);
                return Pkcs7Result.InvalidFailure;
            }

            // Adds a signing-time attribute and produces CAdES output.
            request.AddSigningTime = true;
            request.UseCADES = true;

            // Builds the output path from a new temporary name by changing its extension.
            string outFilename = Path.GetTempFileName().Replace(".tmp", ".xml.p7m");

            // Stays null unless CreatePkcs7 succeeds.
            p7mFile = null;
            try
            {
                Pkcs7Result ret = Pkcs7Utility.CreatePkcs7(inFileName, outFilename, request);
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Funzione firma eseguita, ret = " + ret);

                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] SignByZap - funzione firma eseguita, ret = " + ret);

                if (ret == Pkcs7Result.Success)
                {
                    // load the signed file in memory
                    p7mFile = File.ReadAllBytes(outFilename);
                }

                File.Delete(outFilename);

                return ret;
            }
            catch (Exception e)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Funzione firma errore : " + e.Message);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] SignByZap - funzione firma errore : " + e.Message);
            }

            // Reached only when signing throws; p7mFile is null then.
            return Pkcs7Result.InvalidFailure;
        }
    }
}
