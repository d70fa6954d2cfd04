/*
 * Defines what a card plugin offers: listing certificates and fetching one by index, signing a
 * hash with a PIN, reporting its last error, and initialize and terminate calls.
 */
using System.Security.Cryptography.X509Certificates;

namespace ZapCard.plugin
{
	public enum ZapCardPluginError {
		Ok = 0,
		NoReaders = 1,
		GenericError = 0xFF,
	}
	
	public interface IZapCardPlugin {
		X509Certificate2[] EnumCertificates();
		X509Certificate2 GetCertificate(int index);
		byte[] SignHash(string pin, int indxCertificate, byte[] hash);


		int GetLastError();
		string GetLastErrorMessage();
		
		void Initialize();
		void Terminate();
	}
}
