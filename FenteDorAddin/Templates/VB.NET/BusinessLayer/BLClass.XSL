<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the business layer (CSLA) class of a data entry definition (Visual Basic).
     IsChild "True" makes the class a child of a parent's collection. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:param name="IsChild">False</xsl:param>
  <xsl:variable name="cls" select="/*/BLClass/@ClassName"/>
  <xsl:variable name="dl" select="/*/DLClass/@ClassName"/>
  <xsl:variable name="keys" select="/*/DLClass/SelectCommand/Parameters/Parameter"/>
  <xsl:variable name="roles" select="/*/BLClass/Roles/Role"/>

  <xsl:template match="/*">Imports Csla
Imports Csla.Data
Imports FenteDor.Services

#Region "Class Header Comments"
' FenteDor Information
' &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
' &lt;project&gt;<xsl:value-of select="ProjectName"/>&lt;/project&gt;
' &lt;class&gt;BLClass&lt;/class&gt;
' &lt;ischild&gt;<xsl:value-of select="$IsChild"/>&lt;/ischild&gt;
' &lt;name&gt;<xsl:value-of select="$cls"/>&lt;/name&gt;
' &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
' &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
' &lt;overwrite_private_variables&gt;Y&lt;/overwrite_private_variables&gt;
' &lt;overwrite_criteria&gt;Y&lt;/overwrite_criteria&gt;
#End Region
&lt;Serializable()&gt; _
Public Class <xsl:value-of select="$cls"/>
    Inherits BusinessBase(Of <xsl:value-of select="$cls"/>)

    #Region "Private Variables"
<xsl:for-each select="BLClass/Mappings/Mapping">
    Private <xsl:value-of select="@PrivateField"/> As <xsl:call-template name="type"/><xsl:if test="@DataType='System.String'"> = String.Empty</xsl:if></xsl:for-each>
<xsl:for-each select="ChildDataSources/ChildDataSource">
    Private m<xsl:call-template name="coll"/> As <xsl:value-of select="@CollectionClassName"/> = <xsl:value-of select="@CollectionClassName"/>.NewCollection()</xsl:for-each>
    #End Region

    #Region "Public Properties"
<xsl:for-each select="BLClass/Mappings/Mapping">
    ''' &lt;summary&gt;Property <xsl:value-of select="@PropertyName"/>&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public <xsl:if test="@IsReadOnly='true'">ReadOnly </xsl:if>Property <xsl:value-of select="@PropertyName"/>() As <xsl:call-template name="type"/>
        &lt;System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)&gt; _
        Get
            CanReadProperty(True)
            Return <xsl:value-of select="@PrivateField"/>
        End Get<xsl:if test="not(@IsReadOnly='true')">
        &lt;System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)&gt; _
        Set(ByVal Value As <xsl:call-template name="type"/>)
            CanWriteProperty(True)
            If Not Object.Equals(<xsl:value-of select="@PrivateField"/>, Value) Then
                <xsl:value-of select="@PrivateField"/> = Value
                PropertyHasChanged()
            End If
        End Set</xsl:if>
    End Property
    '&lt;end_overwrite&gt;
</xsl:for-each>
<xsl:for-each select="ChildDataSources/ChildDataSource">
    ''' &lt;summary&gt;The <xsl:value-of select="ChildTable"/> children&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public ReadOnly Property <xsl:call-template name="coll"/>() As <xsl:value-of select="@CollectionClassName"/>
        Get
            Return m<xsl:call-template name="coll"/>
        End Get
    End Property
    '&lt;end_overwrite&gt;
