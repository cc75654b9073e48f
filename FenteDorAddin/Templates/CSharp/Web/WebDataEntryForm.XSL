<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the code file of the web data entry page of a data entry definition (C#).
     The keys of the record come in the query string. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="cls" select="/*/DataEntryFormClass/@ClassName"/>
  <xsl:variable name="bl" select="/*/BLClass/@ClassName"/>
  <xsl:variable name="keys" select="/*/DLClass/SelectCommand/Parameters/Parameter"/>
  <xsl:variable name="bm" select="/*/BLClass/Mappings/Mapping"/>

  <xsl:template match="/*">using System;
using FenteDor.Services;
<xsl:for-each select="BLClass/@BLNamespace|DLClass/@DLNamespace"><xsl:if test=".!=''">using <xsl:value-of select="."/>;
</xsl:if></xsl:for-each>
#region "Class Header Comments"
// FenteDor Information
// &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
// &lt;project&gt;<xsl:value-of select="ProjectName"/>&lt;/project&gt;
// &lt;class&gt;WebDataEntryForm&lt;/class&gt;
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
        btnSave.Click += new EventHandler(btnSave_Click);
        btnDelete.Click += new EventHandler(btnDelete_Click);
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Shows the record named by the query string, or an empty one&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    protected void Page_Load(object sender, EventArgs e)
    {
        if (IsPostBack)
            return;<xsl:for-each select="DataEntryFormClass/Mappings/Mapping[@ControlType='ComboBox' and @LookupClass!='']">
        <xsl:text>&#10;        </xsl:text><xsl:value-of select="@ControlName"/>.DataSource = <xsl:value-of select="@LookupClass"/>.GetList();
        <xsl:value-of select="@ControlName"/>.DataTextField = "Value";
        <xsl:value-of select="@ControlName"/>.DataValueField = "Key";
        <xsl:value-of select="@ControlName"/>.DataBind();</xsl:for-each>
        if (IsNew())
            return;
        <xsl:value-of select="$bl"/> record = <xsl:value-of select="$bl"/>.GetRecord(<xsl:call-template name="qkeys"/>);<xsl:for-each select="DataEntryFormClass/Mappings/Mapping">
        <xsl:text>&#10;        </xsl:text><xsl:value-of select="@ControlName"/>.<xsl:call-template name="prop"/> = record.<xsl:value-of select="@PropertyName"/><xsl:if test="not(@ControlType='CheckBox')">.ToString()</xsl:if>;</xsl:for-each>
        btnDelete.Visible = <xsl:value-of select="$bl"/>.CanDeleteObject();
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Saves the record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    protected void btnSave_Click(object sender, EventArgs e)
    {
        try
        {
            <xsl:value-of select="$bl"/> record = IsNew() ? <xsl:value-of select="$bl"/>.NewRecord() : <xsl:value-of select="$bl"/>.GetRecord(<xsl:call-template name="qkeys"/>);<xsl:for-each select="DataEntryFormClass/Mappings/Mapping"><xsl:variable name="p" select="@PropertyName"/><xsl:if test="not($bm[@PropertyName=$p]/@IsReadOnly='true')">
            <xsl:choose><xsl:when test="@ControlType='CheckBox'"><xsl:text>&#10;            </xsl:text>record.<xsl:value-of select="$p"/> = <xsl:value-of select="@ControlName"/>.Checked;</xsl:when><xsl:otherwise><xsl:text>&#10;            </xsl:text>if (<xsl:value-of select="@ControlName"/>.<xsl:call-template name="prop"/>.Length &gt; 0)
                record.<xsl:value-of select="$p"/> = (<xsl:value-of select="@DataType"/>)Convert.ChangeType(<xsl:value-of select="@ControlName"/>.<xsl:call-template name="prop"/>, typeof(<xsl:value-of select="@DataType"/>));</xsl:otherwise></xsl:choose></xsl:if></xsl:for-each>
            record.Save();
            Response.Redirect("<xsl:value-of select="SearchScreenClass/@ClassName"/>.aspx", false);
        }
        catch (Exception ex)
        {
            lblMessage.Text = ex.Message;
        }
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Deletes the record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    protected void btnDelete_Click(object sender, EventArgs e)
    {
        try
        {
            if (!IsNew())
                <xsl:value-of select="$bl"/>.DeleteRecord(<xsl:call-template name="qkeys"/>);
            Response.Redirect("<xsl:value-of select="SearchScreenClass/@ClassName"/>.aspx", false);
        }
        catch (Exception ex)
        {
            lblMessage.Text = ex.Message;
        }
    }
    //&lt;end_overwrite&gt;

    #endregion

    #region "Methods"

    /// &lt;summary&gt;Whether the query string names no record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private bool IsNew()
    {
        return string.IsNullOrEmpty(Request.QueryString["<xsl:value-of select="$keys[1]/@SourceColumn"/>"]);
    }
    //&lt;end_overwrite&gt;

    #endregion
}
</xsl:template>

  <xsl:template name="prop">
    <xsl:choose>
      <xsl:when test="@ControlType='CheckBox'">Checked</xsl:when>
      <xsl:when test="@ControlType='ComboBox'">SelectedValue</xsl:when>
      <xsl:otherwise>Text</xsl:otherwise>
    </xsl:choose>
  </xsl:template>

  <xsl:template name="qkeys">
    <xsl:for-each select="$keys">(<xsl:value-of select="@NetDataType"/>)Convert.ChangeType(Request.QueryString["<xsl:value-of select="@SourceColumn"/>"], typeof(<xsl:value-of select="@NetDataType"/>))<xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>
  </xsl:template>
</xsl:stylesheet>
