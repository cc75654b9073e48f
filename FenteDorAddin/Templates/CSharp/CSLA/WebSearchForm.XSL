<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the code file of the web default page, which GenerateWebDefaultPage names for C# (C#). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>

  <xsl:template match="/*">using System;
using FenteDor.Services;

#region "Class Header Comments"
// FenteDor Information
// &lt;datasource&gt;&lt;/datasource&gt;
// &lt;project&gt;&lt;/project&gt;
// &lt;class&gt;WebDefaultPage&lt;/class&gt;
// &lt;name&gt;Default&lt;/name&gt;
// &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
// &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
// &lt;overwrite_ui&gt;N&lt;/overwrite_ui&gt;
#endregion
public partial class _Default : System.Web.UI.Page
{
}
</xsl:template>
</xsl:stylesheet>
