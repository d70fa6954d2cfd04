/*
 * Tests invoice schema validation, HTML and PDF rendering, reading XML out of a signed .p7m file,
 * and card signing through XmlValidator, XmlReaderClass and CSignTools, with schema and stylesheet
 * paths taken from CConfigData. xUnit builds a new instance per test, so each test gets its own
 * work directory, and Dispose removes it together with the card plugin registry key the licence
 * test writes. Signed data comes from MakeSigner, which builds a self-signed certificate on each
 * call.
 */
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.Pkcs;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Windows.Forms;
using AlmeDex.OBVARIX.DashBoard.Common;
using Microsoft.Win32;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;
using Xunit;

namespace CsTests
{
  /// <summary>Invoice validation, view and PDF, signed files and card signing, through 002's
  /// XmlValidator, XmlReaderClass and CSignTools with the schemas and stylesheets installed where
  /// CConfigData looks for them (.ci/run installs them).</summary>
  [Collection("ZapCard plugins")]
  public class XmlTests : IDisposable
  {
    const string CardKey = @"Software\Cyberia\ZapCard\Plugins\StandInCard";

    /// <summary>
    /// Totals agree: one line of 100.00 at 22.00 percent gives tax 22.00 and ImportoTotaleDocumento
    /// 122.00; the accented description checks that UTF-8 text survives each path.
    /// </summary>
    internal const string Invoice = @"<?xml version=""1.0"" encoding=""UTF-8""?>
<p:FatturaElettronica versione=""FPR12"" xmlns:p=""http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2"">
<FatturaElettronicaHeader>
<DatiTrasmissione><IdTrasmittente><IdPaese>IT</IdPaese><IdCodice>01234567890</IdCodice></IdTrasmittente>
<ProgressivoInvio>00001</ProgressivoInvio><FormatoTrasmissione>FPR12</FormatoTrasmissione><CodiceDestinatario>0000000</CodiceDestinatario></DatiTrasmissione>
<CedentePrestatore><DatiAnagrafici><IdFiscaleIVA><IdPaese>IT</IdPaese><IdCodice>01234567890</IdCodice></IdFiscaleIVA>
<Anagrafica><Denominazione>Rossi Forniture Srl</Denominazione></Anagrafica><RegimeFiscale>RF01</RegimeFiscale></DatiAnagrafici>
<Sede><Indirizzo>Via Roma 1</Indirizzo><CAP>20100</CAP><Comune>Milano</Comune><Provincia>MI</Provincia><Nazione>IT</Nazione></Sede></CedentePrestatore>
<CessionarioCommittente><DatiAnagrafici><CodiceFiscale>BNCLRA80A41H501X</CodiceFiscale><Anagrafica><Nome>Laura</Nome><Cognome>Bianchi</Cognome></Anagrafica></DatiAnagrafici>
<Sede><Indirizzo>Via Po 2</Indirizzo><CAP>00100</CAP><Comune>Roma</Comune><Nazione>IT</Nazione></Sede></CessionarioCommittente>
</FatturaElettronicaHeader>
<FatturaElettronicaBody>
<DatiGenerali><DatiGeneraliDocumento><TipoDocumento>TD01</TipoDocumento><Divisa>EUR</Divisa><Data>2024-03-15</Data><Numero>FT-7</Numero>
<ImportoTotaleDocumento>122.00</ImportoTotaleDocumento></DatiGeneraliDocumento></DatiGenerali>
<DatiBeniServizi><DettaglioLinee><NumeroLinea>1</NumeroLinea><Descrizione>Consulenza di qualità</Descrizione><PrezzoUnitario>100.00</PrezzoUnitario>
<PrezzoTotale>100.00</PrezzoTotale><AliquotaIVA>22.00</AliquotaIVA></DettaglioLinee>
<DatiRiepilogo><AliquotaIVA>22.00</AliquotaIVA><ImponibileImporto>100.00</ImponibileImporto><Imposta>22.00</Imposta><EsigibilitaIVA>I</EsigibilitaIVA></DatiRiepilogo></DatiBeniServizi>
</FatturaElettronicaBody>
</p:FatturaElettronica>";

    readonly DataModule.CConfigData config = new DataModule.CConfigData();
    /// <summary>
    /// A GUID suffix gives each test instance its own directory, so parallel or leftover runs do
    /// not share files.
    /// </summary>
    readonly string work = Path.Combine(Path.GetTempPath(), "XmlTests-" + Guid.NewGuid().ToString("N"));

    public XmlTests()
    {
      Directory.CreateDirectory(work);
    }

    public void Dispose()
    {
      // Passing false means tests that never created the key do not fail on cleanup.
      Registry.CurrentUser.DeleteSubKeyTree(CardKey, false);
      Directory.Delete(work, true);
    }

    [Fact]
    public void ValidInvoicePassesTheFatturaPASchema()
    {
      var validator = new XmlValidator();

      Assert.Equal(0, validator.Validate(Invoice, config.XsdAdE, config.XsdSigCore));
      // An empty message, not null, is what a clean validation is expected to leave.
      Assert.Equal("", validator.GetErrorMsg());
    }

    [Fact]
    public void InvoiceWithoutItsNumberFailsNamingTheElement()
    {
      var validator = new XmlValidator();

      // Dropping the required Numero element must make Validate return 2 and name the element in
      // its message.
      int result = validator.Validate(Invoice.Replace("<Numero>FT-7</Numero>", ""), config.XsdAdE, config.XsdSigCore);

      Assert.Equal(2, result);
      Assert.Contains("Numero", validator.GetErrorMsg());
    }

