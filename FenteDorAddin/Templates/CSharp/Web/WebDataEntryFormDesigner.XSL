<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the markup of the web data entry page of a data entry definition (C#). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="Language">C#</xsl:param>
  <xsl:param name="Ext">cs</xsl:param>
  <xsl:variable name="cls" select="/*/DataEntryFormClass/@ClassName"/>

  <xsl:template match="/*">&lt;%@ Page Language="<xsl:value-of select="$Language"/>" AutoEventWireup="false" CodeFile="<xsl:value-of select="$cls"/>.aspx.<xsl:value-of select="$Ext"/>" Inherits="<xsl:value-of select="$cls"/>" %&gt;
&lt;html xmlns="http://www.w3.org/1999/xhtml"&gt;
&lt;head runat="server"&gt;
    &lt;title&gt;<xsl:call-template name="x"><xsl:with-param name="s" select="Name"/></xsl:call-template>&lt;/title&gt;
&lt;/head&gt;
&lt;body&gt;
    &lt;form id="form1" runat="server"&gt;
        &lt;table&gt;<xsl:for-each select="DataEntryFormClass/Mappings/Mapping">
            &lt;tr&gt;&lt;td&gt;&lt;asp:Label ID="<xsl:value-of select="@ControlLabelName"/>" runat="server" Text="<xsl:call-template name="x"><xsl:with-param name="s" select="@ControlLabelText"/></xsl:call-template>" /&gt;&lt;/td&gt;&lt;td&gt;&lt;asp:<xsl:choose><xsl:when test="@ControlType='CheckBox'">CheckBox</xsl:when><xsl:when test="@ControlType='ComboBox'">DropDownList</xsl:when><xsl:otherwise>TextBox</xsl:otherwise></xsl:choose> ID="<xsl:value-of select="@ControlName"/>" runat="server"<xsl:if test="(@ControlType='TextBox' or not(@ControlType)) and @MaxLength &gt; 0"> MaxLength="<xsl:value-of select="@MaxLength"/>"</xsl:if> /&gt;&lt;/td&gt;&lt;/tr&gt;</xsl:for-each>
        &lt;/table&gt;
        &lt;asp:Button ID="btnSave" runat="server" Text="Save" /&gt;
        &lt;asp:Button ID="btnDelete" runat="server" Text="Delete" /&gt;
        &lt;asp:HyperLink ID="lnkSearch" runat="server" NavigateUrl="<xsl:value-of select="SearchScreenClass/@ClassName"/>.aspx" Text="Back" /&gt;
        &lt;asp:Label ID="lblMessage" runat="server" /&gt;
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