</xsl:for-each>
<xsl:if test="ChildDataSources/ChildDataSource">
    ''' &lt;summary&gt;Valid when the record and its children are valid&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Overrides ReadOnly Property IsValid() As Boolean
        Get
            Return MyBase.IsValid<xsl:for-each select="ChildDataSources/ChildDataSource"> AndAlso m<xsl:call-template name="coll"/>.IsValid</xsl:for-each>
        End Get
    End Property
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Dirty when the record or one of its children changed&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Overrides ReadOnly Property IsDirty() As Boolean
        Get
            Return MyBase.IsDirty<xsl:for-each select="ChildDataSources/ChildDataSource"> OrElse m<xsl:call-template name="coll"/>.IsDirty</xsl:for-each>
        End Get
    End Property
    '&lt;end_overwrite&gt;
</xsl:if>
    ''' &lt;summary&gt;The identity of the record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Protected Overrides Function GetIdValue() As Object
        Return <xsl:for-each select="$keys"><xsl:call-template name="field"/><xsl:if test="last()&gt;1">.ToString()</xsl:if><xsl:if test="position()!=last()"> &amp; "|" &amp; </xsl:if></xsl:for-each><xsl:if test="not($keys)">Me.GetHashCode()</xsl:if>
    End Function
    '&lt;end_overwrite&gt;

    #End Region

    #Region "Business Validation"

    ''' &lt;summary&gt;Registers the rules of the properties&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Protected Overrides Sub AddBusinessRules()<xsl:for-each select="BLClass/Mappings/Mapping[BusinessRules and @DataType='System.String']">
        ValidationRules.AddRule(AddressOf Validate<xsl:value-of select="@PropertyName"/>, "<xsl:value-of select="@PropertyName"/>")</xsl:for-each>
    End Sub
    '&lt;end_overwrite&gt;
<xsl:for-each select="BLClass/Mappings/Mapping[BusinessRules and @DataType='System.String']">
  <xsl:variable name="r" select="BusinessRules"/>
    ''' &lt;summary&gt;Rules of <xsl:value-of select="@PropertyName"/>&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Shared Function Validate<xsl:value-of select="@PropertyName"/>(Of T As <xsl:value-of select="$cls"/>)(ByVal target As T, ByVal e As Csla.Validation.RuleArgs) As Boolean<xsl:if test="$r/@MaxLength &gt; 0">
        If Not ValidationManager.IsMaxLength(target.<xsl:value-of select="@PrivateField"/>, <xsl:value-of select="$r/@MaxLength"/>) Then
            e.Description = "<xsl:value-of select="@PropertyName"/> can hold at most <xsl:value-of select="$r/@MaxLength"/> characters"
            Return False
        End If</xsl:if><xsl:if test="$r/@AllowNull='false'">
        If String.IsNullOrEmpty(target.<xsl:value-of select="@PrivateField"/>) Then
            e.Description = "<xsl:value-of select="@PropertyName"/> is required"
            Return False
        End If</xsl:if><xsl:if test="$r/@RegExp!=''">
        If Not System.Text.RegularExpressions.Regex.IsMatch(target.<xsl:value-of select="@PrivateField"/>, "<xsl:call-template name="esc"><xsl:with-param name="s" select="$r/@RegExp"/></xsl:call-template>") Then
            e.Description = "<xsl:value-of select="@PropertyName"/> has not the expected form"
            Return False
        End If</xsl:if>
        Return True
    End Function
    '&lt;end_overwrite&gt;
</xsl:for-each>
    #End Region

    #Region "Authorization Rules"

    ''' &lt;summary&gt;No rules per property&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Protected Overrides Sub AddAuthorizationRules()
    End Sub
    '&lt;end_overwrite&gt;
<xsl:call-template name="can"><xsl:with-param name="n">Add</xsl:with-param><xsl:with-param name="r" select="$roles[@AllowAdd='true']"/></xsl:call-template>
<xsl:call-template name="can"><xsl:with-param name="n">Edit</xsl:with-param><xsl:with-param name="r" select="$roles[@AllowUpdate='true']"/></xsl:call-template>
<xsl:call-template name="can"><xsl:with-param name="n">Delete</xsl:with-param><xsl:with-param name="r" select="$roles[@AllowDelete='true']"/></xsl:call-template>
<xsl:call-template name="can"><xsl:with-param name="n">Get</xsl:with-param><xsl:with-param name="r" select="$roles[@AllowRead='true']"/></xsl:call-template>
    #End Region

    #Region "Factory Methods"

    ''' &lt;summary&gt;Creates a new record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Shared Function NewRecord() As <xsl:value-of select="$cls"/>
        If Not CanAddObject() Then
            Throw New System.Security.SecurityException("User not authorized to add data")
        End If
        Return DataPortal.Create(Of <xsl:value-of select="$cls"/>)()
    End Function
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Reads a record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Shared Function GetRecord(<xsl:call-template name="args"/>) As <xsl:value-of select="$cls"/>
        If Not CanGetObject() Then
            Throw New System.Security.SecurityException("User not authorized to view data")
        End If
        Return DataPortal.Fetch(Of <xsl:value-of select="$cls"/>)(New Criteria(<xsl:call-template name="call"/>))
    End Function
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Deletes a record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Shared Sub DeleteRecord(<xsl:call-template name="args"/>)
        If Not CanDeleteObject() Then
            Throw New System.Security.SecurityException("User not authorized to delete data")
        End If
        DataPortal.Delete(New Criteria(<xsl:call-template name="call"/>))
    End Sub
    '&lt;end_overwrite&gt;
