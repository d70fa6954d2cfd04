/*
 * A card plugin with nothing in it: no certificates to list, null for any certificate or signature
 * request, and empty setup and teardown.
 */
using System.Security.Cryptography.X509Certificates;
using ZapCard.plugin;

namespace TestPlugin
{
  public class TestCardPlugin : BasePlugin
  {
    public TestCardPlugin(PluginInfo parent) : base(parent) { }
    public override X509Certificate2[] EnumCertificates() { return new X509Certificate2[0]; }
    public override X509Certificate2 GetCertificate(int index) { return null; }
    public override byte[] SignHash(string pin, int indxCertificate, byte[] hash) { return null; }
    public override void Initialize() { }
    public override void Terminate() { }
  }
}
