<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the code of the Windows data entry form of a data entry definition (Visual Basic). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="cls" select="/*/DataEntryFormClass/@ClassName"/>
  <xsl:variable name="bl" select="/*/BLClass/@ClassName"/>
  <xsl:variable name="keys" select="/*/DLClass/SelectCommand/Parameters/Parameter"/>
  <xsl:variable name="m" select="/*/DataEntryFormClass/Mappings/Mapping"/>

  <xsl:template match="/*">Imports FenteDor.Services

#Region "Class Header Comments"
' FenteDor Information
' &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
' &lt;project&gt;<xsl:value-of select="ProjectName"/>&lt;/project&gt;
' &lt;class&gt;WinDataEntryForm&lt;/class&gt;
' &lt;name&gt;<xsl:value-of select="$cls"/>&lt;/name&gt;
' &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
' &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
' &lt;overwrite_ui&gt;N&lt;/overwrite_ui&gt;
' &lt;overwrite_private_variables&gt;Y&lt;/overwrite_private_variables&gt;
' &lt;overwrite_public_variables&gt;Y&lt;/overwrite_public_variables&gt;
#End Region
Public Class <xsl:value-of select="$cls"/>

    #Region "Private Variables"
    Private Const CLASS_NAME As String = "<xsl:value-of select="$cls"/>"
    Private mRecord As <xsl:value-of select="$bl"/>
    #End Region

    #Region "Public Variables"
    Public SearchDataSet As DataSet
    Public RecordNumber As Integer
    Public FormMode As String = "View"
    #End Region

    #Region "Public Methods"

    ''' &lt;summary&gt;Shows a record read-only&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Sub ViewData(<xsl:call-template name="args"/>)
        mRecord = <xsl:value-of select="$bl"/>.GetRecord(<xsl:call-template name="call"/>)
        FormMode = "View"
        ShowRecord()
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Shows a record for editing&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Sub EditData(<xsl:call-template name="args"/>)
        mRecord = <xsl:value-of select="$bl"/>.GetRecord(<xsl:call-template name="call"/>)
        mRecord.BeginEdit()
        FormMode = "Edit"
        ShowRecord()
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Starts a new record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Sub AddRecord()
        mRecord = <xsl:value-of select="$bl"/>.NewRecord()
        mRecord.BeginEdit()
        FormMode = "Add"
        ShowRecord()
    End Sub
    '&lt;end_overwrite&gt;

    #End Region

    #Region "Event Handlers"

    ''' &lt;summary&gt;Fills the lookups&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub <xsl:value-of select="$cls"/>_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ErrorProvider1.DataSource = RecordBindingSource<xsl:for-each select="$m[@ControlType='ComboBox' and @LookupClass!='']"><xsl:text>&#10;            </xsl:text><xsl:value-of select="@ControlName"/>.DataSource = <xsl:value-of select="@LookupClass"/>.GetList()</xsl:for-each>
        Catch ex As Exception
            PublishException(ex, "<xsl:value-of select="$cls"/>_Load")
        End Try
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Offers to save a changed record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub <xsl:value-of select="$cls"/>_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If FormMode &lt;&gt; "View" AndAlso Not mRecord Is Nothing AndAlso mRecord.IsDirty Then
                If MessageBox.Show("The record has been modified. Do you want to save the changes?", "Save", MessageBoxButtons.YesNo) = DialogResult.Yes Then SaveRecord()
            End If
        Catch ex As Exception
            PublishException(ex, "<xsl:value-of select="$cls"/>_FormClosing")
            e.Cancel = True
        End Try
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Saves the record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            SaveRecord()
        Catch ex As Exception
            PublishException(ex, "btnSave_Click")
        End Try
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Undoes the changes&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            mRecord.CancelEdit()
            mRecord.BeginEdit()
            ShowRecord()
        Catch ex As Exception
            PublishException(ex, "btnCancel_Click")
        End Try
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Starts a new record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            AddRecord()
        Catch ex As Exception
            PublishException(ex, "btnAdd_Click")
        End Try
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Deletes the record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            If MessageBox.Show("Do you want to delete the record?", "Delete", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                <xsl:value-of select="$bl"/>.DeleteRecord(<xsl:for-each select="$keys">mRecord.<xsl:call-template name="prop"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>)
                mRecord = Nothing
                Me.Close()
            End If
        Catch ex As Exception
            PublishException(ex, "btnDelete_Click")
        End Try
    End Sub
    '&lt;end_overwrite&gt;
<xsl:call-template name="nav"><xsl:with-param name="n">First</xsl:with-param><xsl:with-param name="i">0</xsl:with-param></xsl:call-template>
<xsl:call-template name="nav"><xsl:with-param name="n">Previous</xsl:with-param><xsl:with-param name="i">RecordNumber - 1</xsl:with-param></xsl:call-template>
<xsl:call-template name="nav"><xsl:with-param name="n">Next</xsl:with-param><xsl:with-param name="i">RecordNumber + 1</xsl:with-param></xsl:call-template>
<xsl:call-template name="nav"><xsl:with-param name="n">Last</xsl:with-param><xsl:with-param name="i">SearchDataSet.Tables(0).Rows.Count - 1</xsl:with-param></xsl:call-template>
    #End Region

    #Region "Methods"

    ''' &lt;summary&gt;Shows the record of the search result at Index&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub MoveTo(ByVal Index As Integer)
        If SearchDataSet Is Nothing OrElse Index &lt; 0 OrElse Index &gt;= SearchDataSet.Tables(0).Rows.Count Then Return
        Dim row As DataRow = SearchDataSet.Tables(0).Rows(Index)
        If FormMode = "Edit" Then
            EditData(<xsl:call-template name="rowkeys"/>)
        Else
            ViewData(<xsl:call-template name="rowkeys"/>)
        End If
        RecordNumber = Index
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Saves the record and goes on editing it&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub SaveRecord()
        RecordBindingSource.EndEdit()
        Dim saved As <xsl:value-of select="$bl"/> = mRecord.Clone()
        mRecord = saved.Save()
        mRecord.BeginEdit()
        FormMode = "Edit"
        ShowRecord()
        MessageBox.Show("Data saved successfully")
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Binds the record and sets the controls for the mode&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub ShowRecord()
        Dim editable As Boolean = FormMode &lt;&gt; "View"
        RecordBindingSource.DataSource = mRecord<xsl:for-each select="ChildDataSources/ChildDataSource"><xsl:text>&#10;        </xsl:text><xsl:call-template name="coll"/>BindingSource.DataSource = mRecord.<xsl:call-template name="coll"/><xsl:text>&#10;        </xsl:text><xsl:call-template name="coll"/>DataGridView.ReadOnly = Not editable</xsl:for-each>
        RecordBindingSource.ResetBindings(False)<xsl:for-each select="$m">
        <xsl:text>&#10;        </xsl:text><xsl:value-of select="@ControlName"/>.Enabled = editable</xsl:for-each>
        btnSave.Visible = editable
        btnCancel.Visible = editable
        btnDelete.Visible = editable AndAlso <xsl:value-of select="$bl"/>.CanDeleteObject()
        btnAdd.Visible = <xsl:value-of select="$bl"/>.CanAddObject()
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

  <xsl:template name="nav">
    <xsl:param name="n"/>
    <xsl:param name="i"/>
    ''' &lt;summary&gt;Goes to the <xsl:value-of select="$n"/> record of the search result&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub btn<xsl:value-of select="$n"/>_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn<xsl:value-of select="$n"/>.Click
        Try
            If Not SearchDataSet Is Nothing Then MoveTo(<xsl:value-of select="$i"/>)
        Catch ex As Exception
            PublishException(ex, "btn<xsl:value-of select="$n"/>_Click")
        End Try
    End Sub
    '&lt;end_overwrite&gt;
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
    <xsl:for-each select="$keys">ByVal <xsl:call-template name="pname"/> As <xsl:value-of select="translate(@NetDataType, '[]', '()')"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>
  </xsl:template>

  <xsl:template name="call">
    <xsl:for-each select="$keys"><xsl:call-template name="pname"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>
  </xsl:template>

  <xsl:template name="rowkeys">
    <xsl:for-each select="$keys">CType(row("<xsl:value-of select="@SourceColumn"/>"), <xsl:value-of select="translate(@NetDataType, '[]', '()')"/>)<xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>
  </xsl:template>
</xsl:stylesheet>
