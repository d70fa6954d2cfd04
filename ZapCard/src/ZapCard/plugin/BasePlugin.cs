/*
 * Provides the shared base for card plugins. Subclasses implement certificate listing, hash
 * signing and the Initialize/Terminate calls. This class keeps the last error as a code, a
 * sub-code and an optional exception. Subclasses call SetError or ClearError around their work,
 * and callers read the result through GetLastError or GetLastErrorMessage. Property reads and
 * writes go to the PluginInfo given to the constructor, so settings come from that plugin's
 * registry entry and are written back to it.
 */
using System;

using it.cyberia.util.log;
using Microsoft.Win32;

using System.Security.Cryptography.X509Certificates;


namespace ZapCard.plugin
{
	public abstract class BasePlugin : IZapCardPlugin {
		private PluginInfo m_Parent = null;
		private ZapCardPluginError m_Error = ZapCardPluginError.Ok;
		private int m_ErrorSubCode = 0;
		private Exception m_Exception = null;


		public abstract X509Certificate2[] EnumCertificates();
		public abstract X509Certificate2 GetCertificate(int index);
		public abstract byte[] SignHash(string pin, int indxCertificate, byte[] hash);

		public abstract void Initialize();
		public abstract void Terminate();

		protected PluginInfo	Parent		{ get { return m_Parent;} }

		public ZapCardPluginError	Error		{ get { return m_Error; } }
		public int					ErrorSubCode { get { return m_ErrorSubCode; } }
		public Exception		Exception { get { return m_Exception; } }

		protected void ClearError()
		{
			m_Error = ZapCardPluginError.Ok;
			m_ErrorSubCode = 0;
			m_Exception = null;
		}

		protected void SetError(Exception ex)
		{
			SetError(ZapCardPluginError.GenericError, ex);
		}

		protected void SetError(ZapCardPluginError error)
		{
			SetError(error, 0, null);
		}

		protected void SetError(ZapCardPluginError error, Exception ex) {
			SetError(error, 0, ex);
		}
		
		protected void SetError(ZapCardPluginError error, int errorSubCode) {
			SetError(error, errorSubCode, null);
		}
		
		/// <summary>
		/// Every SetError overload ends here. The shorter overloads pass sub-code 0 and no
		/// exception, so an exception from an earlier error does not survive a new one.
		/// </summary>
		protected void SetError(ZapCardPluginError error, int errorSubCode, Exception ex)
		{
			m_Error = error;
			m_ErrorSubCode = errorSubCode;
			m_Exception = ex;
		}


		protected BasePlugin(PluginInfo parent) {
			m_Parent = parent;
			ClearError();
		}

		/// <summary>
		/// Goes through PluginInfo.WriteProperty, which updates the cached value and the registry.
		/// A false result means the root key or subkey was missing or the registry write failed.
		/// </summary>
		protected bool WriteProperty(string propName, object propValue) {
			return m_Parent.WriteProperty(propName, propValue);
		}

		protected object ReadProperty(string propName, object defaultValue) {
			return m_Parent.GetProperty(propName, defaultValue);
		}

		public int GetLastError() {
			return (int)m_Error;
		}

		/// <summary>
		/// The enum name is printed, not its number: SetError(NoReaders, 5) gives "NoReaders-5". A
		/// stored exception is appended in full between BEGIN and END marker lines.
		/// </summary>
		public String GetLastErrorMessage() {
			String buf = String.Format("{0}-{1}", m_Error, m_ErrorSubCode);
			
			
			if(m_Exception != null)
				buf = String.Format("{0}{1}--- BEGIN EXCEPTION ---{1}{2}{1}--- END EXCEPTION ---", buf, Environment.NewLine, m_Exception);


			return buf;
		}
	}
}
