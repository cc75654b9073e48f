<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the code of the Windows data entry form of a data entry definition (C#). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="cls" select="/*/DataEntryFormClass/@ClassName"/>
  <xsl:variable name="bl" select="/*/BLClass/@ClassName"/>
  <xsl:variable name="keys" select="/*/DLClass/SelectCommand/Parameters/Parameter"/>
  <xsl:variable name="m" select="/*/DataEntryFormClass/Mappings/Mapping"/>
  <xsl:variable name="ns" select="string(/*/DataEntryFormClass/@PLNamespace)"/>

  <xsl:template match="/*">using System;
using System.Data;
using System.Windows.Forms;
using FenteDor.Services;
<xsl:for-each select="BLClass/@BLNamespace|DLClass/@DLNamespace"><xsl:if test=".!='' and .!=$ns">using <xsl:value-of select="."/>;
</xsl:if></xsl:for-each>
#region "Class Header Comments"
// FenteDor Information
// &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
// &lt;project&gt;<xsl:value-of select="ProjectName"/>&lt;/project&gt;
// &lt;class&gt;WinDataEntryForm&lt;/class&gt;
// &lt;name&gt;<xsl:value-of select="$cls"/>&lt;/name&gt;
// &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
// &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
// &lt;overwrite_ui&gt;N&lt;/overwrite_ui&gt;
// &lt;overwrite_private_variables&gt;Y&lt;/overwrite_private_variables&gt;
// &lt;overwrite_public_variables&gt;Y&lt;/overwrite_public_variables&gt;
#endregion
<xsl:if test="$ns!=''">namespace <xsl:value-of select="$ns"/>
{
</xsl:if>public partial class <xsl:value-of select="$cls"/> : Form
{
    #region "Private Variables"
    private const string CLASS_NAME = "<xsl:value-of select="$cls"/>";
    private <xsl:value-of select="$bl"/> mRecord;
    #endregion

    #region "Public Variables"
    public DataSet SearchDataSet;
    public int RecordNumber;
    public string FormMode = "View";
    #endregion

    #region "Public Methods"

    /// &lt;summary&gt;Builds the form&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public <xsl:value-of select="$cls"/>()
    {
        InitializeComponent();
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Shows a record read-only&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public void ViewData(<xsl:call-template name="args"/>)
    {
        mRecord = <xsl:value-of select="$bl"/>.GetRecord(<xsl:call-template name="call"/>);
        FormMode = "View";
        ShowRecord();
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Shows a record for editing&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public void EditData(<xsl:call-template name="args"/>)
    {
        mRecord = <xsl:value-of select="$bl"/>.GetRecord(<xsl:call-template name="call"/>);
        mRecord.BeginEdit();
        FormMode = "Edit";
        ShowRecord();
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Starts a new record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public void AddRecord()
    {
        mRecord = <xsl:value-of select="$bl"/>.NewRecord();
        mRecord.BeginEdit();
        FormMode = "Add";
        ShowRecord();
    }
    //&lt;end_overwrite&gt;

    #endregion

    #region "Event Handlers"

    /// &lt;summary&gt;Fills the lookups&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void <xsl:value-of select="$cls"/>_Load(object sender, EventArgs e)
    {
        try
        {
            ErrorProvider1.DataSource = RecordBindingSource;<xsl:for-each select="$m[@ControlType='ComboBox' and @LookupClass!='']">
            <xsl:text>&#10;            </xsl:text><xsl:value-of select="@ControlName"/>.DataSource = <xsl:value-of select="@LookupClass"/>.GetList();</xsl:for-each>
        }
        catch (Exception ex)
        {
            PublishException(ex, "<xsl:value-of select="$cls"/>_Load");
        }
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Offers to save a changed record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void <xsl:value-of select="$cls"/>_FormClosing(object sender, FormClosingEventArgs e)
    {
        try
        {
            if (FormMode != "View" &amp;&amp; mRecord != null &amp;&amp; mRecord.IsDirty
                &amp;&amp; MessageBox.Show("The record has been modified. Do you want to save the changes?", "Save", MessageBoxButtons.YesNo) == DialogResult.Yes)
                SaveRecord();
        }
        catch (Exception ex)
        {
            PublishException(ex, "<xsl:value-of select="$cls"/>_FormClosing");
            e.Cancel = true;
        }
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Saves the record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void btnSave_Click(object sender, EventArgs e)
    {
        try
        {
            SaveRecord();
        }
        catch (Exception ex)
        {
            PublishException(ex, "btnSave_Click");
        }
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Undoes the changes&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void btnCancel_Click(object sender, EventArgs e)
    {
        try
        {
            mRecord.CancelEdit();
            mRecord.BeginEdit();
            ShowRecord();
        }
        catch (Exception ex)
        {
            PublishException(ex, "btnCancel_Click");
        }
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Starts a new record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void btnAdd_Click(object sender, EventArgs e)
    {
        try
        {
            AddRecord();
        }
        catch (Exception ex)
        {
            PublishException(ex, "btnAdd_Click");
        }
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Deletes the record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void btnDelete_Click(object sender, EventArgs e)
    {
        try
        {
            if (MessageBox.Show("Do you want to delete the record?", "Delete", MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                <xsl:value-of select="$bl"/>.DeleteRecord(<xsl:for-each select="$keys">mRecord.<xsl:call-template name="prop"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>);
                mRecord = null;
                this.Close();
            }
        }
        catch (Exception ex)
        {
            PublishException(ex, "btnDelete_Click");
        }
    }
    //&lt;end_overwrite&gt;
<xsl:call-template name="nav"><xsl:with-param name="n">First</xsl:with-param><xsl:with-param name="i">0</xsl:with-param></xsl:call-template>
<xsl:call-template name="nav"><xsl:with-param name="n">Previous</xsl:with-param><xsl:with-param name="i">RecordNumber - 1</xsl:with-param></xsl:call-template>
<xsl:call-template name="nav"><xsl:with-param name="n">Next</xsl:with-param><xsl:with-param name="i">RecordNumber + 1</xsl:with-param></xsl:call-template>
<xsl:call-template name="nav"><xsl:with-param name="n">Last</xsl:with-param><xsl:with-param name="i">SearchDataSet.Tables[0].Rows.Count - 1</xsl:with-param></xsl:call-template>
    #endregion

    #region "Methods"

    /// &lt;summary&gt;Shows the record of the search result at Index&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void MoveTo(int Index)
    {
        if (SearchDataSet == null || Index &lt; 0 || Index &gt;= SearchDataSet.Tables[0].Rows.Count)
            return;
        DataRow row = SearchDataSet.Tables[0].Rows[Index];
        if (FormMode == "Edit")
            EditData(<xsl:call-template name="rowkeys"/>);
        else
            ViewData(<xsl:call-template name="rowkeys"/>);
        RecordNumber = Index;
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Saves the record and goes on editing it&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void SaveRecord()
    {
        RecordBindingSource.EndEdit();
        <xsl:value-of select="$bl"/> saved = mRecord.Clone();
        mRecord = saved.Save();
        mRecord.BeginEdit();
        FormMode = "Edit";
        ShowRecord();
        MessageBox.Show("Data saved successfully");
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Binds the record and sets the controls for the mode&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void ShowRecord()
    {
        bool editable = FormMode != "View";
        RecordBindingSource.DataSource = mRecord;<xsl:for-each select="ChildDataSources/ChildDataSource"><xsl:text>&#10;        </xsl:text><xsl:call-template name="coll"/>BindingSource.DataSource = mRecord.<xsl:call-template name="coll"/>;<xsl:text>&#10;        </xsl:text><xsl:call-template name="coll"/>DataGridView.ReadOnly = !editable;</xsl:for-each>
        RecordBindingSource.ResetBindings(false);<xsl:for-each select="$m">
        <xsl:text>&#10;        </xsl:text><xsl:value-of select="@ControlName"/>.Enabled = editable;</xsl:for-each>
        btnSave.Visible = editable;
        btnCancel.Visible = editable;
        btnDelete.Visible = editable &amp;&amp; <xsl:value-of select="$bl"/>.CanDeleteObject();
        btnAdd.Visible = <xsl:value-of select="$bl"/>.CanAddObject();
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

  <xsl:template name="nav">
    <xsl:param name="n"/>
    <xsl:param name="i"/>
    /// &lt;summary&gt;Goes to the <xsl:value-of select="$n"/> record of the search result&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void btn<xsl:value-of select="$n"/>_Click(object sender, EventArgs e)
    {
        try
        {
            if (SearchDataSet != null)
                MoveTo(<xsl:value-of select="$i"/>);
        }
        catch (Exception ex)
        {
            PublishException(ex, "btn<xsl:value-of select="$n"/>_Click");
        }
    }
    //&lt;end_overwrite&gt;
</xsl:template>

  <xsl:template name="coll"><xsl:value-of select="translate(ChildTable, ' ', '')"/>Collection</xsl:template>

  <xsl:template name="pname">
    <xsl:choose>
      <xsl:when test="@SourceColumn!=''"><xsl:value-of select="translate(@SourceColumn, ' ', '')"/></xsl:when>
      <xsl:otherwise><xsl:value-of select="translate(@Name, '@: ', '')"/></xsl:otherwise>
    </xsl:choose>
  </xsl:template>

  <xsl:template name="prop">
    <xsl:choose>
      <xsl:when test="@PropertyMapping!=''"><xsl:value-of select="@PropertyMapping"/></xsl:when>
      <xsl:otherwise><xsl:call-template name="pname"/></xsl:otherwise>
    </xsl:choose>
  </xsl:template>

  <xsl:template name="args">
    <xsl:for-each select="$keys"><xsl:value-of select="@NetDataType"/><xsl:text> </xsl:text><xsl:call-template name="pname"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>
  </xsl:template>

  <xsl:template name="call">
    <xsl:for-each select="$keys"><xsl:call-template name="pname"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>
  </xsl:template>

  <xsl:template name="rowkeys">
    <xsl:for-each select="$keys">(<xsl:value-of select="@NetDataType"/>)Convert.ChangeType(row["<xsl:value-of select="@SourceColumn"/>"], typeof(<xsl:value-of select="@NetDataType"/>))<xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>
  </xsl:template>
</xsl:stylesheet>
