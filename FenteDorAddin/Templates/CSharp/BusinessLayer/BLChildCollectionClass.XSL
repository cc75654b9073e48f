<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the collection of one child data source of a data entry definition (C#).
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
  <xsl:variable name="ns" select="string(/*/BLClass/@BLNamespace)"/>
  <xsl:variable name="dlns" select="string(/*/DLClass/@DLNamespace)"/>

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
// &lt;class&gt;BLChildCollectionClass&lt;/class&gt;
// &lt;name&gt;<xsl:value-of select="$ChildCollectionName"/>&lt;/name&gt;
// &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
// &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
#endregion
<xsl:if test="$ns!=''">namespace <xsl:value-of select="$ns"/>
{
</xsl:if>[Serializable()]
public class <xsl:value-of select="$ChildCollectionName"/> : BusinessListBase&lt;<xsl:value-of select="$ChildCollectionName"/>, <xsl:value-of select="$ChildClassName"/>&gt;
{
    #region "Collection Methods"

    /// &lt;summary&gt;Finds a <xsl:value-of select="$DSName"/> record by its key&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public <xsl:value-of select="$ChildClassName"/> GetItem(<xsl:for-each select="$keys"><xsl:value-of select="@NetDataType"/><xsl:text> </xsl:text><xsl:call-template name="pname"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>)
    {
        foreach (<xsl:value-of select="$ChildClassName"/> child in this)
            if (<xsl:for-each select="$keys">object.Equals(child.<xsl:call-template name="prop"/>, <xsl:call-template name="pname"/>)<xsl:if test="position()!=last()"> &amp;&amp; </xsl:if></xsl:for-each>)
                return child;
        return null;
    }
    //&lt;end_overwrite&gt;

    #endregion

    #region "Data Access"

    /// &lt;summary&gt;An empty collection&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    internal static <xsl:value-of select="$ChildCollectionName"/> NewCollection()
    {
        return new <xsl:value-of select="$ChildCollectionName"/>();
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;The children of one parent record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public static <xsl:value-of select="$ChildCollectionName"/> GetChildren(<xsl:value-of select="$pc/@DataType"/><xsl:text> </xsl:text><xsl:value-of select="$pc/@ColumnName"/>)
    {
        <xsl:value-of select="$ChildCollectionName"/> list = new <xsl:value-of select="$ChildCollectionName"/>();
        list.RaiseListChangedEvents = false;
        using (SafeDataReader dr = new SafeDataReader(<xsl:value-of select="DLClass/@ClassName"/>.Get<xsl:value-of select="$ChildCollectionName"/>Reader(<xsl:value-of select="$pc/@ColumnName"/>)))
        {
            while (dr.Read())
                list.Add(<xsl:value-of select="$ChildClassName"/>.GetRecord(<xsl:for-each select="$keys"><xsl:call-template name="read"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>));
        }
        list.RaiseListChangedEvents = true;
        return list;
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;The collection follows the rights of its records&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private <xsl:value-of select="$ChildCollectionName"/>()
    {
        this.AllowNew = <xsl:value-of select="$ChildClassName"/>.CanAddObject();
        this.AllowEdit = <xsl:value-of select="$ChildClassName"/>.CanEditObject();
        this.AllowRemove = <xsl:value-of select="$ChildClassName"/>.CanDeleteObject();
        MarkAsChild();
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Writes the removed, new and changed records&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    internal void Update()
    {
        RaiseListChangedEvents = false;
        foreach (<xsl:value-of select="$ChildClassName"/> child in DeletedList)
            child.Delete();
        DeletedList.Clear();
        foreach (<xsl:value-of select="$ChildClassName"/> child in this)
        {
            if (child.IsNew)
                child.Insert();
            else if (child.IsDirty)
                child.Update();
        }
        RaiseListChangedEvents = true;
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Deletes every record of the collection&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    internal void Delete()
    {
        foreach (<xsl:value-of select="$ChildClassName"/> child in this)
            child.Delete();
    }
    //&lt;end_overwrite&gt;

    #endregion
}
<xsl:if test="$ns!=''">}
</xsl:if></xsl:template>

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
      <xsl:otherwise>(<xsl:value-of select="@NetDataType"/>)dr.GetValue(dr.GetOrdinal("<xsl:value-of select="@SourceColumn"/>"))</xsl:otherwise>
    </xsl:choose>
  </xsl:template>
</xsl:stylesheet>
