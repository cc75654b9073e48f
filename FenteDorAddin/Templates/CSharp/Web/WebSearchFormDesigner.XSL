<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the markup of the web search page of a data entry definition (C#). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="Language">C#</xsl:param>
  <xsl:param name="Ext">cs</xsl:param>
  <xsl:variable name="cls" select="/*/SearchScreenClass/@ClassName"/>
  <xsl:variable name="keys" select="/*/DLClass/SelectCommand/Parameters/Parameter"/>

  <xsl:template match="/*">&lt;%@ Page Language="<xsl:value-of select="$Language"/>" AutoEventWireup="false" CodeFile="<xsl:value-of select="$cls"/>.aspx.<xsl:value-of select="$Ext"/>" Inherits="<xsl:value-of select="$cls"/>" %&gt;
&lt;html xmlns="http://www.w3.org/1999/xhtml"&gt;
&lt;head runat="server"&gt;
    &lt;title&gt;<xsl:call-template name="x"><xsl:with-param name="s" select="Name"/></xsl:call-template> Search&lt;/title&gt;
&lt;/head&gt;
&lt;body&gt;
    &lt;form id="form1" runat="server"&gt;
        &lt;table&gt;<xsl:for-each select="SearchScreenClass/Mappings/Mapping">
            &lt;tr&gt;&lt;td&gt;&lt;asp:Label ID="<xsl:value-of select="@ControlLabelName"/>" runat="server" Text="<xsl:call-template name="x"><xsl:with-param name="s" select="@ControlLabelText"/></xsl:call-template>" /&gt;&lt;/td&gt;&lt;td&gt;&lt;asp:TextBox ID="<xsl:value-of select="@ControlName"/>" runat="server" /&gt;&lt;/td&gt;&lt;/tr&gt;</xsl:for-each>
        &lt;/table&gt;
        &lt;asp:Button ID="btnSearch" runat="server" Text="Search" /&gt;
        &lt;asp:Button ID="btnNew" runat="server" Text="New" /&gt;
        &lt;asp:GridView ID="SearchResultGridView" runat="server" AutoGenerateColumns="true"&gt;
            &lt;Columns&gt;
                &lt;asp:HyperLinkField Text="Open" DataNavigateUrlFields="<xsl:for-each select="$keys"><xsl:value-of select="@SourceColumn"/><xsl:if test="position()!=last()">,</xsl:if></xsl:for-each>" DataNavigateUrlFormatString="<xsl:value-of select="DataEntryFormClass/@ClassName"/>.aspx?<xsl:for-each select="$keys"><xsl:value-of select="@SourceColumn"/>={<xsl:value-of select="position()-1"/>}<xsl:if test="position()!=last()">&amp;amp;</xsl:if></xsl:for-each>" /&gt;
            &lt;/Columns&gt;
        &lt;/asp:GridView&gt;
        &lt;asp:Label ID="lblRecordCount" runat="server" /&gt;
    &lt;/form&gt;
&lt;/body&gt;
&lt;/html&gt;
</xsl:template>

  <!-- Escapes a text for the markup. -->
  <xsl:template name="x">
    <xsl:param name="s"/>
    <xsl:choose>
      <xsl:when test="contains($s, '&amp;')"><xsl:call-template name="x"><xsl:with-param name="s" select="substring-before($s, '&amp;')"/></xsl:call-template>&amp;amp;<xsl:call-template name="x"><xsl:with-param name="s" select="substring-after($s, '&amp;')"/></xsl:call-template></xsl:when>
      <xsl:when test="contains($s, '&lt;')"><xsl:call-template name="x"><xsl:with-param name="s" select="substring-before($s, '&lt;')"/></xsl:call-template>&amp;lt;<xsl:call-template name="x"><xsl:with-param name="s" select="substring-after($s, '&lt;')"/></xsl:call-template></xsl:when>
      <xsl:when test="contains($s, '&quot;')"><xsl:call-template name="x"><xsl:with-param name="s" select="substring-before($s, '&quot;')"/></xsl:call-template>&amp;quot;<xsl:call-template name="x"><xsl:with-param name="s" select="substring-after($s, '&quot;')"/></xsl:call-template></xsl:when>
      <xsl:otherwise><xsl:value-of select="$s"/></xsl:otherwise>
    </xsl:choose>
  </xsl:template>
</xsl:stylesheet>
