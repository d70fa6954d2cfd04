using System;
using System.Collections.Generic;
using AlmeDex.OBVARIX.Rijndael;

namespace AlmeDex.OBVARIX.SyriRex
{   
    [Serializable]
    [System.Xml.Serialization.XmlRootAttribute("ServiceCfg")]
    public class ServiceCfg
    {
        public int TimerInterval;
        public int Contatore;
        [System.Xml.Serialization.XmlArray("CompanyItems")]
        [System.Xml.Serialization.XmlArrayItem(typeof(CompanyItem), ElementName = "CompanyItem")]
        public List<CompanyItem> CompanyItems;

        public ServiceCfg()
        {
            this.CompanyItems = new List<CompanyItem>();
            // Default used when a new configuration is created; a deserialized file overwrites it
            // with its stored value.
            this.TimerInterval = 30;
        }
        /// <summary>
        /// ottiene il prossimo indice disponibile da assgnare ad una nuova azienda
        /// </summary>
        /// <returns></returns>
        public int GetNextMaxID()
        {
            // An empty list gives 0; otherwise max ID plus 1, e.g. IDs 0, 3, 1 give 4. Gaps left
            // by deleted items are not reused.
            if (this.CompanyItems.Count == 0)
                return 0;

            int maxIndex = 0;
            foreach (CompanyItem ci in this.CompanyItems)
            {
                if (ci.ID > maxIndex)
                    maxIndex = ci.ID;
            }
            return maxIndex + 1;
        }
        /// <summary>
        /// ottiene l'indice dell'ultima azienda per cui GetIsProcessing restituisce true, altrimenti -1
        /// </summary>
        /// <returns></returns>
        public int GetFistFree()
        {
            if (this.CompanyItems.Count == 0)
                return -1;

            int out_val = -1;
            for (int i = 0; i < this.CompanyItems.Count; i++)
            {
                // No break: the loop keeps overwriting, so the result is the last processing
                // item's list position, not its ID.
                if (this.CompanyItems[i].GetIsProcessing())
                    out_val = i;
            }
            return out_val;
        }

        /// <summary>
        /// serializza il file xml con le configurazioni dell'applicazione
        /// </summary>
        /// <param name="filePathXml">percorso file da serializzare di output</param>
        public void Serialize(string filePathXml)
        {
                // Create an instance of XmlSerializer
                System.Xml.Serialization.XmlSerializer writer =
                    new System.Xml.Serialization.XmlSerializer(typeof(ServiceCfg));
                // File.Create truncates an existing file; if serialization then throws, the stream
                // is not closed and the file is left empty or partial.
                System.IO.FileStream file = System.IO.File.Create(filePathXml);

                //imposta una configurazione per be impostare crypt a true
                for (int i = 0; i < this.CompanyItems.Count; i++)
                    this.CompanyItems[i].SetCrypt(true);

                writer.Serialize(file, this);
                file.Close();
        }
        /// <summary>
        /// de-serializza il rilegge le configurazioni dal file xml path fornito
        /// </summary>
        /// <param name="path">file xml di input da de-serializzare</param>
        /// <returns></returns>
        public ServiceCfg Deserialize(string path)
        {
            ServiceCfg obj_deserialize = new ServiceCfg();
            System.Xml.Serialization.XmlSerializer xmlSerializer =
                    new System.Xml.Serialization.XmlSerializer(typeof(ServiceCfg));
            System.IO.StreamReader sr = null;
            try
            {
                sr = new System.IO.StreamReader(path);
                obj_deserialize = (ServiceCfg)xmlSerializer.Deserialize(sr);
                //imposta una configurazione per be impostare crypt a false
                for (int i = 0; i < obj_deserialize.CompanyItems.Count; i++)
                {
                    // Crypt is turned off before ConnStr is reassigned, so the decrypted value
                    // read back is stored as plain text in memory.
                    obj_deserialize.CompanyItems[i].SetCrypt(false);
                    //decrypta la password letta
                    obj_deserialize.CompanyItems[i].ConnStr =
                         RijndaelAlg.DeCryptData(obj_deserialize.CompanyItems[i].ConnStr);
                }

                return obj_deserialize;
            }
            catch (Exception)
            {
            }
            finally
            {
                if (sr != null)
                    sr.Close();
            }
            // Any read, XML or decrypt failure is swallowed and reported only as null; callers
            // must check for null rather than expect an exception.
            return null;
        }
    }
}
