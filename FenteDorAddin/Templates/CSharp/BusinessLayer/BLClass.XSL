<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the business layer (CSLA) class of a data entry definition (C#).
     IsChild "True" makes the class a child of a parent's collection. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:param name="IsChild">False</xsl:param>
  <xsl:variable name="cls" select="/*/BLClass/@ClassName"/>
  <xsl:variable name="dl" select="/*/DLClass/@ClassName"/>
  <xsl:variable name="ns" select="string(/*/BLClass/@BLNamespace)"/>
  <xsl:variable name="dlns" select="string(/*/DLClass/@DLNamespace)"/>
  <xsl:variable name="keys" select="/*/DLClass/SelectCommand/Parameters/Parameter"/>
  <xsl:variable name="roles" select="/*/BLClass/Roles/Role"/>
  <xsl:variable name="ni">[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]</xsl:variable>

  <xsl:template match="/*">using System;
using Csla;
using Csla.Data;
using FenteDor.Services;
<xsl:if test="$dlns!='' and $dlns!=$ns">using <xsl:value-of select="$dlns"/>;
</xsl:if>
#region "Class Header Comments"
// FenteDor Information
// &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
// &lt;project&gt;<xsl:value-of select="ProjectName"/>&lt;/project&gt;
// &lt;class&gt;BLClass&lt;/class&gt;
// &lt;ischild&gt;<xsl:value-of select="$IsChild"/>&lt;/ischild&gt;
// &lt;name&gt;<xsl:value-of select="$cls"/>&lt;/name&gt;
// &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
// &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
// &lt;overwrite_private_variables&gt;Y&lt;/overwrite_private_variables&gt;
// &lt;overwrite_criteria&gt;Y&lt;/overwrite_criteria&gt;
#endregion
<xsl:if test="$ns!=''">namespace <xsl:value-of select="$ns"/>
{
</xsl:if>[Serializable()]
public class <xsl:value-of select="$cls"/> : BusinessBase&lt;<xsl:value-of select="$cls"/>&gt;
{
    #region "Private Variables"
<xsl:for-each select="BLClass/Mappings/Mapping">
    private <xsl:value-of select="@DataType"/><xsl:text> </xsl:text><xsl:value-of select="@PrivateField"/><xsl:if test="@DataType='System.String'"> = string.Empty</xsl:if>;</xsl:for-each>
<xsl:for-each select="ChildDataSources/ChildDataSource">
    private <xsl:value-of select="@CollectionClassName"/> m<xsl:call-template name="coll"/> = <xsl:value-of select="@CollectionClassName"/>.NewCollection();</xsl:for-each>
    #endregion

    #region "Public Properties"
<xsl:for-each select="BLClass/Mappings/Mapping">
    /// &lt;summary&gt;Property <xsl:value-of select="@PropertyName"/>&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public <xsl:value-of select="@DataType"/><xsl:text> </xsl:text><xsl:value-of select="@PropertyName"/>
    {
        <xsl:value-of select="$ni"/>
        get
        {
            CanReadProperty(true);
            return <xsl:value-of select="@PrivateField"/>;
        }<xsl:if test="not(@IsReadOnly='true')">
        <xsl:text>&#10;        </xsl:text><xsl:value-of select="$ni"/>
        set
        {
            CanWriteProperty(true);
            if (!object.Equals(<xsl:value-of select="@PrivateField"/>, value))
            {
                <xsl:value-of select="@PrivateField"/> = value;
                PropertyHasChanged();
            }
        }</xsl:if>
    }
    //&lt;end_overwrite&gt;
</xsl:for-each>
<xsl:for-each select="ChildDataSources/ChildDataSource">
    /// &lt;summary&gt;The <xsl:value-of select="ChildTable"/> children&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public <xsl:value-of select="@CollectionClassName"/><xsl:text> </xsl:text><xsl:call-template name="coll"/>
    {
        get { return m<xsl:call-template name="coll"/>; }
    }
    //&lt;end_overwrite&gt;
</xsl:for-each>
<xsl:if test="ChildDataSources/ChildDataSource">
    /// &lt;summary&gt;Valid when the record and its children are valid&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public override bool IsValid
    {
        get { return base.IsValid<xsl:for-each select="ChildDataSources/ChildDataSource"> &amp;&amp; m<xsl:call-template name="coll"/>.IsValid</xsl:for-each>; }
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Dirty when the record or one of its children changed&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public override bool IsDirty
    {
        get { return base.IsDirty<xsl:for-each select="ChildDataSources/ChildDataSource"> || m<xsl:call-template name="coll"/>.IsDirty</xsl:for-each>; }
    }
    //&lt;end_overwrite&gt;
</xsl:if>
    /// &lt;summary&gt;The identity of the record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    protected override object GetIdValue()
    {
        return <xsl:for-each select="$keys"><xsl:call-template name="field"/><xsl:if test="last()&gt;1">.ToString()</xsl:if><xsl:if test="position()!=last()"> + "|" + </xsl:if></xsl:for-each><xsl:if test="not($keys)">this.GetHashCode()</xsl:if>;
    }
    //&lt;end_overwrite&gt;

    #endregion

    #region "Business Validation"

    /// &lt;summary&gt;Registers the rules of the properties&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    protected override void AddBusinessRules()
    {<xsl:for-each select="BLClass/Mappings/Mapping[BusinessRules and @DataType='System.String']">
        ValidationRules.AddRule&lt;<xsl:value-of select="$cls"/>&gt;(Validate<xsl:value-of select="@PropertyName"/>&lt;<xsl:value-of select="$cls"/>&gt;, "<xsl:value-of select="@PropertyName"/>");</xsl:for-each>
    }
    //&lt;end_overwrite&gt;
<xsl:for-each select="BLClass/Mappings/Mapping[BusinessRules and @DataType='System.String']">
  <xsl:variable name="r" select="BusinessRules"/>
    /// &lt;summary&gt;Rules of <xsl:value-of select="@PropertyName"/>&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private static bool Validate<xsl:value-of select="@PropertyName"/>&lt;T&gt;(T target, Csla.Validation.RuleArgs e) where T : <xsl:value-of select="$cls"/>
    {<xsl:if test="$r/@MaxLength &gt; 0">
        if (!ValidationManager.IsMaxLength(target.<xsl:value-of select="@PrivateField"/>, <xsl:value-of select="$r/@MaxLength"/>))
        {
            e.Description = "<xsl:value-of select="@PropertyName"/> can hold at most <xsl:value-of select="$r/@MaxLength"/> characters";
            return false;
        }</xsl:if><xsl:if test="$r/@AllowNull='false'">
        if (string.IsNullOrEmpty(target.<xsl:value-of select="@PrivateField"/>))
        {
            e.Description = "<xsl:value-of select="@PropertyName"/> is required";
            return false;
        }</xsl:if><xsl:if test="$r/@RegExp!=''">
        if (!System.Text.RegularExpressions.Regex.IsMatch(target.<xsl:value-of select="@PrivateField"/>, @"<xsl:call-template name="esc"><xsl:with-param name="s" select="$r/@RegExp"/></xsl:call-template>"))
        {
            e.Description = "<xsl:value-of select="@PropertyName"/> has not the expected form";
            return false;
        }</xsl:if>
        return true;
    }
    //&lt;end_overwrite&gt;
</xsl:for-each>
    #endregion

    #region "Authorization Rules"

    /// &lt;summary&gt;No rules per property&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    protected override void AddAuthorizationRules()
    {
    }
    //&lt;end_overwrite&gt;
<xsl:call-template name="can"><xsl:with-param name="n">Add</xsl:with-param><xsl:with-param name="r" select="$roles[@AllowAdd='true']"/></xsl:call-template>
<xsl:call-template name="can"><xsl:with-param name="n">Edit</xsl:with-param><xsl:with-param name="r" select="$roles[@AllowUpdate='true']"/></xsl:call-template>
<xsl:call-template name="can"><xsl:with-param name="n">Delete</xsl:with-param><xsl:with-param name="r" select="$roles[@AllowDelete='true']"/></xsl:call-template>
<xsl:call-template name="can"><xsl:with-param name="n">Get</xsl:with-param><xsl:with-param name="r" select="$roles[@AllowRead='true']"/></xsl:call-template>
    #endregion

    #region "Factory Methods"

    /// &lt;summary&gt;Creates a new record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public static <xsl:value-of select="$cls"/> NewRecord()
    {
        if (!CanAddObject())
            throw new System.Security.SecurityException("User not authorized to add data");
        return DataPortal.Create&lt;<xsl:value-of select="$cls"/>&gt;();
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Reads a record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public static <xsl:value-of select="$cls"/> GetRecord(<xsl:call-template name="args"/>)
    {
        if (!CanGetObject())
            throw new System.Security.SecurityException("User not authorized to view data");
        return DataPortal.Fetch&lt;<xsl:value-of select="$cls"/>&gt;(new Criteria(<xsl:call-template name="call"/>));
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Deletes a record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public static void DeleteRecord(<xsl:call-template name="args"/>)
    {
        if (!CanDeleteObject())
            throw new System.Security.SecurityException("User not authorized to delete data");
        DataPortal.Delete(new Criteria(<xsl:call-template name="call"/>));
    }
    //&lt;end_overwrite&gt;
<xsl:choose><xsl:when test="$IsChild='True'">
    /// &lt;summary&gt;A child record is created by its collection&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public <xsl:value-of select="$cls"/>()
    {
        MarkAsChild();
    }
    //&lt;end_overwrite&gt;
</xsl:when><xsl:otherwise>
    /// &lt;summary&gt;Saves the record when the user may&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public override <xsl:value-of select="$cls"/> Save()
    {
        if (this.IsDeleted &amp;&amp; !CanDeleteObject())
            throw new System.Security.SecurityException("User not authorized to delete data");
        if (this.IsNew &amp;&amp; !CanAddObject())
            throw new System.Security.SecurityException("User not authorized to add data");
        if (!CanEditObject())
            throw new System.Security.SecurityException("User not authorized to update data");
        return base.Save();
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Records come from the factory methods&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private <xsl:value-of select="$cls"/>()
    {
    }
    //&lt;end_overwrite&gt;
</xsl:otherwise></xsl:choose>
    #endregion

    #region "Data Access"

    /// &lt;summary&gt;Starts a new record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void DataPortal_Create()
    {
        ValidationRules.CheckRules();
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Loads the record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void DataPortal_Fetch(Criteria criteria)
    {
        using (SafeDataReader dr = new SafeDataReader(<xsl:value-of select="$dl"/>.GetSelectOneReader(<xsl:for-each select="$keys">criteria.<xsl:call-template name="pname"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>)))
        {
            if (dr.Read())
            {<xsl:for-each select="BLClass/Mappings/Mapping">
                <xsl:text>&#10;                </xsl:text><xsl:value-of select="@PrivateField"/> = <xsl:call-template name="read"/>;</xsl:for-each>
            }
        }<xsl:for-each select="ChildDataSources/ChildDataSource">
        m<xsl:call-template name="coll"/> = <xsl:value-of select="@CollectionClassName"/>.GetChildren(<xsl:call-template name="parentfield"/>);</xsl:for-each>
    }
    //&lt;end_overwrite&gt;
<xsl:choose><xsl:when test="$IsChild='True'">
    /// &lt;summary&gt;Inserts the record for its parent&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    internal void Insert()
    {
        <xsl:value-of select="$dl"/>.InsertRecord(<xsl:for-each select="DLClass/InsertCommand/Parameters/Parameter"><xsl:call-template name="field"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>);
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Updates the record for its parent&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    internal void Update()
    {
        <xsl:value-of select="$dl"/>.UpdateRecord(<xsl:for-each select="DLClass/UpdateCommand/Parameters/Parameter"><xsl:call-template name="field"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>);
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Deletes the record for its parent&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    internal void Delete()
    {
        <xsl:value-of select="$dl"/>.DeleteRecord(<xsl:for-each select="DLClass/DeleteCommand/Parameters/Parameter"><xsl:call-template name="field"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>);
    }
    //&lt;end_overwrite&gt;
</xsl:when><xsl:otherwise>
    /// &lt;summary&gt;Inserts the record and its children&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    protected override void DataPortal_Insert()
    {
        <xsl:value-of select="$dl"/>.InsertRecord(<xsl:for-each select="DLClass/InsertCommand/Parameters/Parameter"><xsl:call-template name="field"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>);<xsl:for-each select="ChildDataSources/ChildDataSource">
        m<xsl:call-template name="coll"/>.Update();</xsl:for-each>
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Updates the record and its children&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    protected override void DataPortal_Update()
    {
        <xsl:value-of select="$dl"/>.UpdateRecord(<xsl:for-each select="DLClass/UpdateCommand/Parameters/Parameter"><xsl:call-template name="field"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>);<xsl:for-each select="ChildDataSources/ChildDataSource">
        m<xsl:call-template name="coll"/>.Update();</xsl:for-each>
    }
    //&lt;end_overwrite&gt;
</xsl:otherwise></xsl:choose>
    /// &lt;summary&gt;Deletes the record and its children&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void DataPortal_Delete(Criteria criteria)
    {<xsl:for-each select="ChildDataSources/ChildDataSource"><xsl:variable name="pc" select="Relationships/Relation/ParentColumn/@ColumnName"/><xsl:if test="$keys[@SourceColumn=$pc]"><xsl:text>&#10;        </xsl:text><xsl:value-of select="@CollectionClassName"/>.GetChildren(criteria.<xsl:value-of select="$pc"/>).Delete();</xsl:if></xsl:for-each>
        <xsl:text>&#10;        </xsl:text><xsl:value-of select="$dl"/>.DeleteRecord(<xsl:for-each select="DLClass/DeleteCommand/Parameters/Parameter">criteria.<xsl:call-template name="pname"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>);
    }
    //&lt;end_overwrite&gt;

    #endregion

    [Serializable()]
    private class Criteria
    {<xsl:for-each select="$keys">
        public <xsl:value-of select="@NetDataType"/><xsl:text> </xsl:text><xsl:call-template name="pname"/>;</xsl:for-each>
        public Criteria(<xsl:call-template name="args"/>)
        {<xsl:for-each select="$keys">
            this.<xsl:call-template name="pname"/> = <xsl:call-template name="pname"/>;</xsl:for-each>
        }
    }
    //&lt;end_overwrite&gt;
}
<xsl:if test="$ns!=''">}
</xsl:if></xsl:template>

  <xsl:template name="can">
    <xsl:param name="n"/>
    <xsl:param name="r"/>
    /// &lt;summary&gt;Whether the user may <xsl:value-of select="$n"/> records&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public static bool Can<xsl:value-of select="$n"/>Object()
    {
        return <xsl:for-each select="$r">ApplicationContext.User.IsInRole("<xsl:value-of select="@RoleName"/>")<xsl:if test="position()!=last()"> || </xsl:if></xsl:for-each><xsl:if test="not($r)"><xsl:value-of select="not($roles)"/></xsl:if>;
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
    <xsl:for-each select="$keys"><xsl:value-of select="@NetDataType"/><xsl:text> </xsl:text><xsl:call-template name="pname"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>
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
      <xsl:otherwise>(<xsl:value-of select="@DataType"/>)dr.GetValue(dr.GetOrdinal("<xsl:value-of select="@ColumnName"/>"))</xsl:otherwise>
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
