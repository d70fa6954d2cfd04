/*
 * Maps a PackIndex XML document to objects for XmlSerializer. A PackIndex root holds version, ID,
 * time and document-type strings, one DataOwner and repeated FileGroup elements. Each FileGroup
 * gathers repeated File entries, a UUID and Metadata made of repeated Index name/value entries.
 * Serialize writes the current object graph to a file, and Deserialize reads a file back into a
 * new object. ConservReportInfo is a separate holder made only of fields, used for report rows.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Xml;
using System.IO;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    /// <summary>
    /// Identifies the owner of the pack by name, fiscal code, VAT number and company id, all kept
    /// as text.
    /// </summary>
    [XmlRoot(ElementName = "DataOwner")]
    public class DataOwner
    {

        [XmlElement(ElementName = "Name")]
        public string Name { get; set; }
        [XmlElement(ElementName = "FiscalCode")]
        public string FiscalCode { get; set; }
        [XmlElement(ElementName = "VatNumber")]
        public string VatNumber { get; set; }
        [XmlElement(ElementName = "IdCompany")]
        public string IdCompany { get; set; }
    }

    /// <summary>
    /// Pairs a type label with a value as plain strings; nothing here computes or checks the hash.
    /// </summary>
    [XmlRoot(ElementName = "Hash")]
    public class Hash
    {
        [XmlElement(ElementName = "Type")]
        public string Type { get; set; }
        [XmlElement(ElementName = "Value")]
        public string Value { get; set; }
    }

    /// <summary>
    /// XmlRoot and XmlType both name this type File, so it is written as a File element whether it
    /// is the document root or a nested item.
    /// </summary>
    [XmlRoot(ElementName = "File")]
    [XmlType(TypeName = "File")]
    public class FileClass
    {
        [XmlElement(ElementName = "Path")]
        public string Path { get; set; }
        [XmlElement(ElementName = "AttachID")]
        public string AttachID { get; set; }
        [XmlElement(ElementName = "AttachType")]
        public string AttachType { get; set; }
        /// <summary>
        /// Kept as a string, so whatever text the XML holds is stored as is, with no boolean
        /// conversion.
        /// </summary>
        [XmlElement(ElementName = "Signed")]
        public string Signed { get; set; }
        [XmlElement(ElementName = "Hash")]
        public Hash Hash { get; set; }
        [XmlElement(ElementName = "MimeType")]
        public string MimeType { get; set; }
    }

    [XmlRoot(ElementName = "Index")]
    public class Index
    {
        [XmlElement(ElementName = "Name")]
        public string Name { get; set; }
        [XmlElement(ElementName = "DescName")]
        public string DescName { get; set; }
        [XmlElement(ElementName = "Value")]
        public string Value { get; set; }
        [XmlElement(ElementName = "Type")]
        public string Type { get; set; }
    }

    [XmlRoot(ElementName = "Metadata")]
    public class Metadata
    {
        /// <summary>
        /// With XmlElement on a List, each Index is written as a repeated sibling element with no
        /// wrapping list element.
        /// </summary>
        [XmlElement(ElementName = "Index")]
        public List<Index> Index { get; set; }
    }

    [XmlRoot(ElementName = "FileGroup")]
    public class FileGroup
    {
        /// <summary>
        /// Each File element inside a FileGroup becomes one FileClass in this list, using the same
        /// repeated-element mapping as Metadata.Index.
        /// </summary>
        [XmlElement(ElementName = "File")]
        public List<FileClass> File { get; set; }
        [XmlElement(ElementName = "UUID")]
        public string UUID { get; set; }
        [XmlElement(ElementName = "Metadata")]
        public Metadata Metadata { get; set; }
    }

    [XmlRoot(ElementName = "PackIndex")]
    public class PackIndex
    {
        [XmlElement(ElementName = "Version")]
        public string Version { get; set; }
        [XmlElement(ElementName = "ID")]
        public string ID { get; set; }
        [XmlElement(ElementName = "DataOwner")]
        public DataOwner DataOwner { get; set; }
        [XmlElement(ElementName = "TimeInfo")]
        public string TimeInfo { get; set; }
        [XmlElement(ElementName = "DocType")]
        public string DocType { get; set; }
        [XmlElement(ElementName = "FileGroup")]
        public List<FileGroup> FileGroup { get; set; }

        /// <summary>
        /// File.Create creates the target or truncates an existing file, so an index already at
        /// filePathXml is replaced.
        /// </summary>
        public void Serialize(string filePathXml)
        {
            // serializza l'indice su file
            XmlSerializer XmlModelSerializer = new XmlSerializer(typeof(PackIndex));
            FileStream f_IndexStream = File.Create(filePathXml);
            XmlModelSerializer.Serialize(f_IndexStream, this);
            f_IndexStream.Close();
        }

        /// <summary>
        /// Leaves this instance untouched and returns a new PackIndex. Because every exception is
        /// caught, it returns null when the file can't be opened or the XML doesn't match, and
        /// callers must check for that.
        /// </summary>
        public PackIndex Deserialize(string path)
        {
            XmlSerializer serializer = new XmlSerializer(typeof(PackIndex));
            StreamReader sr = null;

            try
            {
                sr = new StreamReader(path);
                PackIndex _index = (PackIndex)serializer.Deserialize(sr);
                sr.Close();
                return _index;
            }
            catch (Exception)
            {
                // Closes the reader on the failure path as well, so the file is not left open
                // after a failed read.
                if (sr != null)
                    sr.Close();
                return null;
            }

        }
    }

    /// <summary>
    /// Classe CONTENITORE per dati tabella conservazioni SQLLite per stampa report
    /// </summary>
    public class ConservReportInfo
    {
        /// <summary>
        /// Every field is a string, dates and numbers included, so no parsing or validation happens
        /// in this class.
        /// </summary>
        public string TipoDoc;
        public string NomeFile;
        public string DataFat;
        public string Numfat;
        public string RagSoc;
        public string PIVA;
        public string DataRic;
        public string ErrorMsg;
        public ConservReportInfo() { }
    }

}
