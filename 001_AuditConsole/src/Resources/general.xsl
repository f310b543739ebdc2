<?xml version="1.0" encoding="iso-8859-1"?>
<!--
  Asset summary, general part: computer, operating system, processor, memory, disks and video.
  Input: the asset XML that AssetToXML.GenerateReportData writes: root galnoFen, one element per
  table row named after its table (id="Row_n"), and one child element per column.
  TransformXML applies general.xsl, network.xsl, registeredsoftware.xsl and printermodem.xsl in
  turn and writes their output one after another between the base page top and bottom.
-->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:template match="/">
    <!-- The computer name heads the page when the asset has a computer system row. -->
    <xsl:if test="string-length(galnoFen/Win32_ComputerSystem[1]/PC_Name) &gt; 0">
      <p class="caption"><xsl:value-of select="galnoFen/Win32_ComputerSystem[1]/PC_Name"/></p>
    </xsl:if>
    <xsl:call-template name="VerticalSection">
      <xsl:with-param name="Rows" select="galnoFen/Win32_ComputerSystem"/>
      <xsl:with-param name="Title" select="'Computer system'"/>
    </xsl:call-template>
    <xsl:call-template name="VerticalSection">
      <xsl:with-param name="Rows" select="galnoFen/Win32_ComputerSystemProduct"/>
      <xsl:with-param name="Title" select="'Computer system product'"/>
    </xsl:call-template>
    <xsl:call-template name="VerticalSection">
      <xsl:with-param name="Rows" select="galnoFen/Win32_OperatingSystem"/>
      <xsl:with-param name="Title" select="'Operating system'"/>
    </xsl:call-template>
    <xsl:call-template name="VerticalSection">
      <xsl:with-param name="Rows" select="galnoFen/Win32_Processor"/>
      <xsl:with-param name="Title" select="'Processor'"/>
    </xsl:call-template>
    <xsl:call-template name="VerticalSection">
      <xsl:with-param name="Rows" select="galnoFen/Win32_LogicalMemoryConfiguration"/>
      <xsl:with-param name="Title" select="'Logical memory configuration'"/>
    </xsl:call-template>
    <xsl:call-template name="VerticalSection">
      <xsl:with-param name="Rows" select="galnoFen/Win32_DiskDrive"/>
      <xsl:with-param name="Title" select="'Disk drive'"/>
    </xsl:call-template>
    <xsl:call-template name="VerticalSection">
      <xsl:with-param name="Rows" select="galnoFen/Win32_VideoController"/>
      <xsl:with-param name="Title" select="'Video controller'"/>
    </xsl:call-template>
  </xsl:template>

  <!-- One table per section: a title row, then for every row of the section each column as a
       name / value pair. Several rows get a numbered sub heading each. Empty values show "-". -->
  <xsl:template name="VerticalSection">
    <xsl:param name="Rows"/>
    <xsl:param name="Title"/>
    <xsl:if test="$Rows">
      <table cellspacing="1" cellpadding="3" width="100%" border="1" bordercolor="#cccccc">
        <tr bgcolor="#E1E1E1">
          <td valign="top" colspan="2" bordercolor="#cccccc" class="boldorange"><xsl:value-of select="$Title"/></td>
        </tr>
        <xsl:for-each select="$Rows">
          <xsl:if test="last() &gt; 1">
            <tr bgcolor="#F3F3F3">
              <td valign="top" colspan="2" bordercolor="#cccccc" class="boldgrey"><xsl:value-of select="$Title"/><xsl:text> </xsl:text><xsl:value-of select="position()"/></td>
            </tr>
          </xsl:if>
          <xsl:for-each select="*">
            <tr>
              <td valign="top" bordercolor="#cccccc" width="50%" class="boldgrey"><xsl:value-of select="name()"/></td>
              <xsl:choose>
                <xsl:when test="string-length(.)=0">
                  <td valign="top" bordercolor="#cccccc">-</td>
                </xsl:when>
                <xsl:otherwise>
                  <td valign="top" bordercolor="#cccccc"><xsl:value-of select="."/></td>
                </xsl:otherwise>
              </xsl:choose>
            </tr>
          </xsl:for-each>
        </xsl:for-each>
      </table>
    </xsl:if>
  </xsl:template>
</xsl:stylesheet>
