<?xml version="1.0" encoding="UTF-8"?>
<!-- SDI notice view (XSLT 1.0) in its plain form: the notice's kind, then each of its fields
     (identifier, file name, dates, outcome, errors) with its value. Installed as Notifica_XX.xsl
     for each notice kind XX (RC, NS, MC, NE, MT, EC, SE, DT, AT). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="UTF-8" indent="yes"/>

  <xsl:template match="/">
    <html>
      <head>
        <title><xsl:value-of select="local-name(*)"/></title>
        <style>
          body { font-family: sans-serif; font-size: 10pt; }
          table { border-collapse: collapse; }
          th, td { border: 1px solid #888; padding: 3px; text-align: left; vertical-align: top; }
        </style>
      </head>
      <body>
        <h2><xsl:value-of select="local-name(*)"/></h2>
        <table>
          <xsl:for-each select="*//*[not(*)]">
            <tr>
              <th><xsl:if test="count(../ancestor::*) &gt; 0"><xsl:value-of select="local-name(..)"/> / </xsl:if><xsl:value-of select="local-name()"/></th>
              <td><xsl:value-of select="."/></td>
            </tr>
          </xsl:for-each>
        </table>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
