<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the code file of the web search page of a data entry definition (Visual Basic). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="cls" select="/*/SearchScreenClass/@ClassName"/>

  <xsl:template match="/*">Imports FenteDor.Services

#Region "Class Header Comments"
' FenteDor Information
' &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
' &lt;project&gt;<xsl:value-of select="ProjectName"/>&lt;/project&gt;
' &lt;class&gt;WebSearchForm&lt;/class&gt;
' &lt;name&gt;<xsl:value-of select="$cls"/>&lt;/name&gt;
' &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
' &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
' &lt;overwrite_ui&gt;N&lt;/overwrite_ui&gt;
#End Region
Partial Class <xsl:value-of select="$cls"/>
    Inherits System.Web.UI.Page

    #Region "Event Handlers"

    ''' &lt;summary&gt;Lists the records when the page opens&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then Search()
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Lists the records that fit the criteria&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Protected Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Search()
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Adds a record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Protected Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Response.Redirect("<xsl:value-of select="DataEntryFormClass/@ClassName"/>.aspx")
    End Sub
    '&lt;end_overwrite&gt;

    #End Region

    #Region "Methods"

    ''' &lt;summary&gt;Reads the records and shows those that fit the criteria; the print page prints them&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub Search()
        Dim filter As String = String.Empty
        Dim ds As DataSet = <xsl:value-of select="DLClass/@ClassName"/>.GetSearchDataSet()<xsl:for-each select="SearchScreenClass/Mappings/Mapping">
        If <xsl:value-of select="@ControlName"/>.Text.Length > 0 Then filter = filter &amp; If(filter.Length > 0, " AND ", "") &amp; Criterion("<xsl:value-of select="@PropertyName"/>", <xsl:value-of select="@ControlName"/>.Text)</xsl:for-each>
        ds.Tables(0).DefaultView.RowFilter = filter
        SearchResultGridView.DataSource = ds.Tables(0).DefaultView
        SearchResultGridView.DataBind()
        lblRecordCount.Text = ds.Tables(0).DefaultView.Count &amp; " records retrieved"
        Session("PrintDataSet") = ds
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;A filter on the start of a column's text; the text is taken literally&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Shared Function Criterion(ByVal Column As String, ByVal Text As String) As String
        Dim value As New System.Text.StringBuilder()
        For Each c As Char In Text
            If "*%[]".IndexOf(c) >= 0 Then
                value.Append("[").Append(c).Append("]")
            ElseIf c = "'"c Then
                value.Append("''")
            Else
                value.Append(c)
            End If
        Next
        Return "Convert([" &amp; Column &amp; "], 'System.String') LIKE '" &amp; value.ToString() &amp; "*'"
    End Function
    '&lt;end_overwrite&gt;

    #End Region

End Class
</xsl:template>
</xsl:stylesheet>
