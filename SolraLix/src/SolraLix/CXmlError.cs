/*
 * Holds one XML read error, as gathered in IMAPDownlResult.XmlReadError: the message UniqueId, the
 * file name, subject, data text, read flag, error text and a return value.
 */
using MailKit;

namespace SolraLix
{
  public class CXmlError
  {
    public UniqueId Uid;
    public string FileXmlName;
    public string Subject;
    public string Data;
    public bool Readed;
    public string Error;
    public int RetVal;




    /// <summary>
    /// costruttore
    /// </summary>
    public CXmlError()
    {
    }


    public CXmlError(UniqueId uid, string filexmlname, string subject, string data, bool readed, string error, int retval = -1)
    {
      this.Uid = uid;
      this.FileXmlName = filexmlname;
      this.Subject = subject;
      this.Data = data;
      this.Readed = readed;
      this.Error = error;
      this.RetVal = retval;
    }


    public void Clear()
    {
      // Clear sets RetVal to 0, while the full constructor defaults it to -1.
      this.Uid = UniqueId.Invalid;
      this.FileXmlName = "";
      this.Subject = "";
      this.Data = "";
      this.Readed = false;
      this.Error = "";
      this.RetVal = 0;
    }

  }
}
