/*
 * Keeps general and scan settings in two nested groups and saves or loads them as an XML file with
 * XmlSerializer. Serialize stamps the current application version into the general group and then
 * writes; DeSerialize reads a complete new instance and takes over its groups. Both return null on
 * success, or the exception message on failure, without throwing. Several scan defaults are text
 * looked up in the message file through Utilities.DPMsgRead, so building a CScanCfg reads that
 * file.
 */
using System;
using System.IO;
using System.Xml.Serialization;

namespace ScanIns
{
	public class CDPConfig
	{
        public class CGeneralCfg
        {
            /// <summary>
            /// Being static, this value is not written by XmlSerializer; Serialize copies it into
            /// ApplVer on every save.
            /// </summary>
            public static int ActualApplVer = 4300;
            public string SkinName = "The Asphalt World";
            /// <summary>
            /// A loaded file that lacks this element leaves it at 0.
            /// </summary>
            public int ApplVer = 0;

            public CGeneralCfg() { }
        }

        public class CScanCfg
        {
            public int TipoScansione = 0;
            /// <summary>
            /// If the message lookup fails, this default is an empty string.
            /// </summary>
            public string NumColori = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnMaxColori);
            public string TipoCompressione = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnNessunaComp);
            public int RisOrizzontale = 200;
            public int RisVerticale = 200;
            public int DPI = 200;
            public bool NonMostrareInterfaccia = false;
            public bool SalvaInPdf = false;
            public string PagePdf = "A4";
            public string PdfQuality = Utilities.DPMsgRead(745);

            public CScanCfg() { }
        }

        public CGeneralCfg GeneralCfg = null;
        public CScanCfg ScanCfg = null;

        public CDPConfig()
		{
            GeneralCfg = new CGeneralCfg();
            ScanCfg = new CScanCfg();
        }

        public String Serialize(string fileName)
		{
			TextWriter twr = null;
			string ret = null;

			try
			{
                GeneralCfg.ApplVer = CGeneralCfg.ActualApplVer;
                XmlSerializer ser = new XmlSerializer(GetType());
				// StreamWriter creates the file or overwrites an existing one.
				twr = new StreamWriter(fileName);
				ser.Serialize(twr, this);
			}
			catch (Exception e)
			{
				ret = e.Message;
			}
			finally
			{
				if (twr != null)
				{
					twr.Close();
					twr.Dispose();
				}
			}

			return ret;
		}

		private void CopyFrom(CDPConfig source)
		{
            // Takes the loaded instance's group objects by reference, replacing the ones built by
            // the constructor.
            GeneralCfg = source.GeneralCfg;
            ScanCfg = source.ScanCfg;
		}

		public string DeSerialize(string fileName)
		{
			string ret = null;
			TextReader trd = null;

			try
			{
                XmlSerializer ser = new XmlSerializer(GetType());
				trd = new StreamReader(fileName);
				// If the file's root is not this type, Deserialize throws, and only the message is
				// returned.
				CopyFrom((CDPConfig) ser.Deserialize(trd));
			}
			catch (Exception e)
			{
				ret = e.Message;
			}
			finally
			{
				if (trd != null)
				{
					trd.Close();
					trd.Dispose();
				}
			}

			return ret;
		}
	}
}
