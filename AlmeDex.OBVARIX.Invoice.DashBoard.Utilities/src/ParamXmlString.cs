using System;
using System.Xml;

namespace AlmeDex.OBVARIX.Invoice.DashBoard.Utilities
{
    /// <summary>
    /// A flat parameter message: one root element and one child element per value, e.g.
    /// &lt;params&gt;&lt;ser&gt;..&lt;/ser&gt;&lt;ver&gt;&lt;/ver&gt;&lt;/params&gt;. It builds the requests sent to the
    /// Var Hub service and takes its replies back in.
    /// </summary>
    public class ParamXmlString
    {
        private XmlDocument doc = new XmlDocument();

        /// <summary>Drops the root and every element.</summary>
        public void Clear()
        {
            doc = new XmlDocument();
        }

        /// <summary>Starts the message with an empty root element of this name.</summary>
        public void SetRoot(string name)
        {
            doc = new XmlDocument();
            doc.AppendChild(doc.CreateElement(name));
        }

        /// <summary>Adds an element with this text under the root.</summary>
        public void AddElement(string name, string value)
        {
            XmlElement element = doc.CreateElement(name);
            element.InnerText = value ?? "";
            doc.DocumentElement.AppendChild(element);
        }

        /// <summary>The message as a string; empty without a root.</summary>
        public string GetXmlStr()
        {
            return doc.DocumentElement == null ? "" : doc.DocumentElement.OuterXml;
        }

        /// <summary>
        /// Takes in the elements of a reply: each one replaces the value of the element of its
        /// name, or is added. Returns 0, or -1 when the string is no XML.
        /// </summary>
        public int SetElementByXmlString(string xml)
        {
            XmlDocument reply = new XmlDocument();
            try
            {
                reply.LoadXml(xml);
            }
            catch (Exception)
            {
                return -1;
            }
            if (doc.DocumentElement == null)
                SetRoot(reply.DocumentElement.Name);
            foreach (XmlNode node in reply.DocumentElement.ChildNodes)
            {
                if (node.NodeType != XmlNodeType.Element)
                    continue;
                XmlNode own = doc.DocumentElement.SelectSingleNode(node.Name);
                if (own != null)
                    own.InnerText = node.InnerText;
                else
                    AddElement(node.Name, node.InnerText);
            }
            return 0;
        }

        /// <summary>The text of the element of this name under the root, or "" when there is none.</summary>
        public string GetXmlElementValue(string name)
        {
            XmlNode node = doc.DocumentElement == null ? null : doc.DocumentElement.SelectSingleNode(name);
            return node == null ? "" : node.InnerText;
        }
    }
}
