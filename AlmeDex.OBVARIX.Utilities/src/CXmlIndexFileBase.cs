/*
 * Holds one index record as public string fields and moves it to and from an XML file with
 * XmlSerializer. The constructor and Clear give every field its default. SerializzaBase writes the
 * current instance, and DeserializzaBase reads one back, returning either a new instance or this
 * instance marked invalid. Errors are caught rather than thrown, so callers read IsValid and
 * GetErrorMsg afterwards.
 */
using System;
using System.Xml.Serialization;
using System.Xml;
using System.IO;
using System.Runtime.InteropServices;
using Microsoft.Win32.SafeHandles;

namespace AlmeDex.OBVARIX.Utilities
{
	public class CXmlIndexFileBase : IDisposable
	{
        #region Attributi
        private bool disposed = false;
        enum StdHandle
        {
            Input = -10,
            Output = -11,
            Error = -12
        }

        [DllImport("kernel32.dll", SetLastError = true)]
        static extern bool SetStdHandle(StdHandle nStdHandle, IntPtr hHandle);
        /// <summary>
        /// Private, so XmlSerializer does not write it; only its copy in the public Version field
        /// reaches the file.
        /// </summary>
        private string ACTUALINDEXVER = "2";
        public string Version;
        public string FileName;
        public string MailSubject;
        public string MailReceivedDate;
        public string InvoiceNumber;
        public string InvoiceDate;
        public string DocumentType;
        public string IdHub;
        public string ProtocolloHub;
        public string AttachName;
        public string AttachDescr;
        public string RegIVA;
        public string StatoFat;
        public string NumMovCo;
        public string NumTesDoc;
        public string ExtKey;
        public int PosXml;
        public string InvoiceFiscalId;
        public string LottoFileName;
        public string Lotto_SN;   // S - Corrispende ad un lotto
        public string Ext;

        /// <summary>
        /// These two are protected, so they never go into the XML; a freshly deserialized instance
        /// gets them from Clear in the constructor.
        /// </summary>
        protected bool isValid;
        protected string exceptMsg;

        private SafeHandle handle = new SafeFileHandle(IntPtr.Zero, true);
        #endregion
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }


        // Protected implementation of Dispose pattern. 
        protected virtual void Dispose(bool disposing)
        {
            // Makes a second Dispose call return early instead of disposing the handle again.
            if (disposed)
                return;

            if (disposing)
            {
                handle.Dispose();
            }
            disposed = true;
        }
        /// <summary>
        /// XmlSerializer uses this parameterless constructor when reading, so any element missing
        /// from the file keeps the default set by Clear.
        /// </summary>
        public CXmlIndexFileBase()
		{
            Clear();
        }

		public void Clear()
		{
            Version = ACTUALINDEXVER;
            FileName = "";
			MailSubject = "";
			MailReceivedDate = "";
			InvoiceNumber = "";
			InvoiceDate = "";
			DocumentType = "";
			IdHub = "";
			ProtocolloHub = "";
			AttachName = "";
			AttachDescr = "";
			RegIVA = "";
			StatoFat = "00000000";
			NumMovCo = "";
			NumTesDoc = "";
			ExtKey = "";
			isValid = true;
			exceptMsg = "";
            PosXml = 1;
            InvoiceFiscalId = "";
            LottoFileName = "";
            Lotto_SN = "N";
            Ext = "xml";
        }

		/// <summary>
		/// Overwrites datafile if it exists, creating its folder first. A bare file name gives an
		/// empty path, and CreateDirectory then throws, so the call returns false. On any failure
		/// it returns false with the exception text in exceptMsg.
		/// </summary>
		public bool SerializzaBase(string datafile)
		{
			exceptMsg = "";
			try
			{
				// Se l'index file non esiste lo creo...
				string path = Path.GetDirectoryName(datafile);
				if (Directory.Exists(path) == false) Directory.CreateDirectory(path);

				TextWriter tw = new StreamWriter(datafile);
				XmlSerializer x = new XmlSerializer(typeof(CXmlIndexFileBase));
				x.Serialize(tw, this);
				tw.Close();

				return true;
			}
			catch (Exception e)
			{
				exceptMsg = e.Message;
				return false;
			}
		}

		public CXmlIndexFileBase DeserializzaBase(string datafile)
		{
			FileStream fs = null;
			
			try
			{
				fs = new FileStream(datafile, FileMode.Open);	
				// DTD processing is off and no resolver is set, so the reader fetches no external
				// entities.
				XmlReader _xmlReader = new XmlTextReader(fs) { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null };
				XmlSerializer _xmlSerializer = new XmlSerializer(typeof(CXmlIndexFileBase));
				CXmlIndexFileBase ixf = (CXmlIndexFileBase)_xmlSerializer.Deserialize(_xmlReader);
				// chiudo...
				_xmlReader.Close();
				fs.Close();

				return ixf;
			}
			catch (Exception e)
			{
				if (fs != null) fs.Close();
				// On failure the current instance is reset, flagged invalid and returned in place
				// of a result, so callers must check IsValid on the returned object.
				Clear();
				isValid = false;
				exceptMsg = e.Message;
				return this;
			}
		}

		public string GetErrorMsg()
		{
			return exceptMsg;
		}

		public bool IsValid()
		{
			return isValid;
		}

    }
}
