/*
 * Holds one invoice-mail index record as public string fields and saves it to or loads it from an
 * XML file with XmlSerializer. Clear sets every field to its default and is run by the
 * constructor, so a new instance starts blank and valid. Both file methods catch their own
 * exceptions and report failure through status fields that GetErrorMsg and IsValid read. Dispose
 * releases the one handle the object owns.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Xml;
using System.Xml.Serialization;
using System.Data.SQLite;
using DPSDataBase;

namespace AlmeDex.OBVARIX.DashBoard.Common {
	public class CXmlIndexFileBase: IDisposable {
		[DllImport("kernel32.dll", SetLastError=true)]
		private static extern bool SetStdHandle(StdHandle nStdHandle, IntPtr hHandle);
		
		/// <summary>
		/// XmlSerializer writes and reads only these public fields; the protected isValid and
		/// exceptMsg are never stored in the file.
		/// </summary>
		public string FileName;
		public string MailSubject;
		public string MailReceivedDate;
		public string InvoiceNumber;
		public string InvoiceDate;
		public string DocumentType;
		public string IdHub;
		public string AttachName;
		public string AttachDescr;
		public string RegIVA;
		public string StatoFat;
		public string NumMovCo;
		public string NumTesDoc;
		public string ExtKey;
		protected bool isValid;
		protected string exceptMsg;
		
		System.Runtime.InteropServices.SafeHandle handle = new Microsoft.Win32.SafeHandles.SafeFileHandle(IntPtr.Zero, true);
		private bool disposed = false;
		private enum StdHandle
		{
			Input = -10, Output = -11, Error = -12
		}
		#region IDisposable implementation
		public void	Dispose() {
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		/// <summary>
		/// The disposed flag makes repeated calls do nothing, and the handle is released only when
		/// called from Dispose(), not with disposing false.
		/// </summary>
		protected virtual void Dispose(bool disposing) {
		    if (disposed)
		        return;
		
		    if (disposing) {
		        handle.Dispose();
		    }
		
		    disposed = true;
		}
		#endregion
		
		public CXmlIndexFileBase() {
			Clear();
		}
		
		public void Clear() {
			FileName="";
			MailSubject="";
			MailReceivedDate="";
			InvoiceNumber="";
			InvoiceDate="";
			DocumentType="";
			IdHub="";
			AttachName="";
			AttachDescr="";
			RegIVA="";
			StatoFat="00000000";
			NumMovCo="";
			NumTesDoc="";
			ExtKey="";
			// Clear also resets the status, so the object reports valid with no error message.
			isValid=true;
			exceptMsg="";
		}
		
		/// <summary>
		/// Returns true once the XML is written; on any exception it returns false, leaves isValid
		/// unchanged and keeps the message for GetErrorMsg.
		/// </summary>
		public bool SerializzaBase(string datafile) {
			exceptMsg="";
			try {
				string dir=Path.GetDirectoryName(datafile);
				if(!Directory.Exists(dir)) {Directory.CreateDirectory(dir);}
				TextWriter WriteFileStream = new StreamWriter(datafile); 
				XmlSerializer x = new XmlSerializer(typeof(CXmlIndexFileBase)); 
				x.Serialize(WriteFileStream,this);
				WriteFileStream.Close(); 
				return true; 
			}
			catch (Exception e) {
				exceptMsg=e.Message;
				return false;
			}
		}
		
		public CXmlIndexFileBase DeserializzaBase(string datafile) {
			try {
				using (FileStream fs = new FileStream(datafile, FileMode.Open))
				using (XmlReader reader = new XmlTextReader(fs) { XmlResolver = null }) {
				XmlSerializer ser = new XmlSerializer(typeof(CXmlIndexFileBase));

				// On success a new instance is returned and this one is left untouched; its status
				// comes from its own constructor, so it reports valid.
				CXmlIndexFileBase fe = (CXmlIndexFileBase) ser.Deserialize(reader);
				reader.Close();
				fs.Close();
				
				return fe;
				}
			}
			catch (Exception e) {
				// On failure this instance is cleared, marked invalid and returned, so callers
				// should check IsValid on whatever object comes back.
				Clear();
				isValid=false;
				exceptMsg=e.Message;
				return this;
			}
		}
		
		public string GetErrorMsg() {
			return exceptMsg;
		}
		
		public bool IsValid() {
			return isValid;
		}
	}
}
