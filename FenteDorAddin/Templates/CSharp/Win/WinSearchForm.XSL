<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the code of the Windows search form of a data entry definition (C#). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="cls" select="/*/SearchScreenClass/@ClassName"/>
  <xsl:variable name="de" select="/*/DataEntryFormClass/@ClassName"/>
  <xsl:variable name="bl" select="/*/BLClass/@ClassName"/>
  <xsl:variable name="keys" select="/*/DLClass/SelectCommand/Parameters/Parameter"/>
  <xsl:variable name="ns" select="string(/*/SearchScreenClass/@PLNamespace)"/>

  <xsl:template match="/*">using System;
using System.Data;
using System.Windows.Forms;
using FenteDor.Services;
<xsl:call-template name="usings"/>
#region "Class Header Comments"
// FenteDor Information
// &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
// &lt;project&gt;<xsl:value-of select="ProjectName"/>&lt;/project&gt;
// &lt;class&gt;WinSearchForm&lt;/class&gt;
// &lt;name&gt;<xsl:value-of select="$cls"/>&lt;/name&gt;
// &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
// &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
// &lt;overwrite_ui&gt;N&lt;/overwrite_ui&gt;
// &lt;overwrite_private_variables&gt;Y&lt;/overwrite_private_variables&gt;
#endregion
<xsl:if test="$ns!=''">namespace <xsl:value-of select="$ns"/>
{
</xsl:if>public partial class <xsl:value-of select="$cls"/> : Form
{
    #region "Private Variables"
    private const string CLASS_NAME = "<xsl:value-of select="$cls"/>";
    private DataSet SearchDataSet;
    #endregion

    #region "Event Handlers"

    /// &lt;summary&gt;Builds the form&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public <xsl:value-of select="$cls"/>()
    {
        InitializeComponent();
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Lists the records when the form opens&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void <xsl:value-of select="$cls"/>_Load(object sender, EventArgs e)
    {
        try
        {
            ApplyAuthorizationRules();
            if (<xsl:value-of select="$bl"/>.CanGetObject())
                Search();
        }
        catch (Exception ex)
        {
            PublishException(ex, "<xsl:value-of select="$cls"/>_Load");
        }
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Lists the records that fit the criteria&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void btnSearch_Click(object sender, EventArgs e)
    {
        try
        {
            Search();
        }
        catch (Exception ex)
        {
            PublishException(ex, "btnSearch_Click");
        }
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Shows the selected record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void btnView_Click(object sender, EventArgs e)
    {
        try
        {
            OpenRecord("View");
        }
        catch (Exception ex)
        {
            PublishException(ex, "btnView_Click");
        }
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Edits the selected record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void btnEdit_Click(object sender, EventArgs e)
    {
        try
        {
            OpenRecord("Edit");
        }
        catch (Exception ex)
        {
            PublishException(ex, "btnEdit_Click");
        }
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Edits the record, or shows it to a user who may not edit&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void SearchResultDataGridView_DoubleClick(object sender, EventArgs e)
    {
        try
        {
            OpenRecord(<xsl:value-of select="$bl"/>.CanEditObject() ? "Edit" : "View");
        }
        catch (Exception ex)
        {
            PublishException(ex, "SearchResultDataGridView_DoubleClick");
        }
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Adds a record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void btnNew_Click(object sender, EventArgs e)
    {
        try
        {
            <xsl:value-of select="$de"/> form = new <xsl:value-of select="$de"/>();
            form.MdiParent = this.MdiParent;
            form.AddRecord();
            form.Show();
        }
        catch (Exception ex)
        {
            PublishException(ex, "btnNew_Click");
        }
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Deletes the selected record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void btnDelete_Click(object sender, EventArgs e)
    {
        try
        {
            if (SearchResultDataGridView.SelectedRows.Count &gt; 0 &amp;&amp; MessageBox.Show("Do you want to delete the selected record?", "Delete", MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                DataGridViewRow row = SearchResultDataGridView.SelectedRows[0];
                <xsl:value-of select="$bl"/>.DeleteRecord(<xsl:call-template name="rowkeys"/>);
                Search();
            }
        }
        catch (Exception ex)
        {
            PublishException(ex, "btnDelete_Click");
        }
    }
    //&lt;end_overwrite&gt;

    #endregion

    #region "Methods"

    /// &lt;summary&gt;Reads the records and shows those that fit the criteria&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void Search()
    {
        string filter = string.Empty;
        SearchDataSet = <xsl:value-of select="DLClass/@ClassName"/>.GetSearchDataSet();<xsl:for-each select="SearchScreenClass/Mappings/Mapping">
        if (<xsl:value-of select="@ControlName"/>.Text.Length &gt; 0)
            filter = filter + (filter.Length &gt; 0 ? " AND " : "") + Criterion("<xsl:value-of select="@PropertyName"/>", <xsl:value-of select="@ControlName"/>.Text);</xsl:for-each>
        SearchDataSet.Tables[0].DefaultView.RowFilter = filter;
        SearchResultDataGridView.DataSource = SearchDataSet.Tables[0].DefaultView;
        lblRecordCount.Text = SearchDataSet.Tables[0].DefaultView.Count + " records retrieved";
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

    /// &lt;summary&gt;Opens the selected record in a data entry form&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void OpenRecord(string FormMode)
    {
        if (SearchResultDataGridView.SelectedRows.Count == 0)
            return;
        DataGridViewRow row = SearchResultDataGridView.SelectedRows[0];
        <xsl:value-of select="$de"/> form = new <xsl:value-of select="$de"/>();
        form.MdiParent = this.MdiParent;
        form.SearchDataSet = SearchDataSet;
        form.RecordNumber = SearchDataSet.Tables[0].Rows.IndexOf(((DataRowView)row.DataBoundItem).Row);
        form.FormMode = FormMode;
        if (FormMode == "Edit")
            form.EditData(<xsl:call-template name="rowkeys"/>);
        else
            form.ViewData(<xsl:call-template name="rowkeys"/>);
        form.Show();
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Enables the buttons the user may use&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void ApplyAuthorizationRules()
    {
        btnSearch.Enabled = <xsl:value-of select="$bl"/>.CanGetObject();
        btnView.Enabled = <xsl:value-of select="$bl"/>.CanGetObject();
        btnEdit.Enabled = <xsl:value-of select="$bl"/>.CanEditObject();
        btnDelete.Enabled = <xsl:value-of select="$bl"/>.CanDeleteObject();
        btnNew.Enabled = <xsl:value-of select="$bl"/>.CanAddObject();
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Shows and logs an error&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void PublishException(Exception ex, string MethodName)
    {
        try
        {
            System.Collections.Specialized.NameValueCollection info = new System.Collections.Specialized.NameValueCollection();
            info.Add("ClassName", CLASS_NAME);
            info.Add("MethodName", MethodName);
            ExceptionPublisher.Display(this, "Exception Display", ex, info);
            ExceptionPublisher.Publish(ex, info);
        }
        catch
        {
        }
    }
    //&lt;end_overwrite&gt;

    #endregion
}
<xsl:if test="$ns!=''">}
</xsl:if></xsl:template>

  <!-- The key values of the grid row. -->
  <xsl:template name="rowkeys">
    <xsl:for-each select="$keys">(<xsl:value-of select="@NetDataType"/>)Convert.ChangeType(row.Cells["<xsl:value-of select="@SourceColumn"/>"].Value, typeof(<xsl:value-of select="@NetDataType"/>))<xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>
  </xsl:template>

  <!-- The namespaces of the other layers named by the definition. -->
  <xsl:template name="usings">
    <xsl:for-each select="BLClass/@BLNamespace|DLClass/@DLNamespace|DataEntryFormClass/@PLNamespace|SearchScreenClass/@PLNamespace">
      <xsl:if test=".!='' and .!=$ns">using <xsl:value-of select="."/>;
</xsl:if>
    </xsl:for-each>
  </xsl:template>
</xsl:stylesheet>
