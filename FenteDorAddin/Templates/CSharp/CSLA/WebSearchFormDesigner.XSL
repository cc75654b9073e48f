<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the markup of the web default page, which GenerateWebDefaultPage names for C# (C#). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="Language">C#</xsl:param>
  <xsl:param name="Ext">cs</xsl:param>

  <xsl:template match="/*">&lt;%@ Page Language="<xsl:value-of select="$Language"/>" AutoEventWireup="false" CodeFile="Default.aspx.<xsl:value-of select="$Ext"/>" Inherits="_Default" %&gt;
&lt;html xmlns="http://www.w3.org/1999/xhtml"&gt;
&lt;head runat="server"&gt;
    &lt;title&gt;Home&lt;/title&gt;
&lt;/head&gt;
&lt;body&gt;
    &lt;form id="form1" runat="server"&gt;
        &lt;asp:SiteMapDataSource ID="SiteMapDataSource1" runat="server" /&gt;
        &lt;asp:TreeView ID="SiteTreeView" runat="server" DataSourceID="SiteMapDataSource1" /&gt;
    &lt;/form&gt;
&lt;/body&gt;
&lt;/html&gt;
</xsl:template>

</xsl:stylesheet>
