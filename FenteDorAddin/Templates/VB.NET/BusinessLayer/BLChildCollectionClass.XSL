<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the collection of one child data source of a data entry definition (Visual Basic).
     DSName, ChildCollectionName and ChildClassName name the child. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:param name="DSName"/>
  <xsl:param name="ChildCollectionName"/>
  <xsl:param name="ChildClassName"/>
  <xsl:variable name="ch" select="/*/ChildDataSources/ChildDataSource[@CollectionClassName=$ChildCollectionName][1]"/>
  <xsl:variable name="keys" select="$ch/Parameters/Parameter"/>
  <xsl:variable name="pc" select="$ch/Relationships/Relation/ParentColumn"/>

  <xsl:template match="/*">Imports Csla
Imports Csla.Data
Imports FenteDor.Services

#Region "Class Header Comments"
' FenteDor Information
' &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
' &lt;project&gt;<xsl:value-of select="ProjectName"/>&lt;/project&gt;
' &lt;class&gt;BLChildCollectionClass&lt;/class&gt;
' &lt;name&gt;<xsl:value-of select="$ChildCollectionName"/>&lt;/name&gt;
' &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
' &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
#End Region
&lt;Serializable()&gt; _
Public Class <xsl:value-of select="$ChildCollectionName"/>
    Inherits BusinessListBase(Of <xsl:value-of select="$ChildCollectionName"/>, <xsl:value-of select="$ChildClassName"/>)

    #Region "Collection Methods"

    ''' &lt;summary&gt;Finds a <xsl:value-of select="$DSName"/> record by its key&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Function GetItem(<xsl:for-each select="$keys">ByVal <xsl:call-template name="pname"/> As <xsl:value-of select="translate(@NetDataType, '[]', '()')"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>) As <xsl:value-of select="$ChildClassName"/>
        For Each child As <xsl:value-of select="$ChildClassName"/> In Me
            If <xsl:for-each select="$keys">Object.Equals(child.<xsl:call-template name="prop"/>, <xsl:call-template name="pname"/>)<xsl:if test="position()!=last()"> AndAlso </xsl:if></xsl:for-each> Then Return child
        Next
        Return Nothing
    End Function
    '&lt;end_overwrite&gt;

    #End Region

    #Region "Data Access"

    ''' &lt;summary&gt;An empty collection&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Friend Shared Function NewCollection() As <xsl:value-of select="$ChildCollectionName"/>
        Return New <xsl:value-of select="$ChildCollectionName"/>()
    End Function
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;The children of one parent record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Shared Function GetChildren(ByVal <xsl:value-of select="$pc/@ColumnName"/> As <xsl:value-of select="translate($pc/@DataType, '[]', '()')"/>) As <xsl:value-of select="$ChildCollectionName"/>
        Dim list As New <xsl:value-of select="$ChildCollectionName"/>()
        list.RaiseListChangedEvents = False
        Using dr As New SafeDataReader(<xsl:value-of select="DLClass/@ClassName"/>.Get<xsl:value-of select="$ChildCollectionName"/>Reader(<xsl:value-of select="$pc/@ColumnName"/>))
            While dr.Read()
                list.Add(<xsl:value-of select="$ChildClassName"/>.GetRecord(<xsl:for-each select="$keys"><xsl:call-template name="read"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>))
            End While
        End Using
        list.RaiseListChangedEvents = True
        Return list
    End Function
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;The collection follows the rights of its records&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub New()
        Me.AllowNew = <xsl:value-of select="$ChildClassName"/>.CanAddObject()
        Me.AllowEdit = <xsl:value-of select="$ChildClassName"/>.CanEditObject()
        Me.AllowRemove = <xsl:value-of select="$ChildClassName"/>.CanDeleteObject()
        MarkAsChild()
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Writes the removed, new and changed records&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Friend Sub Update()
        RaiseListChangedEvents = False
        For Each child As <xsl:value-of select="$ChildClassName"/> In DeletedList
            child.Delete()
        Next
        DeletedList.Clear()
        For Each child As <xsl:value-of select="$ChildClassName"/> In Me
            If child.IsNew Then
                child.Insert()
            ElseIf child.IsDirty Then
                child.Update()
            End If
        Next
        RaiseListChangedEvents = True
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Deletes every record of the collection&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Friend Sub Delete()
        For Each child As <xsl:value-of select="$ChildClassName"/> In Me
            child.Delete()
        Next
    End Sub
    '&lt;end_overwrite&gt;

    #End Region

End Class
</xsl:template>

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

  <!-- Reads a key column with the SafeDataReader getter of its type. -->
  <xsl:template name="read">
    <xsl:variable name="t" select="substring-after(@NetDataType, 'System.')"/>
    <xsl:choose>
      <xsl:when test="$t='String' or $t='Int32' or $t='Int16' or $t='Int64' or $t='Decimal' or $t='DateTime' or $t='Boolean' or $t='Double' or $t='Byte' or $t='Guid'">dr.Get<xsl:value-of select="$t"/>("<xsl:value-of select="@SourceColumn"/>")</xsl:when>
      <xsl:otherwise>CType(dr.GetValue(dr.GetOrdinal("<xsl:value-of select="@SourceColumn"/>")), <xsl:value-of select="translate(@NetDataType, '[]', '()')"/>)</xsl:otherwise>
    </xsl:choose>
  </xsl:template>
</xsl:stylesheet>
