<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the code file of the web print page from Projects\Miscelleneous\WebPrintForm.xml (C#).
     It prints the last search result of the session. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="cls" select="/*/@ClassName"/>

  <xsl:template match="/*">using System;
using FenteDor.Services;

#region "Class Header Comments"
// FenteDor Information
// &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
// &lt;project&gt;&lt;/project&gt;
// &lt;class&gt;WebPrintForm&lt;/class&gt;
// &lt;name&gt;<xsl:value-of select="$cls"/>&lt;/name&gt;
// &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
// &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
// &lt;overwrite_ui&gt;N&lt;/overwrite_ui&gt;
#endregion
public partial class <xsl:value-of select="$cls"/> : System.Web.UI.Page
{
    #region "Event Handlers"

    /// &lt;summary&gt;Wires the events of the page&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    protected override void OnInit(EventArgs e)
    {
        base.OnInit(e);
        this.Load += new EventHandler(Page_Load);
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Shows the last search result&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    protected void Page_Load(object sender, EventArgs e)
    {
        System.Data.DataSet ds = Session["PrintDataSet"] as System.Data.DataSet;
        if (ds != null)
        {
            PrintGridView.DataSource = ds.Tables[0].DefaultView;
            PrintGridView.DataBind();
        }
    }
    //&lt;end_overwrite&gt;

    #endregion
}
</xsl:template>
</xsl:stylesheet>
