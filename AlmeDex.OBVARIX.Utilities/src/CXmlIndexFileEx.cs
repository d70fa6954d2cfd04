/*
 * Describes a batch index: one mail-level record in CXmlIndexFileEx holding a list of per-invoice
 * CXmlFileData entries, persisted to and from XML with XmlSerializer. The constructor or Clear
 * sets the defaults; callers then fill the fields and list and call SerializzaBase to write or
 * DeserializzaBase to read back. Neither call throws out; failures set isValid and exceptMsg,
 * which callers read through IsValid and GetErrorMsg.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Xml;
using System.IO;
using System.Runtime.InteropServices;
using Microsoft.Win32.SafeHandles;

namespace AlmeDex.OBVARIX.Utilities
{
    /// <summary>
    /// Gestione per Index file a lotti
    /// </summary>
	public class CXmlFileData
	{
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
		public string TotFatt;	
		public int LottoFatt;

		/// <summary>
		/// This parameterless constructor lets XmlSerializer build each list entry while reading;
		/// TotFatt starts as the string "0" and LottoFatt as 0.
		/// </summary>
		public CXmlFileData()
		{
			InvoiceNumber = "";
			InvoiceDate = "";
			DocumentType = "";
			IdHub = "";
			AttachName = "";
			AttachDescr = "";
			RegIVA = "";
			StatoFat = "";
			NumMovCo = "";
			NumTesDoc = "";
			ExtKey = "";
			TotFatt = "0";
			LottoFatt = 0;
			
		}

		/// <summary>
		/// Copies each argument into the matching field with no checks, so null or empty values
		/// pass straight through.
		/// </summary>
		public CXmlFileData(string _invoiceNumber, string _invoiceDate, string _documentType, string _idHub, string _attachName, string _attachDescr, string _regIVA, string _statoFat, string _numMovCo, string _numTesDoc, string _extKey, string _totFatt, int _lottoFatt)
		{
			InvoiceNumber = _invoiceNumber;
			InvoiceDate = _invoiceDate;
			DocumentType = _documentType;
			IdHub = _idHub;
			AttachName = _attachName;
			AttachDescr = _attachDescr;
			RegIVA = _regIVA;
			StatoFat = _statoFat;
			NumMovCo = _numMovCo;
			NumTesDoc = _numTesDoc;
			ExtKey = _extKey;
			TotFatt = _totFatt;
			LottoFatt = _lottoFatt;
		}
	}

	public class CXmlIndexFileEx : IDisposable
	{
		#region partial attributes
		private bool disposed = false;
		public string FileName;  // Nome del file XML ZIP
		public string MailSubject;
		public string MailReceivedDate;
		public int TotLottiFatt;
		/// <summary>
		/// Serialized as one child element per CXmlFileData, in list order.
		/// </summary>
		public List<CXmlFileData> DatiFatture;

		enum StdHandle
		{
			Input = -10,
			Output = -11,
			Error = -12
		}

		[DllImport("kernel32.dll", SetLastError = true)]
		static extern bool SetStdHandle(StdHandle nStdHandle, IntPtr hHandle);

		private SafeHandle handle = new SafeFileHandle(IntPtr.Zero, true);

		#endregion
		#region Attributes
		/// <summary>
		/// Protected, so neither is written to or read from the XML; after deserialization they
		/// hold the values set by Clear.
		/// </summary>
		protected bool isValid;
		protected string exceptMsg;
		#endregion


		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}


		// Protected implementation of Dispose pattern. 
		protected virtual void Dispose(bool disposing)
		{
			if (disposed)
				return;

			if (disposing)
			{
				handle.Dispose();
			}
			disposed = true;
		}
		public CXmlIndexFileEx()
		{
			// Created before Clear so the list exists on the first call.
			DatiFatture = new List<CXmlFileData>();
			Clear();
		}

		public void Clear()
		{
			FileName = "";
			MailSubject = "";
			MailReceivedDate = "";
			// DatiFatture is public and can be set to null from outside, so Clear rebuilds it
			// before emptying it; TotLottiFatt is left as it is.
			if (DatiFatture == null)
				DatiFatture = new List<CXmlFileData>();
			DatiFatture.Clear();
			isValid = true;
			exceptMsg = "";
		}

		public bool SerializzaBase(string datafile)
		{
			exceptMsg = "";
			try
			{
				// Se l'index file non esiste lo creo...
				string path = Path.GetDirectoryName(datafile);
				// A datafile with no folder part yields an empty path, so CreateDirectory throws
				// and the method returns false; an existing file is replaced by the StreamWriter.
				if (Directory.Exists(path) == false) Directory.CreateDirectory(path);

				TextWriter tw = new StreamWriter(datafile);
				XmlSerializer x = new XmlSerializer(typeof(CXmlIndexFileEx));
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

		public CXmlIndexFileEx DeserializzaBase(string datafile)
		{
			FileStream fs = null;

			try
			{
				fs = new FileStream(datafile, FileMode.Open);
				XmlReader _xmlReader = new XmlTextReader(fs) { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null };
				XmlSerializer _xmlSerializer = new XmlSerializer(typeof(CXmlIndexFileEx));
				CXmlIndexFileEx ixf = (CXmlIndexFileEx)_xmlSerializer.Deserialize(_xmlReader);
				// chiudo...
				_xmlReader.Close();
				fs.Close();

				return ixf;
			}
			catch (Exception e)
			{
				if (fs != null) fs.Close();
				// On failure this instance is cleared, flagged invalid and returned instead of a
				// new one, so its list is empty and IsValid reports the failure.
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
