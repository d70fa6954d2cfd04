/*
 * Saves and loads this index object, including its MailKit UniqueId, as an XML file through
 * XmlSerializer. Serializza creates the target folder if needed and, on failure, returns false
 * with the message in exceptMsg. Deserializza returns a newly built object on success, but on
 * failure it clears the current instance, marks it invalid and returns it, so callers must use the
 * returned value.
 */
using System;
using System.IO;

using MailKit;

using AlmeDex.OBVARIX.Utilities;

public class CXmlIndexFile : CXmlIndexFileBase //--- classe uid dei file xml+p7m download-----------------------------
{
  public UniqueId Uid;  /// <summary>UniqueId dell'xml download</summary>

  public bool Serializza(string datafile)
  {
    exceptMsg = "";
    try
    {
      // devo prima eventuajmente creare il subfolder!
      string folderName = Path.GetDirectoryName(datafile);
      // A bare file name such as "index.xml" gives an empty folder name, so no folder is created
      // and the file is written relative to the current directory.
      if (!string.IsNullOrEmpty(folderName) && !Directory.Exists(folderName)) // se non esiste lo creo intanto.
      {
        Directory.CreateDirectory(folderName);
      }

      using (StreamWriter outStream = new StreamWriter(datafile))
      {
        System.Xml.Serialization.XmlSerializer xmlSerializer = new System.Xml.Serialization.XmlSerializer(typeof(CXmlIndexFile));
        xmlSerializer.Serialize(outStream, this);
      }
      return true;
    }
    catch (Exception exc)
    {
      exceptMsg = exc.Message;
      return false;
    }
  } //--- Serializza ---------------------------------------------------------------------------------------------------------------------------------------------------


  /// <summary>
  /// Legge la deserializzazione di un file xml
  /// </summary>
  /// <param name="datafile"></param>
  /// <returns></returns>
  public CXmlIndexFile Deserializza(string datafile)
  {
    try
    { // XML
      using (System.IO.FileStream fileStream = new System.IO.FileStream(datafile, System.IO.FileMode.Open))
      using (System.Xml.XmlTextReader xmlReader = new System.Xml.XmlTextReader(fileStream))
      {
        // A null resolver stops the reader from fetching external resources that the file refers
        // to.
        xmlReader.XmlResolver = null;
        System.Xml.Serialization.XmlSerializer xmlSerializer = new System.Xml.Serialization.XmlSerializer(typeof(CXmlIndexFile));
        return (CXmlIndexFile)xmlSerializer.Deserialize(xmlReader);
      }
    }
    catch (Exception exc)
    {
      Clear();
      this.isValid = false;
      exceptMsg = exc.Message;
      return this;
    }
  }//--- Deserializza -----------------------------------------------------------------------------------------------------------------------------------------------
}
