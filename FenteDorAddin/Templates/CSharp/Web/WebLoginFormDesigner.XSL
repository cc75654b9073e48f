<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the markup of the web login page from Projects\Miscelleneous\WebLoginForm.xml (C#). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="Language">C#</xsl:param>
  <xsl:param name="Ext">cs</xsl:param>
  <xsl:variable name="cls" select="/*/@ClassName"/>

  <xsl:template match="/*">&lt;%@ Page Language="<xsl:value-of select="$Language"/>" AutoEventWireup="false" CodeFile="<xsl:value-of select="$cls"/>.aspx.<xsl:value-of select="$Ext"/>" Inherits="<xsl:value-of select="$cls"/>" %&gt;
&lt;html xmlns="http://www.w3.org/1999/xhtml"&gt;
&lt;head runat="server"&gt;
    &lt;title&gt;<xsl:call-template name="x"><xsl:with-param name="s" select="Text"/></xsl:call-template>&lt;/title&gt;
&lt;/head&gt;
&lt;body&gt;
    &lt;form id="form1" runat="server"&gt;
        &lt;table&gt;
            &lt;tr&gt;&lt;td&gt;&lt;asp:Label ID="lblUserID" runat="server" Text="User name" /&gt;&lt;/td&gt;&lt;td&gt;&lt;asp:TextBox ID="txtUserID" runat="server" /&gt;&lt;/td&gt;&lt;/tr&gt;
            &lt;tr&gt;&lt;td&gt;&lt;asp:Label ID="lblPassword" runat="server" Text="Password" /&gt;&lt;/td&gt;&lt;td&gt;&lt;asp:TextBox ID="txtPassword" runat="server" TextMode="Password" /&gt;&lt;/td&gt;&lt;/tr&gt;
        &lt;/table&gt;
        &lt;asp:Button ID="btnLogin" runat="server" Text="Login" /&gt;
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
