/*
 * Loads and saves two XML configuration lists, companies with connection strings and users with
 * passwords, and keeps each secret encrypted with RijndaelAlg inside the item object. Each item's
 * property decrypts on read and encrypts on write, unless SetCrypt(true) switches it to pass the
 * stored ciphertext through unchanged. Serialize switches every item to that mode only while
 * XmlSerializer writes the file, so ciphertext reaches disk, and then switches back. Deserialize
 * undoes the extra encryption the setter applies while XmlSerializer fills the items, so loaded
 * items match freshly built ones.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using AlmeDex.OBVARIX.Rijndael;

namespace AlmeDex.OBVARIX.Invoice.DashBoard.StandAlone.Config
{
    public class CompanyItem
    {
        public string Codice;
        public string RagSoc;
        public string PIVA;
        public string CodFisc;
        /// <summary>
        /// Holds the EncryptData output of the assigned value, the raw value when IsCrypt is true,
        /// or an empty string for null or empty input.
        /// </summary>
        private string  connStr;
        public string ConnStr
        {
            get 
            {
                // A null or empty stored value returns an empty string, so DeCryptData is never
                // called on it.
                if (string.IsNullOrEmpty(connStr))
                    return "";

                // In crypt mode the getter exposes the stored ciphertext, which is what
                // XmlSerializer writes during Serialize.
                if (IsCrypt)
                    return connStr;
                else
                    return RijndaelAlg.DeCryptData(connStr);
            }
            set 
            {
                if (string.IsNullOrEmpty(value))
                {
                    connStr = "";
                    return;
                }

                if (IsCrypt)
                    connStr = value;
                else
                    connStr = RijndaelAlg.EncryptData(value);
            }
        }


        /// <summary>
        /// Both constructors override this initializer to false, so every constructed item starts
        /// in plain mode, including those XmlSerializer creates through the parameterless
        /// constructor.
        /// </summary>
        private bool IsCrypt = true;
        public CompanyItem()
        {
            IsCrypt = false;
        }

        public CompanyItem(string codice, string ragSoc, string connStr, string pIVA, string codFisc)
        {
            IsCrypt = false;
            Codice = codice;
            RagSoc = ragSoc;
            ConnStr = connStr;
            PIVA = pIVA;
            CodFisc = codFisc;
        }

        /// <summary>
        /// Serialize sets this to true while writing and resets it to false afterwards, so ConnStr
        /// returns ciphertext only while saving.
        /// </summary>
        public void SetCrypt(bool isCrypt)
        {
            IsCrypt = isCrypt;
        }
    }

    [XmlRoot("DitteCfg")]
    [Serializable]
    public class DitteCfg
    {
        [XmlArray("CompanyItems")]
        [XmlArrayItem(typeof(CompanyItem), ElementName = "CompanyItem")]
        public List<CompanyItem> CompanyItems;
        public DitteCfg()
        {
            CompanyItems = new List<CompanyItem>();
        }

        public void Serialize(string filePathXml)
        {
            XmlSerializer xs = new XmlSerializer(typeof(DitteCfg));
            FileStream fs = File.Create(filePathXml);

            // ConnStr must return ciphertext while XmlSerializer reads it; the second loop
            // restores plain mode so callers see decrypted values again.
            for (int i = 0; i < CompanyItems.Count; i++)
                CompanyItems[i].SetCrypt(true);

            xs.Serialize(fs, this);
            fs.Close();

            for (int i = 0; i < CompanyItems.Count; i++)
                CompanyItems[i].SetCrypt(false);
        }

        /// <summary>
        /// Builds a new DitteCfg from the file and ignores this instance; it returns null on any
        /// failure, such as a missing file or malformed XML.
        /// </summary>
        public DitteCfg Deserialize(string path)
        {
            string connstr = "";
            DitteCfg ditteItems = new DitteCfg();
            XmlSerializer xsr = new XmlSerializer(typeof(DitteCfg));
            StreamReader file = null;
            try
            {
                file = new StreamReader(path);
                ditteItems = (DitteCfg)xsr.Deserialize(file);
                // XmlSerializer assigned the file's ciphertext C through the setter in plain mode,
                // so the field holds EncryptData(C); the getter peels one layer back to C,
                // DeCryptData turns C into plaintext, and assigning that plaintext stores a single
                // EncryptData layer again.
                for (int i = 0; i < ditteItems.CompanyItems.Count; i++)
                {
                   ditteItems.CompanyItems[i].SetCrypt(false);
                   connstr =  RijndaelAlg.DeCryptData(ditteItems.CompanyItems[i].ConnStr);
                   ditteItems.CompanyItems[i].ConnStr = connstr;
                }
               
                
                file.Close();
                return ditteItems;
            }
            catch (Exception e)
            {
                if (file != null)
                    file.Close();
                return null;
            }
        }
    }

    public class UserItem
    {
        public string Codice;
        public string Descrizione;
        public string Attivo_SN;
        /// <summary>
        /// Uses the same storage rules as CompanyItem.connStr: encrypted in plain mode, raw in
        /// crypt mode, and empty for null or empty input.
        /// </summary>
        private string passWD;
        public string PassWD
        {
            get
            {
                if (string.IsNullOrEmpty(passWD))
                    return "";

                if (IsCrypt)
                    return passWD;
                else
                    return RijndaelAlg.DeCryptData(passWD);
            }
            set
            {
                if (string.IsNullOrEmpty(value))
                {
                    passWD = "";
                    return;
                }

                if (IsCrypt)
                    passWD = value;
                else
                    passWD = RijndaelAlg.EncryptData(value);
            }
        }

        private bool IsCrypt = true;
        public UserItem()
        {
            IsCrypt = false;
        }

        public UserItem(string codice, string descr, string passwd, string attivo_sn)
        {
            IsCrypt = false;
            Codice = codice;
            Descrizione = descr;
            PassWD = passwd;
            Attivo_SN = attivo_sn;
        }

        public void SetCrypt(bool isCrypt)
        {
            IsCrypt = isCrypt;
        }
    }

    [XmlRoot("UserClass")]
    [Serializable]
    public class UserClass
    {
        /// <summary>
        /// Both the array wrapper and each element inside it are named UserItems in the XML.
        /// </summary>
        [XmlArray("UserItems")]
        [XmlArrayItem(typeof(UserItem), ElementName = "UserItems")]
        public List<UserItem> UserItems;
        public UserClass()
        {
            UserItems = new List<UserItem>();
        }

        /// <summary>
        /// Writes password ciphertext by toggling crypt mode around serialization, in the same way
        /// as DitteCfg.Serialize.
        /// </summary>
        public void Serialize(string filePathXml)
        {
            XmlSerializer xs = new XmlSerializer(typeof(UserClass));
            FileStream fs = File.Create(filePathXml);

            for (int i = 0; i < UserItems.Count; i++)
                UserItems[i].SetCrypt(true);

            xs.Serialize(fs, this);
            fs.Close();

            for (int i = 0; i < UserItems.Count; i++)
                UserItems[i].SetCrypt(false);
        }

        /// <summary>
        /// Returns null instead of throwing on any read or parse failure; a returned object holds
        /// each password encrypted once in memory.
        /// </summary>
        public UserClass Deserialize(string path)
        {
           
            UserClass userItems = new UserClass();
            XmlSerializer xsr = new XmlSerializer(typeof(UserClass));
            StreamReader file = null;
            try
            {
                file = new StreamReader(path);
                userItems = (UserClass)xsr.Deserialize(file);
                // Performs the same two-step decrypt as DitteCfg.Deserialize, removing the extra
                // layer the setter added while the file was read.
                for (int i = 0; i < userItems.UserItems.Count; i++)
                {
                    userItems.UserItems[i].SetCrypt(false);
                    userItems.UserItems[i].PassWD = RijndaelAlg.DeCryptData(userItems.UserItems[i].PassWD);
                }

                file.Close();
                return userItems;
            }
            catch (Exception e)
            {
                if (file != null)
                    file.Close();
                return null;
            }
        }
    }
   

}
