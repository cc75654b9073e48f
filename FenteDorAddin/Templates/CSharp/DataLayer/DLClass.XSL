<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the data layer class of a data entry definition (C#). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="prov" select="/*/DLClass/Connection/Provider"/>
  <xsl:variable name="p">
    <xsl:choose>
      <xsl:when test="$prov='SQLServer'">Sql</xsl:when>
      <xsl:when test="$prov='Oracle'">Oracle</xsl:when>
      <xsl:when test="$prov='ODBC'">Odbc</xsl:when>
      <xsl:otherwise>OleDb</xsl:otherwise>
    </xsl:choose>
  </xsl:variable>
  <xsl:variable name="ns" select="string(/*/DLClass/@DLNamespace)"/>

  <xsl:template match="/*">using System;
using System.Data;
using System.Data.<xsl:value-of select="$p"/><xsl:if test="$p='Sql' or $p='Oracle'">Client</xsl:if>;
using FenteDor.Services;

#region "Class Header Comments"
// FenteDor Information
// &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
// &lt;project&gt;<xsl:value-of select="ProjectName"/>&lt;/project&gt;
// &lt;class&gt;DLClass&lt;/class&gt;
// &lt;name&gt;<xsl:value-of select="DLClass/@ClassName"/>&lt;/name&gt;
// &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
// &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
#endregion
<xsl:if test="$ns!=''">namespace <xsl:value-of select="$ns"/>
{
</xsl:if>public class <xsl:value-of select="DLClass/@ClassName"/>
{
    #region "Connection"

    /// &lt;summary&gt;Connection string of the data source&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public static string GetConnectionString()
    {
        return @"<xsl:call-template name="esc"><xsl:with-param name="s" select="DLClass/Connection/ConnectionString"/></xsl:call-template>";
    }
    //&lt;end_overwrite&gt;

    #endregion

    #region "Commands"
<xsl:apply-templates select="DLClass/SelectCommand" mode="cmd"><xsl:with-param name="n">SelectOne</xsl:with-param></xsl:apply-templates>
<xsl:apply-templates select="DLClass/SearchCommand" mode="cmd"><xsl:with-param name="n">Search</xsl:with-param></xsl:apply-templates>
<xsl:apply-templates select="DLClass/InsertCommand" mode="cmd"><xsl:with-param name="n">Insert</xsl:with-param></xsl:apply-templates>
<xsl:apply-templates select="DLClass/UpdateCommand" mode="cmd"><xsl:with-param name="n">Update</xsl:with-param></xsl:apply-templates>
<xsl:apply-templates select="DLClass/DeleteCommand" mode="cmd"><xsl:with-param name="n">Delete</xsl:with-param></xsl:apply-templates>
<xsl:apply-templates select="ChildDataSources/ChildDataSource" mode="cmd"/>
    #endregion

    #region "Readers"
<xsl:for-each select="DLClass/SelectCommand">
    /// &lt;summary&gt;Reads the record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public static IDataReader GetSelectOneReader(<xsl:call-template name="args"/>)
    {
        return DataManager.GetDataReader(GetSelectOneCommand(<xsl:call-template name="call"/>));
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Reads the record into a data set&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public static DataSet GetSelectOneDataSet(<xsl:call-template name="args"/>)
    {
        return DataManager.GetDatset(GetSelectOneCommand(<xsl:call-template name="call"/>));
    }
    //&lt;end_overwrite&gt;
</xsl:for-each>
<xsl:for-each select="DLClass/SearchCommand">
    /// &lt;summary&gt;Reads the search result&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public static IDataReader GetSearchReader()
    {
        return DataManager.GetDataReader(GetSearchCommand());
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Reads the search result into a data set&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public static DataSet GetSearchDataSet()
    {
        return DataManager.GetDatset(GetSearchCommand());
    }
    //&lt;end_overwrite&gt;
</xsl:for-each>
<xsl:for-each select="DLClass/InsertCommand|DLClass/UpdateCommand|DLClass/DeleteCommand">
  <xsl:variable name="n" select="substring-before(local-name(), 'Command')"/>
    /// &lt;summary&gt;<xsl:value-of select="$n"/>s the record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public static int <xsl:value-of select="$n"/>Record(<xsl:call-template name="args"/>)
    {
        return DataManager.ExecuteNonQuery(Get<xsl:value-of select="$n"/>Command(<xsl:call-template name="call"/>));
    }
    //&lt;end_overwrite&gt;
</xsl:for-each>
<xsl:for-each select="ChildDataSources/ChildDataSource">
    /// &lt;summary&gt;Reads the keys of the <xsl:value-of select="ChildTable"/> children&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public static IDataReader Get<xsl:value-of select="@CollectionClassName"/>Reader(<xsl:value-of select="Relationships/Relation/ParentColumn/@DataType"/><xsl:text> </xsl:text><xsl:value-of select="Relationships/Relation/ParentColumn/@ColumnName"/>)
    {
        return DataManager.GetDataReader(Get<xsl:value-of select="@CollectionClassName"/>Command(<xsl:value-of select="Relationships/Relation/ParentColumn/@ColumnName"/>));
    }
    //&lt;end_overwrite&gt;
</xsl:for-each>
    #endregion
}
<xsl:if test="$ns!=''">}
</xsl:if></xsl:template>

  <!-- One command builder: parameters become arguments, values go in as command parameters. -->
  <xsl:template match="*" mode="cmd">
    <xsl:param name="n"/>
    /// &lt;summary&gt;Builds the <xsl:value-of select="$n"/> command&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public static <xsl:value-of select="$p"/>Command Get<xsl:value-of select="$n"/>Command(<xsl:if test="$n!='Search'"><xsl:call-template name="args"/></xsl:if>)
    {
        <xsl:value-of select="$p"/>Connection cn = new <xsl:value-of select="$p"/>Connection(GetConnectionString());
        <xsl:value-of select="$p"/>Command cm = cn.CreateCommand();
        cm.CommandType = CommandType.<xsl:choose><xsl:when test="CommandType='StoredProcedure'">StoredProcedure</xsl:when><xsl:otherwise>Text</xsl:otherwise></xsl:choose>;
        cm.CommandText = @"<xsl:call-template name="esc"><xsl:with-param name="s" select="CommandText"/></xsl:call-template>";<xsl:if test="$n!='Search'"><xsl:for-each select="Parameters/Parameter">
        cm.Parameters.Add(new <xsl:value-of select="$p"/>Parameter("<xsl:value-of select="@Name"/>", <xsl:call-template name="dbtype"/>, <xsl:value-of select="concat(@Size, substring('0', 1 div not(@Size!='')))"/>)).Value = <xsl:call-template name="pname"/>;<xsl:if test="@Direction!='' and @Direction!='Input'">
        cm.Parameters[<xsl:value-of select="position()-1"/>].Direction = ParameterDirection.<xsl:value-of select="@Direction"/>;</xsl:if></xsl:for-each></xsl:if>
        return cm;
    }
    //&lt;end_overwrite&gt;
</xsl:template>

  <xsl:template match="ChildDataSource" mode="cmd">
    <xsl:variable name="c" select="Relationships/Relation/ParentColumn"/>
    /// &lt;summary&gt;Builds the command that lists the <xsl:value-of select="ChildTable"/> children&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public static <xsl:value-of select="$p"/>Command Get<xsl:value-of select="@CollectionClassName"/>Command(<xsl:value-of select="$c/@DataType"/><xsl:text> </xsl:text><xsl:value-of select="$c/@ColumnName"/>)
    {
        <xsl:value-of select="$p"/>Connection cn = new <xsl:value-of select="$p"/>Connection(GetConnectionString());
        <xsl:value-of select="$p"/>Command cm = cn.CreateCommand();
        cm.CommandType = CommandType.Text;
        cm.CommandText = @"<xsl:call-template name="esc"><xsl:with-param name="s" select="CommandText"/></xsl:call-template>";
        cm.Parameters.Add(new <xsl:value-of select="$p"/>Parameter("<xsl:if test="$p='Oracle'">:p</xsl:if><xsl:if test="$p!='Oracle'">@</xsl:if><xsl:value-of select="$c/@ColumnName"/>", <xsl:for-each select="$c"><xsl:call-template name="dbtype"/></xsl:for-each>)).Value = <xsl:value-of select="$c/@ColumnName"/>;
        return cm;
    }
    //&lt;end_overwrite&gt;
</xsl:template>

  <xsl:template name="dbtype">
    <xsl:choose>
      <xsl:when test="$p='Sql'">SqlDbType.<xsl:value-of select="concat(@SqlDataType, substring('VarChar', 1 div not(@SqlDataType!='')))"/></xsl:when>
      <xsl:when test="$p='Oracle'">OracleType.<xsl:value-of select="concat(@OracleDataType, substring('VarChar', 1 div not(@OracleDataType!='')))"/></xsl:when>
      <xsl:when test="$p='Odbc'">OdbcType.<xsl:value-of select="concat(@OdbcDataType, substring('VarChar', 1 div not(@OdbcDataType!='')))"/></xsl:when>
      <xsl:otherwise>OleDbType.<xsl:value-of select="concat(@OleDbDataType, substring('VarChar', 1 div not(@OleDbDataType!='')))"/></xsl:otherwise>
    </xsl:choose>
  </xsl:template>

  <xsl:template name="pname">
    <xsl:choose>
      <xsl:when test="@SourceColumn!=''"><xsl:value-of select="translate(@SourceColumn, ' ', '')"/></xsl:when>
      <xsl:otherwise><xsl:value-of select="translate(@Name, '@: ', '')"/></xsl:otherwise>
    </xsl:choose>
  </xsl:template>

  <xsl:template name="args">
    <xsl:for-each select="Parameters/Parameter"><xsl:value-of select="@NetDataType"/><xsl:text> </xsl:text><xsl:call-template name="pname"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>
  </xsl:template>

  <xsl:template name="call">
    <xsl:for-each select="Parameters/Parameter"><xsl:call-template name="pname"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>
  </xsl:template>

  <!-- Doubles the quotes of a verbatim string literal. -->
  <xsl:template name="esc">
    <xsl:param name="s"/>
    <xsl:choose>
      <xsl:when test="contains($s, '&quot;')"><xsl:value-of select="substring-before($s, '&quot;')"/>""<xsl:call-template name="esc"><xsl:with-param name="s" select="substring-after($s, '&quot;')"/></xsl:call-template></xsl:when>
      <xsl:otherwise><xsl:value-of select="$s"/></xsl:otherwise>
    </xsl:choose>
  </xsl:template>
</xsl:stylesheet>
