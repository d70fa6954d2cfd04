/*
 * Holds a list of company ID and database version pairs and saves it to or loads it from an XML
 * file. Callers read a version with FindElement and change one with SetDbVerById. Deserialize
 * returns a new instance rather than filling the one it is called on.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;

using System.Xml;
using System.Xml.Serialization;
using System.Xml.Schema;

namespace LorbeLor
{
    public class CompanyItemDB
    {
        public int ID;
        public int DBVer;

        /// <summary>
        /// XmlSerializer needs a public parameterless constructor to create items.
        /// </summary>
        public CompanyItemDB()
        {}

        public CompanyItemDB(int id, int dbVer)
        {
            ID = id;
            DBVer = dbVer;
        }
    }

    public class ServiceCfgDB
    {
        public List<CompanyItemDB> CompanyItemsDB;
        /// <summary>
        /// Static, so every instance shares one mutex, created once for the type.
        /// </summary>
        static Mutex mut = new Mutex();

        public ServiceCfgDB()
        {
            CompanyItemsDB = new List<CompanyItemDB>();
        }

        public int FindElement(int ID)
        {
            if (CompanyItemsDB.Count == 0)
                return -1;

            // Find returns the first match, so with duplicate IDs only the first is read. A result
            // of -1 means not found or an empty list.
            CompanyItemDB o = CompanyItemsDB.Find((CompanyItemDB x) => { return x.ID == ID; });

            if (o != null)
                return o.DBVer;
            
            return -1;
        }

        public void SetDbVerById(int id, int dbver)
        {
            mut.WaitOne();

            int i = 0;
            // The loop stops after the first matching ID. An unknown id changes nothing and adds
            // no entry.
            for (bool exit = false; i < CompanyItemsDB.Count && !exit; i++)
            {
                if (CompanyItemsDB[i].ID == id)
                {
                    CompanyItemsDB[i].DBVer = dbver;
                    exit = true;
                }
            }

            mut.ReleaseMutex();
        }
        
        public void Serialize(string filename)
        {
            string dirName = Path.GetDirectoryName(filename);
            if (!Directory.Exists(dirName))
            {
                Directory.CreateDirectory(dirName);
            }

            // StreamWriter overwrites any existing file at that path.
            TextWriter WriteFileStream = new StreamWriter(filename);
            XmlSerializer x = new XmlSerializer(typeof(ServiceCfgDB));
            x.Serialize(WriteFileStream, this );
            WriteFileStream.Close();
        }
        public ServiceCfgDB Deserialize(string filename)
        {
	        FileStream ReadFileStream = null;
	        try
	        {
                    ReadFileStream = new FileStream(filename, FileMode.Open, FileAccess.Read);
		        XmlTextReader textReader = new XmlTextReader(ReadFileStream);
		        // A document with a DTD is rejected and no external resources are resolved. Such
		        // input ends in the catch and returns null.
		        textReader.DtdProcessing = DtdProcessing.Prohibit;
		        textReader.XmlResolver = null;
		        XmlReader reader = textReader;
		        XmlSerializer x = new XmlSerializer(typeof(ServiceCfgDB));
		        ServiceCfgDB i = (ServiceCfgDB)x.Deserialize(reader);
		        reader.Close();
                ReadFileStream.Close();
		        return i;
	        }
	        catch (Exception)
	        {
                if (ReadFileStream != null)	        
                    ReadFileStream.Close();
	        }
	        return null;
        }
    }
}
