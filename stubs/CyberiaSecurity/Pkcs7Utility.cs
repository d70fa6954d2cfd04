// Stand-in for the it.cyberia signing library's PKCS#7 utility and licence (the library is not
// served). Reading the content of a signed file is real CMS work (SignedCms); signing is a licensed
// operation, and this stand-in's licence accepts no key, so every signature is refused with a
// message that says so.
using System;
using System.IO;
using System.Security.Cryptography.Pkcs;
using it.cyberia.security.sign;
using it.cyberia.security.sign.common;

namespace it.cyberia.security.utility
{
  public static class Pkcs7Utility
  {
    public static string LastErrorMessage { get; private set; } = "";

    /// <summary>Writes the content of the PKCS#7 (DER) file p7mFile to outFile.</summary>
    public static bool ExtractDataFromPkcs7(string p7mFile, string outFile)
    {
      LastErrorMessage = "";
      try
      {
        var cms = new SignedCms();
        cms.Decode(File.ReadAllBytes(p7mFile));
        File.WriteAllBytes(outFile, cms.ContentInfo.Content);
        return true;
      }
      catch (Exception e)
      {
        LastErrorMessage = e.Message;
        return false;
      }
    }

    /// <summary>Signing is licensed, and no key activates this stand-in's licence (License.Activate):
    /// it ends in the library's failure result, with the reason in LastErrorMessage.</summary>
    public static Pkcs7Result CreatePkcs7(string inFile, string outFile, SignatureRequest request)
    {
      LastErrorMessage = "Licenza della libreria di firma non attivata: firma non eseguita.";
      return Pkcs7Result.InvalidFailure;
    }
  }

  /// <summary>The library's licence: this stand-in knows no valid key and refuses every one.</summary>
  public static class License
  {
    public static bool Activate(string licenseKey)
    {
      return false;
    }
  }
}