    [Fact]
    public void ViewGivesHtmlWithNumberAndTotalAndAPdf()
    {
      string xsl = File.ReadAllText(config.XslAdE);
      string error = null;

      // error is passed by ref and is expected back as an empty string on success.
      string html = XmlReaderClass.Xml2Html(xsl, Encoding.UTF8.GetBytes(Invoice), ref error);

      Assert.Equal("", error);
      Assert.Contains("FT-7", html);
      Assert.Contains("122.00", html);
      Assert.Contains("Consulenza di qualità", html);

      MemoryStream pdf = XmlReaderClass.GetPdfFromXmlByXsl(xsl, Invoice, ref error);
      Assert.Equal("", error);
      Assert.NotNull(pdf);
      // The first four bytes of a PDF file are always the %PDF header.
      Assert.Equal("%PDF", Encoding.ASCII.GetString(pdf.ToArray(), 0, 4));
    }

    [Fact]
    public void XmlReadOutOfASignedFileEqualsTheOriginal()
    {
      // Passing false makes the signature attached, so the .p7m carries the invoice bytes that
      // GetXmlContent must extract.
      var signed = new SignedCms(new ContentInfo(Encoding.UTF8.GetBytes(Invoice)), false);
      signed.ComputeSignature(new CmsSigner(MakeSigner()));
      string p7m = Path.Combine(work, "IT01234567890_00001.xml.p7m");
      File.WriteAllBytes(p7m, signed.Encode());

      Assert.Equal(0, CSignTools.GetXmlContent(p7m, out string xml, out string encoding));
      // Exact equality checks that extraction adds or drops nothing, including the accented
      // character.
      Assert.Equal(Invoice, xml);
      Assert.Equal("UTF-8", encoding);
    }

    [Fact]
    public void SigningAMissingFileReturnsMinusOne()
    {
      var tools = new CSignTools(null);
      byte[] p7m = null;

      // A missing input must give -1 and an error naming the file.
      Assert.Equal(-1, tools.SignFileZapCard(Path.Combine(work, "missing.xml"), ref p7m));
      Assert.Contains("missing.xml", tools.lastError);
    }

    [Fact]
    public void SigningWithTheCardIsRefusedByTheLicence()
    {
      using (RegistryKey key = Registry.CurrentUser.CreateSubKey(CardKey))
        key.SetValue("", "CardPlugin.dll");
      string file = Path.Combine(work, "fattura.xml");
      File.WriteAllText(file, Invoice);
      var tools = new CSignTools(null);
      // Starts non-null so the final Assert.Null shows SignFileZapCard cleared it.
      byte[] p7m = new byte[0];
      EventHandler enterPin = null;
      // Runs at each idle moment until the PIN dialog is visible, then unhooks itself, types the
      // PIN into its only text box and presses its accept button.
      enterPin = (sender, e) =>
      {
        SignReqPinStd form = Application.OpenForms.OfType<SignReqPinStd>().FirstOrDefault();
        if (form == null || !form.Visible)
          return;
        Application.Idle -= enterPin;
        form.Controls.OfType<TextBox>().Single().Text = "12345678";
        ((Button)form.AcceptButton).PerformClick();
      };
      Application.Idle += enterPin;

      int result = tools.SignFileZapCard(file, ref p7m);

      // Removed again in case the dialog never appeared, so the handler does not outlive the test.
      Application.Idle -= enterPin;
      // -2 with a message containing Licenza is the refusal expected after the PIN is entered.
      Assert.Equal(-2, result);
      Assert.Contains("Licenza", tools.lastError);
      Assert.Null(p7m);
    }

    /// <summary>A certificate with its private key, for SignedCms (made as a PKCS#12 file, the
    /// form Mono imports a private key from).</summary>
    static X509Certificate2 MakeSigner()
    {
      var generator = new RsaKeyPairGenerator();
      generator.Init(new KeyGenerationParameters(new SecureRandom(), 2048));
      AsymmetricCipherKeyPair pair = generator.GenerateKeyPair();
      var name = new X509Name("CN=Rossi Forniture Srl");
      var builder = new X509V3CertificateGenerator();
      builder.SetSerialNumber(BigInteger.One);
      builder.SetIssuerDN(name);
      builder.SetSubjectDN(name);
      // Valid from a day before to a day after now, so the certificate is current when the
      // signature is computed.
      builder.SetNotBefore(DateTime.UtcNow.AddDays(-1));
      builder.SetNotAfter(DateTime.UtcNow.AddDays(1));
      builder.SetPublicKey(pair.Public);
      var certificate = builder.Generate(new Asn1SignatureFactory("SHA256WITHRSA", pair.Private));

      // The same password is used to save and to load the PKCS#12 data below; a mismatch would
      // fail the import.
      Pkcs12Store store = new Pkcs12StoreBuilder().SetCertAlgorithm(Org.BouncyCastle.Asn1.Pkcs.PkcsObjectIdentifiers.PbeWithShaAnd3KeyTripleDesCbc).Build();
      store.SetKeyEntry("signer", new AsymmetricKeyEntry(pair.Private), new[] { new X509CertificateEntry(certificate) });
      var pfx = new MemoryStream();
      store.Save(pfx, "test".ToCharArray(), new SecureRandom());
      return new X509Certificate2(pfx.ToArray(), "test");
    }
  }
}
