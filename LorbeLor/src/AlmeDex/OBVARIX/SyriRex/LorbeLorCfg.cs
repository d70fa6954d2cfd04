/*
 * Holds the company list that the service reads from an XML file, with each company's connection
 * string kept encrypted both in memory and on disk. ServiceCfg.Serialize switches every item to
 * pass-through mode, so the XML writer stores the encrypted text as it is. Deserialize reads that
 * text back and rebuilds the in-memory encrypted form. The processing flag is per-run state that
 * worker threads use to claim an item.
 */
using AlmeDex.OBVARIX.SyriRex;
using AlmeDex.OBVARIX.Rijndael;
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using AlmeDex.OBVARIX.Invoice;

namespace AlmeDex.OBVARIX.SyriRex
{
    public class CompanyItem
    {
        /// <summary>
        /// This field is private, so the XML serializer never writes it. Workers set it to claim a
        /// company during a tick.
        /// </summary>
        private bool IsProcessing;
        public Int32 ID;
        public string RagSoc;
        public string FilePath;
        private string connStr;
        /// <summary>
        /// When not empty, the stored value is encrypted text. Crypt only chooses whether the
        /// property exposes that text raw (true) or decrypted (false). A null or empty value reads
        /// and writes as "".
        /// </summary>
        public string ConnStr
        {
            get
            {
                if (string.IsNullOrEmpty(connStr))
                {
                    return "";
                }

                return Crypt ? connStr : AlmeDex.OBVARIX.Rijndael.RijndaelAlg.DeCryptData(connStr);
            }
            set
            {

                if (string.IsNullOrEmpty(value))
                {
                    connStr = "";
                }
                else
                {
                    if (Crypt)
                    {
                        connStr = value;
                    }
                    else
                    {
                        connStr = AlmeDex.OBVARIX.Rijndael.RijndaelAlg.EncryptData(value);
                    }
                }
            }
        }

        /// <summary>
        /// Both constructors override this initializer to false, including the parameterless one
        /// that XmlSerializer uses.
        /// </summary>
        private bool Crypt = true;
        public CompanyItem()
        {
            Crypt = false;
            IsProcessing = false;
        }

        public CompanyItem(Int32 id, string ragSoc, string connStr, string filePath)
        {
            Crypt = false;
            IsProcessing = false;
            ID = id;
            RagSoc = ragSoc;
            ConnStr = connStr;
            FilePath = filePath;
        }

        public void SetOnProcessing(bool isprocessing)
        {
            IsProcessing = isprocessing;
        }

        public bool GetIsProcessing()
        {
            return IsProcessing;
        }

        public void SetCrypt(bool isCrypt)
        {
            Crypt = isCrypt;
        }

    }

    [Serializable()]
    [XmlRoot("ServiceCfg")]
    public class ServiceCfg
    {
        public Int32 TimerInterval;
        public Int32 Contatore;
        [XmlArray("CompanyItems"), XmlArrayItem(typeof(CompanyItem), ElementName = "CompanyItem")]
        public List<CompanyItem> CompanyItems;
        public ServiceCfg()
        {
            CompanyItems = new List<CompanyItem>();
            TimerInterval = 30;
        }

        /// <summary>
        /// Returns one above the largest ID, with 0 as the floor. IDs {3, 7} give 8, an empty list
        /// gives 0, and all-negative IDs give 1.
        /// </summary>
        public Int32 GetNextMaxID()
        {
            if (CompanyItems.Count == 0)
            {
                return 0;
            }

            Int32 max = 0;
            foreach (CompanyItem ci in CompanyItems)
            {
                if (ci.ID > max)
                {
                    max = ci.ID;
                }
            }
            return max + 1;
        }

        /// <summary>
        /// Returns the index of the last item whose processing flag is set. It returns -1 when no
        /// flag is set or the list is empty.
        /// </summary>
        public Int32 GetFistFree()
        {
            if (CompanyItems.Count == 0)
            {
                return -1;
            }

            Int32 ret = -1;
            for (Int32 i = 0; i < CompanyItems.Count; i++)
            {
                if (CompanyItems[i].GetIsProcessing())
                {
                    ret = i;
                }
            }
            return ret;
        }

        /// <summary>
        /// Items keep Crypt true after the write, so reading ConnStr afterwards yields the
        /// encrypted text.
        /// </summary>
        public void Serialize(string filePathXml)
        {
            XmlSerializer sr = new XmlSerializer(typeof(ServiceCfg));
            FileStream fs = File.Create(filePathXml);
            for (Int32 numCI = 0; numCI < CompanyItems.Count; numCI++)
            {
                CompanyItems[numCI].SetCrypt(true);
            }

            sr.Serialize(fs, this);
            fs.Close();
        }

        /// <summary>
        /// During the read the serializer calls the setter with Crypt false, which encrypts the
        /// file's text a second time. In the loop, the getter removes that layer, the explicit
        /// decrypt yields plain text and the setter encrypts it once, so ConnStr returns plain
        /// text. Any failure returns null, and this instance is left unchanged.
        /// </summary>
        public ServiceCfg Deserialize(string path)
        {
            ServiceCfg ret = new ServiceCfg();
            XmlSerializer sr = new XmlSerializer(typeof(ServiceCfg));
            StreamReader reader = null;
            try
            {
                reader = new StreamReader(path);
                ret = (ServiceCfg)sr.Deserialize(reader);
                for (Int32 i = 0; i < ret.CompanyItems.Count; i++)
                {
                    ret.CompanyItems[i].SetCrypt(false);
                    ret.CompanyItems[i].ConnStr = AlmeDex.OBVARIX.Rijndael.RijndaelAlg.DeCryptData(ret.CompanyItems[i].ConnStr);
                }

                reader.Close();
                return ret;
            }
            catch (Exception)
            {
                if (reader != null)
                    reader.Close();
            }
            return null;
        }
    }

}