<xsl:choose><xsl:when test="$IsChild='True'">
    ''' &lt;summary&gt;A child record is created by its collection&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Sub New()
        MarkAsChild()
    End Sub
    '&lt;end_overwrite&gt;
</xsl:when><xsl:otherwise>
    ''' &lt;summary&gt;Saves the record when the user may&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Overrides Function Save() As <xsl:value-of select="$cls"/>
        If Me.IsDeleted AndAlso Not CanDeleteObject() Then Throw New System.Security.SecurityException("User not authorized to delete data")
        If Me.IsNew AndAlso Not CanAddObject() Then Throw New System.Security.SecurityException("User not authorized to add data")
        If Not CanEditObject() Then Throw New System.Security.SecurityException("User not authorized to update data")
        Return MyBase.Save()
    End Function
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Records come from the factory methods&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub New()
    End Sub
    '&lt;end_overwrite&gt;
</xsl:otherwise></xsl:choose>
    #End Region

    #Region "Data Access"

    ''' &lt;summary&gt;Starts a new record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub DataPortal_Create()
        ValidationRules.CheckRules()
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Loads the record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub DataPortal_Fetch(ByVal criteria As Criteria)
        Using dr As New SafeDataReader(<xsl:value-of select="$dl"/>.GetSelectOneReader(<xsl:for-each select="$keys">criteria.<xsl:call-template name="pname"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>))
            If dr.Read() Then<xsl:for-each select="BLClass/Mappings/Mapping">
                <xsl:text>&#10;                </xsl:text><xsl:value-of select="@PrivateField"/> = <xsl:call-template name="read"/></xsl:for-each>
            End If
        End Using<xsl:for-each select="ChildDataSources/ChildDataSource">
        m<xsl:call-template name="coll"/> = <xsl:value-of select="@CollectionClassName"/>.GetChildren(<xsl:call-template name="parentfield"/>)</xsl:for-each>
    End Sub
    '&lt;end_overwrite&gt;
<xsl:choose><xsl:when test="$IsChild='True'">
    ''' &lt;summary&gt;Inserts the record for its parent&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Friend Sub Insert()
        <xsl:value-of select="$dl"/>.InsertRecord(<xsl:for-each select="DLClass/InsertCommand/Parameters/Parameter"><xsl:call-template name="field"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>)
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Updates the record for its parent&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Friend Sub Update()
        <xsl:value-of select="$dl"/>.UpdateRecord(<xsl:for-each select="DLClass/UpdateCommand/Parameters/Parameter"><xsl:call-template name="field"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>)
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Deletes the record for its parent&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Friend Sub Delete()
        <xsl:value-of select="$dl"/>.DeleteRecord(<xsl:for-each select="DLClass/DeleteCommand/Parameters/Parameter"><xsl:call-template name="field"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>)
    End Sub
    '&lt;end_overwrite&gt;
</xsl:when><xsl:otherwise>
    ''' &lt;summary&gt;Inserts the record and its children&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Protected Overrides Sub DataPortal_Insert()
        <xsl:value-of select="$dl"/>.InsertRecord(<xsl:for-each select="DLClass/InsertCommand/Parameters/Parameter"><xsl:call-template name="field"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>)<xsl:for-each select="ChildDataSources/ChildDataSource">
        m<xsl:call-template name="coll"/>.Update()</xsl:for-each>
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Updates the record and its children&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Protected Overrides Sub DataPortal_Update()
        <xsl:value-of select="$dl"/>.UpdateRecord(<xsl:for-each select="DLClass/UpdateCommand/Parameters/Parameter"><xsl:call-template name="field"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>)<xsl:for-each select="ChildDataSources/ChildDataSource">
        m<xsl:call-template name="coll"/>.Update()</xsl:for-each>
    End Sub
    '&lt;end_overwrite&gt;
</xsl:otherwise></xsl:choose>
    ''' &lt;summary&gt;Deletes the record and its children&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub DataPortal_Delete(ByVal criteria As Criteria)<xsl:for-each select="ChildDataSources/ChildDataSource"><xsl:variable name="pc" select="Relationships/Relation/ParentColumn/@ColumnName"/><xsl:if test="$keys[@SourceColumn=$pc]"><xsl:text>&#10;        </xsl:text><xsl:value-of select="@CollectionClassName"/>.GetChildren(criteria.<xsl:value-of select="$pc"/>).Delete()</xsl:if></xsl:for-each><xsl:text>&#10;        </xsl:text><xsl:value-of select="$dl"/>.DeleteRecord(<xsl:for-each select="DLClass/DeleteCommand/Parameters/Parameter">criteria.<xsl:call-template name="pname"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>)
    End Sub
    '&lt;end_overwrite&gt;

    #End Region

    &lt;Serializable()&gt; _
    Private Class Criteria<xsl:for-each select="$keys">
        Public <xsl:call-template name="pname"/> As <xsl:call-template name="ptype"/></xsl:for-each>
        Public Sub New(<xsl:call-template name="args"/>)<xsl:for-each select="$keys">
            Me.<xsl:call-template name="pname"/> = <xsl:call-template name="pname"/></xsl:for-each>
        End Sub
    End Class
    '&lt;end_overwrite&gt;

