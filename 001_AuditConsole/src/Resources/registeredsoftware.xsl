<?xml version="1.0" encoding="iso-8859-1"?>
<!--
  Asset summary, software part: the packages registered on the asset (Win32_RegisteredPackage),
  one line each, in the order the report wrote them (by RegisteredName).
  Input: the asset XML that AssetToXML.GenerateReportData writes: root galnoFen, one element per
  table row named after its table (id="Row_n"), and one child element per column.
  TransformXML applies general.xsl, network.xsl, registeredsoftware.xsl and printermodem.xsl in
  turn and writes their output one after another between the base page top and bottom.
-->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:template match="/">
    <xsl:if test="galnoFen/Win32_RegisteredPackage">
      <table cellspacing="1" cellpadding="3" width="100%" border="1" bordercolor="#cccccc">
        <tr bgcolor="#E1E1E1">
          <td valign="top" colspan="4" bordercolor="#cccccc" class="boldorange">Software - registry ( <xsl:value-of select="count(galnoFen/Win32_RegisteredPackage)"/> )</td>
        </tr>
        <tr>
          <td valign="top" bordercolor="#cccccc" class="boldgrey">Registered name</td>
          <td valign="top" bordercolor="#cccccc" class="boldgrey">Version</td>
          <td valign="top" bordercolor="#cccccc" class="boldgrey">Creator</td>
          <td valign="top" bordercolor="#cccccc" class="boldgrey">Install date</td>
        </tr>
        <xsl:for-each select="galnoFen/Win32_RegisteredPackage">
          <tr>
            <xsl:choose>
              <xsl:when test="string-length(RegisteredName)=0">
                <td valign="top" bordercolor="#cccccc">-</td>
              </xsl:when>
              <xsl:otherwise>
                <td valign="top" bordercolor="#cccccc"><xsl:value-of select="RegisteredName"/></td>
              </xsl:otherwise>
            </xsl:choose>
            <xsl:choose>
              <xsl:when test="string-length(Version)=0">
                <td valign="top" bordercolor="#cccccc">-</td>
              </xsl:when>
              <xsl:otherwise>
                <td valign="top" bordercolor="#cccccc"><xsl:value-of select="Version"/></td>
              </xsl:otherwise>
            </xsl:choose>
            <xsl:choose>
              <xsl:when test="string-length(Creator)=0">
                <td valign="top" bordercolor="#cccccc">-</td>
              </xsl:when>
              <xsl:otherwise>
                <td valign="top" bordercolor="#cccccc"><xsl:value-of select="Creator"/></td>
              </xsl:otherwise>
            </xsl:choose>
            <xsl:choose>
              <xsl:when test="string-length(InstallDate)=0">
                <td valign="top" bordercolor="#cccccc">-</td>
              </xsl:when>
              <xsl:otherwise>
                <td valign="top" bordercolor="#cccccc"><xsl:value-of select="InstallDate"/></td>
              </xsl:otherwise>
            </xsl:choose>
          </tr>
        </xsl:for-each>
      </table>
    </xsl:if>
  </xsl:template>
</xsl:stylesheet>
