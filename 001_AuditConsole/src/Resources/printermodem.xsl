<?xml version="1.0" encoding="iso-8859-1"?>
<!--
  Asset summary, printers and modems: one line per printer (Win32_Printer) and per modem
  (Win32_POTSModem), when the asset XML holds any.
  Input: the asset XML that AssetToXML.GenerateReportData writes: root galnoFen, one element per
  table row named after its table (id="Row_n"), and one child element per column.
  TransformXML applies general.xsl, network.xsl, registeredsoftware.xsl and printermodem.xsl in
  turn and writes their output one after another between the base page top and bottom.
-->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:template match="/">
    <xsl:if test="galnoFen/Win32_Printer">
      <table cellspacing="1" cellpadding="3" width="100%" border="1" bordercolor="#cccccc">
        <tr bgcolor="#E1E1E1">
          <td valign="top" colspan="6" bordercolor="#cccccc" class="boldorange">Printers ( <xsl:value-of select="count(galnoFen/Win32_Printer)"/> )</td>
        </tr>
        <tr>
          <td valign="top" bordercolor="#cccccc" class="boldgrey">Name</td>
          <td valign="top" bordercolor="#cccccc" class="boldgrey">Driver</td>
          <td valign="top" bordercolor="#cccccc" class="boldgrey">Port</td>
          <td valign="top" bordercolor="#cccccc" class="boldgrey">Horizontal resolution</td>
          <td valign="top" bordercolor="#cccccc" class="boldgrey">Vertical resolution</td>
          <td valign="top" bordercolor="#cccccc" class="boldgrey">Status</td>
        </tr>
        <xsl:for-each select="galnoFen/Win32_Printer">
          <tr>
            <xsl:choose>
              <xsl:when test="string-length(Name)=0">
                <td valign="top" bordercolor="#cccccc">-</td>
              </xsl:when>
              <xsl:otherwise>
                <td valign="top" bordercolor="#cccccc"><xsl:value-of select="Name"/></td>
              </xsl:otherwise>
            </xsl:choose>
            <xsl:choose>
              <xsl:when test="string-length(DriverName)=0">
                <td valign="top" bordercolor="#cccccc">-</td>
              </xsl:when>
              <xsl:otherwise>
                <td valign="top" bordercolor="#cccccc"><xsl:value-of select="DriverName"/></td>
              </xsl:otherwise>
            </xsl:choose>
            <xsl:choose>
              <xsl:when test="string-length(PortName)=0">
                <td valign="top" bordercolor="#cccccc">-</td>
              </xsl:when>
              <xsl:otherwise>
                <td valign="top" bordercolor="#cccccc"><xsl:value-of select="PortName"/></td>
              </xsl:otherwise>
            </xsl:choose>
            <xsl:choose>
              <xsl:when test="string-length(HorizontalResolution)=0">
                <td valign="top" bordercolor="#cccccc">-</td>
              </xsl:when>
              <xsl:otherwise>
                <td valign="top" bordercolor="#cccccc"><xsl:value-of select="HorizontalResolution"/></td>
              </xsl:otherwise>
            </xsl:choose>
            <xsl:choose>
              <xsl:when test="string-length(VerticalResolution)=0">
                <td valign="top" bordercolor="#cccccc">-</td>
              </xsl:when>
              <xsl:otherwise>
                <td valign="top" bordercolor="#cccccc"><xsl:value-of select="VerticalResolution"/></td>
              </xsl:otherwise>
            </xsl:choose>
            <xsl:choose>
              <xsl:when test="string-length(Status)=0">
                <td valign="top" bordercolor="#cccccc">-</td>
              </xsl:when>
              <xsl:otherwise>
                <td valign="top" bordercolor="#cccccc"><xsl:value-of select="Status"/></td>
              </xsl:otherwise>
            </xsl:choose>
          </tr>
        </xsl:for-each>
      </table>
    </xsl:if>
    <xsl:if test="galnoFen/Win32_POTSModem">
      <table cellspacing="1" cellpadding="3" width="100%" border="1" bordercolor="#cccccc">
        <tr bgcolor="#E1E1E1">
          <td valign="top" colspan="5" bordercolor="#cccccc" class="boldorange">Modems ( <xsl:value-of select="count(galnoFen/Win32_POTSModem)"/> )</td>
        </tr>
        <tr>
          <td valign="top" bordercolor="#cccccc" class="boldgrey">Caption</td>
          <td valign="top" bordercolor="#cccccc" class="boldgrey">Model</td>
          <td valign="top" bordercolor="#cccccc" class="boldgrey">Attached to</td>
          <td valign="top" bordercolor="#cccccc" class="boldgrey">Max baud rate</td>
          <td valign="top" bordercolor="#cccccc" class="boldgrey">Driver date</td>
        </tr>
        <xsl:for-each select="galnoFen/Win32_POTSModem">
          <tr>
            <xsl:choose>
              <xsl:when test="string-length(Caption)=0">
                <td valign="top" bordercolor="#cccccc">-</td>
              </xsl:when>
              <xsl:otherwise>
                <td valign="top" bordercolor="#cccccc"><xsl:value-of select="Caption"/></td>
              </xsl:otherwise>
            </xsl:choose>
            <xsl:choose>
              <xsl:when test="string-length(Model)=0">
                <td valign="top" bordercolor="#cccccc">-</td>
              </xsl:when>
              <xsl:otherwise>
                <td valign="top" bordercolor="#cccccc"><xsl:value-of select="Model"/></td>
              </xsl:otherwise>
            </xsl:choose>
            <xsl:choose>
              <xsl:when test="string-length(AttachedTo)=0">
                <td valign="top" bordercolor="#cccccc">-</td>
              </xsl:when>
              <xsl:otherwise>
                <td valign="top" bordercolor="#cccccc"><xsl:value-of select="AttachedTo"/></td>
              </xsl:otherwise>
            </xsl:choose>
            <xsl:choose>
              <xsl:when test="string-length(MaxBaudRatetoSerialport)=0">
                <td valign="top" bordercolor="#cccccc">-</td>
              </xsl:when>
              <xsl:otherwise>
                <td valign="top" bordercolor="#cccccc"><xsl:value-of select="MaxBaudRatetoSerialport"/></td>
              </xsl:otherwise>
            </xsl:choose>
            <xsl:choose>
              <xsl:when test="string-length(DriverDate)=0">
                <td valign="top" bordercolor="#cccccc">-</td>
              </xsl:when>
              <xsl:otherwise>
                <td valign="top" bordercolor="#cccccc"><xsl:value-of select="DriverDate"/></td>
              </xsl:otherwise>
            </xsl:choose>
          </tr>
        </xsl:for-each>
      </table>
    </xsl:if>
  </xsl:template>
</xsl:stylesheet>