End Class
</xsl:template>

  <xsl:template name="can">
    <xsl:param name="n"/>
    <xsl:param name="r"/>
    ''' &lt;summary&gt;Whether the user may <xsl:value-of select="$n"/> records&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Shared Function Can<xsl:value-of select="$n"/>Object() As Boolean
        Return <xsl:for-each select="$r">ApplicationContext.User.IsInRole("<xsl:value-of select="@RoleName"/>")<xsl:if test="position()!=last()"> OrElse </xsl:if></xsl:for-each><xsl:if test="not($r)"><xsl:value-of select="not($roles)"/></xsl:if>
    End Function
    '&lt;end_overwrite&gt;
</xsl:template>

  <xsl:template name="type"><xsl:value-of select="translate(@DataType, '[]', '()')"/></xsl:template>
  <xsl:template name="ptype"><xsl:value-of select="translate(@NetDataType, '[]', '()')"/></xsl:template>
  <xsl:template name="coll"><xsl:value-of select="translate(ChildTable, ' ', '')"/>Collection</xsl:template>

  <xsl:template name="pname">
    <xsl:choose>
      <xsl:when test="@SourceColumn!=''"><xsl:value-of select="translate(@SourceColumn, ' ', '')"/></xsl:when>
      <xsl:otherwise><xsl:value-of select="translate(@Name, '@: ', '')"/></xsl:otherwise>
    </xsl:choose>
  </xsl:template>

  <!-- The private field a command parameter takes its value from. -->
  <xsl:template name="field">
    <xsl:choose>
      <xsl:when test="@FieldMapping!=''"><xsl:value-of select="@FieldMapping"/></xsl:when>
      <xsl:otherwise>m<xsl:call-template name="pname"/></xsl:otherwise>
    </xsl:choose>
  </xsl:template>

  <xsl:template name="parentfield">
    <xsl:variable name="pc" select="Relationships/Relation/ParentColumn/@ColumnName"/>
    <xsl:variable name="m" select="/*/BLClass/Mappings/Mapping[@ColumnName=$pc]/@PrivateField"/>
    <xsl:value-of select="$m"/><xsl:if test="not($m)">m<xsl:value-of select="$pc"/></xsl:if>
  </xsl:template>

  <xsl:template name="args">
    <xsl:for-each select="$keys">ByVal <xsl:call-template name="pname"/> As <xsl:call-template name="ptype"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>
  </xsl:template>

  <xsl:template name="call">
    <xsl:for-each select="$keys"><xsl:call-template name="pname"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>
  </xsl:template>

  <!-- Reads a column with the SafeDataReader getter of its type. -->
  <xsl:template name="read">
    <xsl:variable name="t" select="substring-after(@DataType, 'System.')"/>
    <xsl:choose>
      <xsl:when test="$t='String' or $t='Int32' or $t='Int16' or $t='Int64' or $t='Decimal' or $t='DateTime' or $t='Boolean' or $t='Double' or $t='Byte' or $t='Guid'">dr.Get<xsl:value-of select="$t"/>("<xsl:value-of select="@ColumnName"/>")</xsl:when>
      <xsl:when test="$t='Single'">dr.GetFloat("<xsl:value-of select="@ColumnName"/>")</xsl:when>
      <xsl:otherwise>CType(dr.GetValue(dr.GetOrdinal("<xsl:value-of select="@ColumnName"/>")), <xsl:call-template name="type"/>)</xsl:otherwise>
    </xsl:choose>
  </xsl:template>

  <xsl:template name="esc">
    <xsl:param name="s"/>
    <xsl:choose>
      <xsl:when test="contains($s, '&quot;')"><xsl:value-of select="substring-before($s, '&quot;')"/>""<xsl:call-template name="esc"><xsl:with-param name="s" select="substring-after($s, '&quot;')"/></xsl:call-template></xsl:when>
      <xsl:otherwise><xsl:value-of select="$s"/></xsl:otherwise>
    </xsl:choose>
  </xsl:template>
</xsl:stylesheet>
