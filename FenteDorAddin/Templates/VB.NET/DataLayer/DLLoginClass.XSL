<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the data layer class of a login definition (Visual Basic). -->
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

  <xsl:template match="/*">Imports System.Data
Imports System.Data.<xsl:value-of select="$p"/><xsl:if test="$p='Sql' or $p='Oracle'">Client</xsl:if>
Imports FenteDor.Services

#Region "Class Header Comments"
' FenteDor Information
' &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
' &lt;project&gt;<xsl:value-of select="ProjectName"/>&lt;/project&gt;
' &lt;class&gt;DLLoginClass&lt;/class&gt;
' &lt;name&gt;<xsl:value-of select="DLClass/@ClassName"/>&lt;/name&gt;
' &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
' &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
#End Region
Public Class <xsl:value-of select="DLClass/@ClassName"/>

    #Region "Connection"

    ''' &lt;summary&gt;Connection string of the data source&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Shared Function GetConnectionString() As String
        Return "<xsl:call-template name="esc"><xsl:with-param name="s" select="DLClass/Connection/ConnectionString"/></xsl:call-template>"
    End Function
    '&lt;end_overwrite&gt;

    #End Region

    #Region "Commands"
<xsl:apply-templates select="DLClass/LoginCommand" mode="cmd"><xsl:with-param name="n">Login</xsl:with-param></xsl:apply-templates>
<xsl:apply-templates select="DLClass/RoleCommand" mode="cmd"><xsl:with-param name="n">Role</xsl:with-param></xsl:apply-templates>
    #End Region

    #Region "Readers"
<xsl:for-each select="DLClass/LoginCommand|DLClass/RoleCommand">
  <xsl:variable name="n" select="substring-before(local-name(), 'Command')"/>
    ''' &lt;summary&gt;Reads the <xsl:value-of select="$n"/> command&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Shared Function Get<xsl:value-of select="$n"/>Reader(<xsl:call-template name="args"/>) As IDataReader
        Return DataManager.GetDataReader(Get<xsl:value-of select="$n"/>Command(<xsl:call-template name="call"/>))
    End Function
    '&lt;end_overwrite&gt;
</xsl:for-each>
    #End Region

End Class
</xsl:template>

  <!-- One command builder: parameters become arguments, values go in as command parameters. -->
  <xsl:template match="*" mode="cmd">
    <xsl:param name="n"/>
    ''' &lt;summary&gt;Builds the <xsl:value-of select="$n"/> command&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Shared Function Get<xsl:value-of select="$n"/>Command(<xsl:if test="$n!='Search'"><xsl:call-template name="args"/></xsl:if>) As <xsl:value-of select="$p"/>Command
        Dim cn As New <xsl:value-of select="$p"/>Connection(GetConnectionString())
        Dim cm As <xsl:value-of select="$p"/>Command = cn.CreateCommand()
        cm.CommandType = CommandType.<xsl:choose><xsl:when test="CommandType='StoredProcedure'">StoredProcedure</xsl:when><xsl:otherwise>Text</xsl:otherwise></xsl:choose>
        cm.CommandText = "<xsl:call-template name="esc"><xsl:with-param name="s" select="CommandText"/></xsl:call-template>"<xsl:if test="$n!='Search'"><xsl:for-each select="Parameters/Parameter">
        cm.Parameters.Add(New <xsl:value-of select="$p"/>Parameter("<xsl:value-of select="@Name"/>", <xsl:call-template name="dbtype"/>, <xsl:value-of select="concat(@Size, substring('0', 1 div not(@Size!='')))"/>)).Value = <xsl:call-template name="pname"/><xsl:if test="@Direction!='' and @Direction!='Input'">
        cm.Parameters(<xsl:value-of select="position()-1"/>).Direction = ParameterDirection.<xsl:value-of select="@Direction"/></xsl:if></xsl:for-each></xsl:if>
        Return cm
    End Function
    '&lt;end_overwrite&gt;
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
    <xsl:for-each select="Parameters/Parameter">ByVal <xsl:call-template name="pname"/> As <xsl:value-of select="translate(@NetDataType, '[]', '()')"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>
  </xsl:template>

  <xsl:template name="call">
    <xsl:for-each select="Parameters/Parameter"><xsl:call-template name="pname"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>
  </xsl:template>

  <!-- Doubles the quotes of a string literal. -->
  <xsl:template name="esc">
    <xsl:param name="s"/>
    <xsl:choose>
      <xsl:when test="contains($s, '&quot;')"><xsl:value-of select="substring-before($s, '&quot;')"/>""<xsl:call-template name="esc"><xsl:with-param name="s" select="substring-after($s, '&quot;')"/></xsl:call-template></xsl:when>
      <xsl:otherwise><xsl:value-of select="$s"/></xsl:otherwise>
    </xsl:choose>
  </xsl:template>
</xsl:stylesheet>
