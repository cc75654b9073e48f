<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the code file of the web data entry page of a data entry definition (Visual Basic).
     The keys of the record come in the query string. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="cls" select="/*/DataEntryFormClass/@ClassName"/>
  <xsl:variable name="bl" select="/*/BLClass/@ClassName"/>
  <xsl:variable name="keys" select="/*/DLClass/SelectCommand/Parameters/Parameter"/>
  <xsl:variable name="bm" select="/*/BLClass/Mappings/Mapping"/>

  <xsl:template match="/*">Imports FenteDor.Services

#Region "Class Header Comments"
' FenteDor Information
' &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
' &lt;project&gt;<xsl:value-of select="ProjectName"/>&lt;/project&gt;
' &lt;class&gt;WebDataEntryForm&lt;/class&gt;
' &lt;name&gt;<xsl:value-of select="$cls"/>&lt;/name&gt;
' &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
' &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
' &lt;overwrite_ui&gt;N&lt;/overwrite_ui&gt;
#End Region
Partial Class <xsl:value-of select="$cls"/>
    Inherits System.Web.UI.Page

    #Region "Event Handlers"

    ''' &lt;summary&gt;Shows the record named by the query string, or an empty one&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If IsPostBack Then Return<xsl:for-each select="DataEntryFormClass/Mappings/Mapping[@ControlType='ComboBox' and @LookupClass!='']">
        <xsl:text>&#10;        </xsl:text><xsl:value-of select="@ControlName"/>.DataSource = <xsl:value-of select="@LookupClass"/>.GetList()
        <xsl:value-of select="@ControlName"/>.DataTextField = "Value"
        <xsl:value-of select="@ControlName"/>.DataValueField = "Key"
        <xsl:value-of select="@ControlName"/>.DataBind()</xsl:for-each>
        If IsNew() Then Return
        Dim record As <xsl:value-of select="$bl"/> = <xsl:value-of select="$bl"/>.GetRecord(<xsl:call-template name="qkeys"/>)<xsl:for-each select="DataEntryFormClass/Mappings/Mapping">
        <xsl:text>&#10;        </xsl:text><xsl:value-of select="@ControlName"/>.<xsl:call-template name="prop"/> = record.<xsl:value-of select="@PropertyName"/><xsl:if test="not(@ControlType='CheckBox')">.ToString()</xsl:if></xsl:for-each>
        btnDelete.Visible = <xsl:value-of select="$bl"/>.CanDeleteObject()
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Saves the record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            Dim record As <xsl:value-of select="$bl"/>
            If IsNew() Then
                record = <xsl:value-of select="$bl"/>.NewRecord()
            Else
                record = <xsl:value-of select="$bl"/>.GetRecord(<xsl:call-template name="qkeys"/>)
            End If<xsl:for-each select="DataEntryFormClass/Mappings/Mapping"><xsl:variable name="p" select="@PropertyName"/><xsl:if test="not($bm[@PropertyName=$p]/@IsReadOnly='true')">
            <xsl:choose><xsl:when test="@ControlType='CheckBox'"><xsl:text>&#10;            </xsl:text>record.<xsl:value-of select="$p"/> = <xsl:value-of select="@ControlName"/>.Checked</xsl:when><xsl:otherwise><xsl:text>&#10;            </xsl:text>If <xsl:value-of select="@ControlName"/>.<xsl:call-template name="prop"/>.Length > 0 Then record.<xsl:value-of select="$p"/> = CType(<xsl:value-of select="@ControlName"/>.<xsl:call-template name="prop"/>, <xsl:value-of select="translate(@DataType, '[]', '()')"/>)</xsl:otherwise></xsl:choose></xsl:if></xsl:for-each>
            record.Save()
            Response.Redirect("<xsl:value-of select="SearchScreenClass/@ClassName"/>.aspx")
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            lblMessage.Text = ex.Message
        End Try
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Deletes the record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Protected Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            If Not IsNew() Then <xsl:value-of select="$bl"/>.DeleteRecord(<xsl:call-template name="qkeys"/>)
            Response.Redirect("<xsl:value-of select="SearchScreenClass/@ClassName"/>.aspx")
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            lblMessage.Text = ex.Message
        End Try
    End Sub
    '&lt;end_overwrite&gt;

    #End Region

    #Region "Methods"

    ''' &lt;summary&gt;Whether the query string names no record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Function IsNew() As Boolean
        Return String.IsNullOrEmpty(Request.QueryString("<xsl:value-of select="$keys[1]/@SourceColumn"/>"))
    End Function
    '&lt;end_overwrite&gt;

    #End Region

End Class
</xsl:template>

  <xsl:template name="prop">
    <xsl:choose>
      <xsl:when test="@ControlType='CheckBox'">Checked</xsl:when>
      <xsl:when test="@ControlType='ComboBox'">SelectedValue</xsl:when>
      <xsl:otherwise>Text</xsl:otherwise>
    </xsl:choose>
  </xsl:template>

  <xsl:template name="qkeys">
    <xsl:for-each select="$keys">CType(Request.QueryString("<xsl:value-of select="@SourceColumn"/>"), <xsl:value-of select="translate(@NetDataType, '[]', '()')"/>)<xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>
  </xsl:template>
</xsl:stylesheet>
