<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the code of the Windows search form of a data entry definition (Visual Basic). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="cls" select="/*/SearchScreenClass/@ClassName"/>
  <xsl:variable name="de" select="/*/DataEntryFormClass/@ClassName"/>
  <xsl:variable name="bl" select="/*/BLClass/@ClassName"/>
  <xsl:variable name="keys" select="/*/DLClass/SelectCommand/Parameters/Parameter"/>

  <xsl:template match="/*">Imports FenteDor.Services

#Region "Class Header Comments"
' FenteDor Information
' &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
' &lt;project&gt;<xsl:value-of select="ProjectName"/>&lt;/project&gt;
' &lt;class&gt;WinSearchForm&lt;/class&gt;
' &lt;name&gt;<xsl:value-of select="$cls"/>&lt;/name&gt;
' &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
' &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
' &lt;overwrite_ui&gt;N&lt;/overwrite_ui&gt;
' &lt;overwrite_private_variables&gt;Y&lt;/overwrite_private_variables&gt;
#End Region
Public Class <xsl:value-of select="$cls"/>

    #Region "Private Variables"
    Private Const CLASS_NAME As String = "<xsl:value-of select="$cls"/>"
    Private SearchDataSet As DataSet
    #End Region

    #Region "Event Handlers"

    ''' &lt;summary&gt;Lists the records when the form opens&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub <xsl:value-of select="$cls"/>_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ApplyAuthorizationRules()
            If <xsl:value-of select="$bl"/>.CanGetObject() Then Search()
        Catch ex As Exception
            PublishException(ex, "<xsl:value-of select="$cls"/>_Load")
        End Try
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Lists the records that fit the criteria&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Try
            Search()
        Catch ex As Exception
            PublishException(ex, "btnSearch_Click")
        End Try
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Shows the selected record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        Try
            OpenRecord("View")
        Catch ex As Exception
            PublishException(ex, "btnView_Click")
        End Try
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Edits the selected record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Try
            OpenRecord("Edit")
        Catch ex As Exception
            PublishException(ex, "btnEdit_Click")
        End Try
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Edits the record, or shows it to a user who may not edit&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub SearchResultDataGridView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchResultDataGridView.DoubleClick
        Try
            If <xsl:value-of select="$bl"/>.CanEditObject() Then
                OpenRecord("Edit")
            Else
                OpenRecord("View")
            End If
        Catch ex As Exception
            PublishException(ex, "SearchResultDataGridView_DoubleClick")
        End Try
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Adds a record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Try
            If Not Me.MdiParent Is Nothing Then <xsl:value-of select="$de"/>.MdiParent = Me.MdiParent
            <xsl:value-of select="$de"/>.AddRecord()
            <xsl:value-of select="$de"/>.Show()
            <xsl:value-of select="$de"/>.BringToFront()
        Catch ex As Exception
            PublishException(ex, "btnNew_Click")
        End Try
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Deletes the selected record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            If SearchResultDataGridView.SelectedRows.Count > 0 AndAlso MessageBox.Show("Do you want to delete the selected record?", "Delete", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                Dim row As DataGridViewRow = SearchResultDataGridView.SelectedRows(0)
                <xsl:value-of select="$bl"/>.DeleteRecord(<xsl:call-template name="rowkeys"/>)
                Search()
            End If
        Catch ex As Exception
            PublishException(ex, "btnDelete_Click")
        End Try
    End Sub
    '&lt;end_overwrite&gt;

    #End Region

    #Region "Methods"

    ''' &lt;summary&gt;Reads the records and shows those that fit the criteria&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub Search()
        Dim filter As String = String.Empty
        SearchDataSet = <xsl:value-of select="DLClass/@ClassName"/>.GetSearchDataSet()<xsl:for-each select="SearchScreenClass/Mappings/Mapping">
        If <xsl:value-of select="@ControlName"/>.Text.Length > 0 Then filter = filter &amp; If(filter.Length > 0, " AND ", "") &amp; Criterion("<xsl:value-of select="@PropertyName"/>", <xsl:value-of select="@ControlName"/>.Text)</xsl:for-each>
        SearchDataSet.Tables(0).DefaultView.RowFilter = filter
        SearchResultDataGridView.DataSource = SearchDataSet.Tables(0).DefaultView
        lblRecordCount.Text = SearchDataSet.Tables(0).DefaultView.Count &amp; " records retrieved"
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

    ''' &lt;summary&gt;Opens the selected record in the data entry form&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub OpenRecord(ByVal FormMode As String)
        If SearchResultDataGridView.SelectedRows.Count = 0 Then Return
        Dim row As DataGridViewRow = SearchResultDataGridView.SelectedRows(0)
        If Not Me.MdiParent Is Nothing Then <xsl:value-of select="$de"/>.MdiParent = Me.MdiParent
        <xsl:value-of select="$de"/>.SearchDataSet = SearchDataSet
        <xsl:value-of select="$de"/>.RecordNumber = SearchDataSet.Tables(0).Rows.IndexOf(CType(row.DataBoundItem, DataRowView).Row)
        <xsl:value-of select="$de"/>.FormMode = FormMode
        If FormMode = "Edit" Then
            <xsl:value-of select="$de"/>.EditData(<xsl:call-template name="rowkeys"/>)
        Else
            <xsl:value-of select="$de"/>.ViewData(<xsl:call-template name="rowkeys"/>)
        End If
        <xsl:value-of select="$de"/>.Show()
        <xsl:value-of select="$de"/>.BringToFront()
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Enables the buttons the user may use&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub ApplyAuthorizationRules()
        btnSearch.Enabled = <xsl:value-of select="$bl"/>.CanGetObject()
        btnView.Enabled = <xsl:value-of select="$bl"/>.CanGetObject()
        btnEdit.Enabled = <xsl:value-of select="$bl"/>.CanEditObject()
        btnDelete.Enabled = <xsl:value-of select="$bl"/>.CanDeleteObject()
        btnNew.Enabled = <xsl:value-of select="$bl"/>.CanAddObject()
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Shows and logs an error&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub PublishException(ByVal ex As Exception, ByVal MethodName As String)
        Try
            Dim info As New System.Collections.Specialized.NameValueCollection()
            info.Add("ClassName", CLASS_NAME)
            info.Add("MethodName", MethodName)
            ExceptionPublisher.Display(Me, "Exception Display", ex, info)
            ExceptionPublisher.Publish(ex, info)
        Catch
        End Try
    End Sub
    '&lt;end_overwrite&gt;

    #End Region

End Class
</xsl:template>

  <!-- The key values of the grid row. -->
  <xsl:template name="rowkeys">
    <xsl:for-each select="$keys">CType(row.Cells("<xsl:value-of select="@SourceColumn"/>").Value, <xsl:value-of select="translate(@NetDataType, '[]', '()')"/>)<xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>
  </xsl:template>
</xsl:stylesheet>
