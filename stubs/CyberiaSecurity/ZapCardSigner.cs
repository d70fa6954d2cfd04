// Stand-in for the it.cyberia signing library's card signer (the library is not served): the card
// is reached through part 019's plugins, as PluginInfo lists them under
// HKCU\Software\Cyberia\ZapCard\Plugins. With no card reader here, the inserted card is the first
// enabled plugin that starts without error and holds a certificate.
using System;
using System.Security.Cryptography.X509Certificates;
using ZapCard.plugin;

namespace it.cyberia.security.sign
{
  public class ZapCardSigner
  {
    IZapCardPlugin card;

    public bool CheckCardInserted()
    {
      card = null;
      var plugins = PluginInfo.EnumPlugins();
      if (plugins == null)
        return false;
      foreach (PluginInfo info in plugins.Values)
      {
        var plugin = PluginFactory.Create(info, typeof(IZapCardPlugin)) as IZapCardPlugin;
        if (plugin == null)
          continue;
        plugin.Initialize();
        bool found = plugin.GetLastError() == 0 && plugin.EnumCertificates()?.Length > 0;
        plugin.Terminate();
        if (found)
        {
          card = plugin;
          return true;
        }
      }
      return false;
    }

    public void Connect()
    {
      if (card == null && !CheckCardInserted())
        throw new InvalidOperationException("Nessuna smart card inserita.");
      card.Initialize();
      if (card.GetLastError() != 0)
        throw new InvalidOperationException(card.GetLastErrorMessage());
    }

    public void Disconnect()
    {
      if (card != null)
        card.Terminate();
    }

    public X509Certificate2[] EnumCertificates()
    {
      X509Certificate2[] certs = card.EnumCertificates();
      if (card.GetLastError() != 0)
        throw new InvalidOperationException(card.GetLastErrorMessage());
      return certs;
    }
  }

  /// <summary>What a signature needs: the card PIN, the signer's certificate and the options.</summary>
  public class SignatureRequest
  {
    public SignatureRequest(string pin, X509Certificate2 certificate)
    {
      Pin = pin;
      Certificate = certificate;
    }

    public string Pin { get; private set; }
    public X509Certificate2 Certificate { get; private set; }
    public bool AddSigningTime { get; set; }
    public bool UseCADES { get; set; }
  }
}

namespace it.cyberia.security.sign.common
{
  public enum Pkcs7Result { Success = 0, InvalidFailure = 1 }
}
