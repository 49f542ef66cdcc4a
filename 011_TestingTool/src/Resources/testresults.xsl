<?xml version="1.0" encoding="utf-8"?>
<!-- Shows a results file written by the test tool as a plain table under the logo. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:template match="/testresults">
    <html>
      <body>
        <img src="mwLogo.png" alt="logo" />
        <h1>Test results <xsl:value-of select="@date" /></h1>
        <table border="1">
          <tr><th>Script</th><th>Result</th><th>Seconds</th><th>Message</th></tr>
          <xsl:for-each select="test">
            <tr>
              <td><xsl:value-of select="@script" /></td>
              <td><xsl:value-of select="@result" /></td>
              <td><xsl:value-of select="@seconds" /></td>
              <td><xsl:value-of select="@message" /></td>
            </tr>
          </xsl:for-each>
        </table>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
