using MailKit;
using System.Collections.Generic;


namespace SolraLix
{
  /// <summary>
  /// Classe con i risultati del downlod file. 
  /// </summary>
  public class IMAPDownlResult
  {
    /// <summary>
    /// costruttore
    /// </summary>
    public IMAPDownlResult()
    {
      // Counters start at zero; they are plain fields, so callers update them directly and nothing
      // checks that totals match their OK and failed parts.
      this.MailDownlOk = 0;
      this.MailDownlFailed = 0;
      this.XmlTotalReaded = 0;
      this.XmlElaborated = 0;
      this.XmlWithError = 0;
      this.InvoiceTot = 0;
      this.NotifTot = 0;
      this.NSOTot = 0;
      this.NotifProcErr= 0;
      this.InvoiceOK = 0;
      this.NotifOK = 0;
      this.NSOok = 0;
      // Both lists are created here so Clear can empty them without checking for null, as long as
      // no caller sets them to null.
      this.ErrorMailDownl = new List<string>();
      this.XmlReadError = new List<CXmlError>();
    }

    /// <summary>
    /// azzera i dati di questa classe
    /// </summary>
    public void Clear()
    {
      this.MailDownlOk = 0;
      this.MailDownlFailed = 0;
      this.XmlTotalReaded = 0;
      this.XmlElaborated = 0;
      this.XmlWithError = 0;
      this.InvoiceTot = 0;
      this.NotifTot = 0;
      this.NSOTot = 0;
      this.NotifProcErr = 0;
      this.InvoiceOK = 0;
      this.NotifOK = 0;
      this.NSOok = 0;
      // The lists are emptied rather than replaced, so any reference a caller already holds sees
      // the cleared state.
      this.ErrorMailDownl.Clear();
      this.XmlReadError.Clear();
    }


    /// <summary>numero mail scaricate ok</summary>
    public int MailDownlOk;
    /// <summary>numero mail fallite</summary>
    public int MailDownlFailed;
    /// <summary>Numero di xml totale letti</summary>
    public int XmlTotalReaded;
    /// <summary>Numero xml totale da elaborare</summary>
    public int XmlElaborated;
    /// <summary>Numero xml con errori</summary>
    public int XmlWithError;
    /// <summary>Totale fatture inserita</summary>
    public int InvoiceTot;
    /// <summary>Totale notifiche inserite</summary>
    public int NotifTot;
    /// <summary>Totale notifiche fallite</summary>
    public int NotifProcErr;
    /// <summary>Totale NSO</summary>
    public int NSOTot;
    /// <summary>Totale fatture inserite ok</summary>
    public int InvoiceOK;
    /// <summary>Totale notifiche inserite ok</summary>
    public int NotifOK;
    /// <summary>Totale NSO inseriti ok</summary>
    public int NSOok;
    /// <summary>lista di errori scaricamento mail</summary>
    public List<string> ErrorMailDownl;
    /// <summary>lista di errori lettura xml</summary>
    public List<CXmlError> XmlReadError;
  }
}
