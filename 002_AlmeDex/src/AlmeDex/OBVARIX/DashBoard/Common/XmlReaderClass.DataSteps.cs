using System.IO;
using System.Xml;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    /// <summary>
    /// Stands in for XmlReaderClass.cs while that file is out of the build (it comes in with
    /// "Common part, part 2" together with its XSLT and PDF parts): only the two readers that
    /// DataModule's release steps call. Delete this file when XmlReaderClass.cs is built.
    /// </summary>
    public class XmlReaderClass
    {
        private XmlDocument xmlDoc;

        public int OpenFile(MemoryStream fileXML)
        {
            if (fileXML == null)
                return -1;
            try
            {
                xmlDoc = new XmlDocument { XmlResolver = null };
                xmlDoc.Load(fileXML);
                return 0;
            }
            catch
            {
                return -2;
            }
        }

        public object GetNodeValue(string xpath, string ns = "", string nsUri = "")
        {
            try
            {
                XmlNode nNode = xmlDoc.DocumentElement.SelectSingleNode(xpath);
                return nNode != null ? nNode.InnerText : "";
            }
            catch
            {
                return null;
            }
        }
    }
}
