<?xml version="1.0" encoding="UTF-8"?>
<!-- Invoice view (FatturaPA 1.2, XSLT 1.0) in its plain form: for each body the document header,
     the two parties, the lines and the totals. Installed under the names of every view stylesheet
     (FatturaPA.xsl, Fatturaordinaria.xsl, FoglioStileAssoSoftware.xsl, FoglioStileSemplificato.xsl,
     FoglioStileCustom.xsl). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="UTF-8" indent="yes"/>

  <xsl:template match="/">
    <html>
      <head>
        <title>Fattura elettronica</title>
        <style>
          body { font-family: sans-serif; font-size: 10pt; }
          table { border-collapse: collapse; width: 100%; margin-bottom: 12px; }
          th, td { border: 1px solid #888; padding: 3px; text-align: left; vertical-align: top; }
          td.n { text-align: right; }
        </style>
      </head>
      <body>
        <xsl:apply-templates select="*/FatturaElettronicaBody"/>
      </body>
    </html>
  </xsl:template>

  <xsl:template match="FatturaElettronicaBody">
    <xsl:variable name="header" select="../FatturaElettronicaHeader"/>
    <xsl:variable name="doc" select="DatiGenerali/DatiGeneraliDocumento"/>
    <h2>Fattura <xsl:value-of select="$doc/Numero"/> del <xsl:value-of select="$doc/Data"/></h2>
    <p>
      Tipo documento <xsl:value-of select="$doc/TipoDocumento"/>, divisa <xsl:value-of select="$doc/Divisa"/>;
      trasmissione <xsl:value-of select="$header/DatiTrasmissione/ProgressivoInvio"/>
      (<xsl:value-of select="$header/DatiTrasmissione/FormatoTrasmissione"/>),
      destinatario <xsl:value-of select="$header/DatiTrasmissione/CodiceDestinatario"/>
      <xsl:value-of select="$header/DatiTrasmissione/PECDestinatario"/>
    </p>
    <table>
      <tr><th>Cedente / prestatore</th><th>Cessionario / committente</th></tr>
      <tr>
        <td><xsl:apply-templates select="$header/CedentePrestatore"/></td>
        <td><xsl:apply-templates select="$header/CessionarioCommittente"/></td>
      </tr>
    </table>
    <xsl:for-each select="DatiGenerali/DatiGeneraliDocumento/Causale">
      <p><xsl:value-of select="."/></p>
    </xsl:for-each>
    <table>
      <tr><th>Nr.</th><th>Descrizione</th><th>Quantità</th><th>U.M.</th><th>Prezzo</th><th>Importo</th><th>IVA %</th></tr>
      <xsl:for-each select="DatiBeniServizi/DettaglioLinee">
        <tr>
          <td><xsl:value-of select="NumeroLinea"/></td>
          <td><xsl:value-of select="Descrizione"/></td>
          <td class="n"><xsl:value-of select="Quantita"/></td>
          <td><xsl:value-of select="UnitaMisura"/></td>
          <td class="n"><xsl:value-of select="PrezzoUnitario"/></td>
          <td class="n"><xsl:value-of select="PrezzoTotale"/></td>
          <td class="n"><xsl:value-of select="AliquotaIVA"/><xsl:value-of select="Natura"/></td>
        </tr>
      </xsl:for-each>
    </table>
    <table>
      <tr><th>IVA %</th><th>Imponibile</th><th>Imposta</th><th>Esigibilità</th></tr>
      <xsl:for-each select="DatiBeniServizi/DatiRiepilogo">
        <tr>
          <td class="n"><xsl:value-of select="AliquotaIVA"/><xsl:value-of select="Natura"/></td>
          <td class="n"><xsl:value-of select="ImponibileImporto"/></td>
          <td class="n"><xsl:value-of select="Imposta"/></td>
          <td><xsl:value-of select="EsigibilitaIVA"/></td>
        </tr>
      </xsl:for-each>
    </table>
    <p><b>Totale documento <xsl:value-of select="$doc/Divisa"/>&#160;<xsl:value-of select="$doc/ImportoTotaleDocumento"/></b></p>
    <xsl:for-each select="DatiPagamento/DettaglioPagamento">
      <p>Pagamento <xsl:value-of select="ModalitaPagamento"/>: <xsl:value-of select="ImportoPagamento"/>
        <xsl:if test="DataScadenzaPagamento"> entro il <xsl:value-of select="DataScadenzaPagamento"/></xsl:if>
        <xsl:if test="IBAN">, IBAN <xsl:value-of select="IBAN"/></xsl:if></p>
    </xsl:for-each>
  </xsl:template>

  <xsl:template match="CedentePrestatore | CessionarioCommittente">
    <xsl:variable name="a" select="DatiAnagrafici/Anagrafica"/>
    <b><xsl:value-of select="$a/Denominazione"/><xsl:value-of select="$a/Nome"/>&#160;<xsl:value-of select="$a/Cognome"/></b><br/>
    <xsl:if test="DatiAnagrafici/IdFiscaleIVA">P. IVA <xsl:value-of select="DatiAnagrafici/IdFiscaleIVA/IdPaese"/><xsl:value-of select="DatiAnagrafici/IdFiscaleIVA/IdCodice"/><br/></xsl:if>
    <xsl:if test="DatiAnagrafici/CodiceFiscale">C.F. <xsl:value-of select="DatiAnagrafici/CodiceFiscale"/><br/></xsl:if>
    <xsl:value-of select="Sede/Indirizzo"/>&#160;<xsl:value-of select="Sede/NumeroCivico"/><br/>
    <xsl:value-of select="Sede/CAP"/>&#160;<xsl:value-of select="Sede/Comune"/>&#160;<xsl:value-of select="Sede/Provincia"/>&#160;<xsl:value-of select="Sede/Nazione"/>
  </xsl:template>
</xsl:stylesheet>
