<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the data layer class of a login definition (C#). -->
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
  <xsl:variable name="ns" select="string(/*/DLClass/@LoginNamespace)"/>

  <xsl:template match="/*">using System;
using System.Data;
using System.Data.<xsl:value-of select="$p"/><xsl:if test="$p='Sql' or $p='Oracle'">Client</xsl:if>;
using FenteDor.Services;

#region "Class Header Comments"
// FenteDor Information
// &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
// &lt;project&gt;<xsl:value-of select="ProjectName"/>&lt;/project&gt;
// &lt;class&gt;DLLoginClass&lt;/class&gt;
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
<xsl:apply-templates select="DLClass/LoginCommand" mode="cmd"><xsl:with-param name="n">Login</xsl:with-param></xsl:apply-templates>
<xsl:apply-templates select="DLClass/RoleCommand" mode="cmd"><xsl:with-param name="n">Role</xsl:with-param></xsl:apply-templates>
    #endregion

    #region "Readers"
<xsl:for-each select="DLClass/LoginCommand|DLClass/RoleCommand">
  <xsl:variable name="n" select="substring-before(local-name(), 'Command')"/>
    /// &lt;summary&gt;Reads the <xsl:value-of select="$n"/> command&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public static IDataReader Get<xsl:value-of select="$n"/>Reader(<xsl:call-template name="args"/>)
    {
        return DataManager.GetDataReader(Get<xsl:value-of select="$n"/>Command(<xsl:call-template name="call"/>));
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
