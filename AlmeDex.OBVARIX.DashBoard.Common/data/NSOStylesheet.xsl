<?xml version="1.0" encoding="UTF-8"?>
<!-- NSO order view (UBL Order, alone or inside a StandardBusinessDocument; XSLT 1.0) in its plain
     form: the order's number and date, buyer and seller, lines and total. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="UTF-8" indent="yes"/>

  <xsl:template match="/">
    <html>
      <head>
        <title>Ordine</title>
        <style>
          body { font-family: sans-serif; font-size: 10pt; }
          table { border-collapse: collapse; width: 100%; margin-bottom: 12px; }
          th, td { border: 1px solid #888; padding: 3px; text-align: left; vertical-align: top; }
        </style>
      </head>
      <body>
        <xsl:apply-templates select="//*[local-name() = 'Order']"/>
      </body>
    </html>
  </xsl:template>

  <xsl:template match="*[local-name() = 'Order']">
    <h2>Ordine <xsl:value-of select="*[local-name() = 'ID']"/> del <xsl:value-of select="*[local-name() = 'IssueDate']"/></h2>
    <table>
      <tr><th>Cliente</th><th>Fornitore</th></tr>
      <tr>
        <td><xsl:apply-templates select="*[local-name() = 'BuyerCustomerParty']/*[local-name() = 'Party']"/></td>
        <td><xsl:apply-templates select="*[local-name() = 'SellerSupplierParty']/*[local-name() = 'Party']"/></td>
      </tr>
    </table>
    <table>
      <tr><th>Riga</th><th>Articolo</th><th>Quantità</th><th>Prezzo</th><th>Importo</th></tr>
      <xsl:for-each select="*[local-name() = 'OrderLine']/*[local-name() = 'LineItem']">
        <tr>
          <td><xsl:value-of select="*[local-name() = 'ID']"/></td>
          <td><xsl:value-of select="*[local-name() = 'Item']/*[local-name() = 'Name']"/></td>
          <td><xsl:value-of select="*[local-name() = 'Quantity']"/>&#160;<xsl:value-of select="*[local-name() = 'Quantity']/@unitCode"/></td>
          <td><xsl:value-of select="*[local-name() = 'Price']/*[local-name() = 'PriceAmount']"/></td>
          <td><xsl:value-of select="*[local-name() = 'LineExtensionAmount']"/></td>
        </tr>
      </xsl:for-each>
    </table>
    <p><b>Totale <xsl:value-of select="*[local-name() = 'AnticipatedMonetaryTotal']/*[local-name() = 'PayableAmount']"/></b></p>
  </xsl:template>

  <xsl:template match="*[local-name() = 'Party']">
    <b><xsl:value-of select="*[local-name() = 'PartyName']/*[local-name() = 'Name']"/></b><br/>
    <xsl:value-of select="*[local-name() = 'EndpointID']/@schemeID"/>&#160;<xsl:value-of select="*[local-name() = 'EndpointID']"/><br/>
    <xsl:value-of select="*[local-name() = 'PartyTaxScheme']/*[local-name() = 'CompanyID']"/>
  </xsl:template>
</xsl:stylesheet>
