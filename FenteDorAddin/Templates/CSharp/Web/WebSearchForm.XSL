<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the code file of the web search page of a data entry definition (C#). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="cls" select="/*/SearchScreenClass/@ClassName"/>

  <xsl:template match="/*">using System;
using System.Data;
using FenteDor.Services;
<xsl:for-each select="DLClass/@DLNamespace"><xsl:if test=".!=''">using <xsl:value-of select="."/>;
</xsl:if></xsl:for-each>
#region "Class Header Comments"
// FenteDor Information
// &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
// &lt;project&gt;<xsl:value-of select="ProjectName"/>&lt;/project&gt;
// &lt;class&gt;WebSearchForm&lt;/class&gt;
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
        btnSearch.Click += new EventHandler(btnSearch_Click);
        btnNew.Click += new EventHandler(btnNew_Click);
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Lists the records when the page opens&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    protected void Page_Load(object sender, EventArgs e)
    {
        if (!IsPostBack)
            Search();
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Lists the records that fit the criteria&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    protected void btnSearch_Click(object sender, EventArgs e)
    {
        Search();
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Adds a record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    protected void btnNew_Click(object sender, EventArgs e)
    {
        Response.Redirect("<xsl:value-of select="DataEntryFormClass/@ClassName"/>.aspx");
    }
    //&lt;end_overwrite&gt;

    #endregion

    #region "Methods"

    /// &lt;summary&gt;Reads the records and shows those that fit the criteria; the print page prints them&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void Search()
    {
        string filter = string.Empty;
        DataSet ds = <xsl:value-of select="DLClass/@ClassName"/>.GetSearchDataSet();<xsl:for-each select="SearchScreenClass/Mappings/Mapping">
        if (<xsl:value-of select="@ControlName"/>.Text.Length &gt; 0)
            filter = filter + (filter.Length &gt; 0 ? " AND " : "") + Criterion("<xsl:value-of select="@PropertyName"/>", <xsl:value-of select="@ControlName"/>.Text);</xsl:for-each>
        ds.Tables[0].DefaultView.RowFilter = filter;
        SearchResultGridView.DataSource = ds.Tables[0].DefaultView;
        SearchResultGridView.DataBind();
        lblRecordCount.Text = ds.Tables[0].DefaultView.Count + " records retrieved";
        Session["PrintDataSet"] = ds;
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;A filter on the start of a column's text; the text is taken literally&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private static string Criterion(string Column, string Text)
    {
        System.Text.StringBuilder value = new System.Text.StringBuilder();
        foreach (char c in Text)
        {
            if ("*%[]".IndexOf(c) &gt;= 0)
                value.Append("[").Append(c).Append("]");
            else if (c == '\'')
                value.Append("''");
            else
                value.Append(c);
        }
        return "Convert([" + Column + "], 'System.String') LIKE '" + value.ToString() + "*'";
    }
    //&lt;end_overwrite&gt;

    #endregion
}
</xsl:template>
</xsl:stylesheet>
