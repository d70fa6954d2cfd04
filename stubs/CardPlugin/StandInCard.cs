// Stand-in for a signing smart card (a device): a card plugin for part 019's PluginFactory. When it
// starts it makes an RSA key and a self-signed certificate with the non-repudiation key usage (once
// per process, with BouncyCastle), lists that certificate and signs hashes with the key; it takes
// any PIN. Registered under HKCU\Software\Cyberia\ZapCard\Plugins\<name>, default value
// "CardPlugin.dll" (see README).
using System;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Crypto.Parameters;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;
using ZapCard.plugin;

namespace CardPlugin
{
  public class StandInCard : BasePlugin
  {
    static readonly object made = new object();
    static RSA key;
    static X509Certificate2 certificate;

    public StandInCard(PluginInfo parent) : base(parent) { }

    public override void Initialize()
    {
      ClearError();
      try
      {
        lock (made)
          if (certificate == null)
            MakeKeyAndCertificate();
      }
      catch (Exception ex)
      {
        SetError(ex);
      }
    }

    static void MakeKeyAndCertificate()
    {
      var generator = new RsaKeyPairGenerator();
      generator.Init(new KeyGenerationParameters(new SecureRandom(), 2048));
      AsymmetricCipherKeyPair pair = generator.GenerateKeyPair();

      var name = new X509Name("CN=Firmatario di prova, O=Carta sostitutiva, C=IT");
      var builder = new X509V3CertificateGenerator();
      builder.SetSerialNumber(BigInteger.ValueOf(DateTime.UtcNow.Ticks));
      builder.SetIssuerDN(name);
      builder.SetSubjectDN(name);
      builder.SetNotBefore(DateTime.UtcNow.AddDays(-1));
      builder.SetNotAfter(DateTime.UtcNow.AddYears(2));
      builder.SetPublicKey(pair.Public);
      builder.AddExtension(X509Extensions.KeyUsage, true, new KeyUsage(KeyUsage.NonRepudiation | KeyUsage.DigitalSignature));
      Org.BouncyCastle.X509.X509Certificate cert = builder.Generate(new Asn1SignatureFactory("SHA256WITHRSA", pair.Private));

      key = DotNetUtilities.ToRSA((RsaPrivateCrtKeyParameters)pair.Private);
      certificate = new X509Certificate2(cert.GetEncoded());
    }

    public override void Terminate() { }

    public override X509Certificate2[] EnumCertificates()
    {
      return certificate != null ? new[] { certificate } : new X509Certificate2[0];
    }

    public override X509Certificate2 GetCertificate(int index)
    {
      return index == 0 ? certificate : null;
    }

    /// <summary>Signs a SHA-1, SHA-256 or SHA-512 hash (told apart by its length) with PKCS#1 v1.5.</summary>
    public override byte[] SignHash(string pin, int indxCertificate, byte[] hash)
    {
      ClearError();
      try
      {
        HashAlgorithmName algorithm = hash.Length == 20 ? HashAlgorithmName.SHA1 : hash.Length == 64 ? HashAlgorithmName.SHA512 : HashAlgorithmName.SHA256;
        return key.SignHash(hash, algorithm, RSASignaturePadding.Pkcs1);
      }
      catch (Exception ex)
      {
        SetError(ex);
        return null;
      }
    }
  }
}
