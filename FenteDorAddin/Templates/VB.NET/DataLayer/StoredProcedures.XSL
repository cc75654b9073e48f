<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: T-SQL that creates spSelect, spSearch, spInsert, spUpdate and spDelete for the
     commands of a data entry definition that still read the table. Separator ends each batch.
     The values go in as procedure parameters. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="Separator">GO</xsl:param>
  <xsl:variable name="keys" select="/*/DLClass/SelectCommand/Parameters/Parameter/@SourceColumn"/>

  <xsl:template match="/*">
    <xsl:apply-templates select="DLClass/*[CommandType='Table']"/>
  </xsl:template>

  <xsl:template match="*">
    <xsl:variable name="kind" select="substring-before(local-name(), 'Command')"/>
    <xsl:variable name="p" select="Parameters/Parameter"/>
    <xsl:text>create procedure [sp</xsl:text><xsl:value-of select="concat($kind, ObjectName)"/>]<xsl:if test="$kind!='Search'"><xsl:for-each select="$p"><xsl:text>&#10;    </xsl:text><xsl:value-of select="@Name"/><xsl:text> </xsl:text><xsl:call-template name="type"/><xsl:if test="position()!=last()">,</xsl:if></xsl:for-each></xsl:if>
as
set nocount on
<xsl:choose>
      <xsl:when test="$kind='Select'">select * from [<xsl:value-of select="TableBaseName"/>]<xsl:call-template name="where"/></xsl:when>
      <xsl:when test="$kind='Search'">select <xsl:for-each select="Columns/Column">[<xsl:value-of select="@ColumnName"/>]<xsl:if test="position()!=last()">, </xsl:if></xsl:for-each><xsl:if test="not(Columns/Column)">*</xsl:if> from [<xsl:value-of select="TableBaseName"/>]</xsl:when>
      <xsl:when test="$kind='Insert'">insert into [<xsl:value-of select="TableBaseName"/>] (<xsl:for-each select="$p">[<xsl:value-of select="@SourceColumn"/>]<xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>) values (<xsl:for-each select="$p"><xsl:value-of select="@Name"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>)</xsl:when>
      <xsl:when test="$kind='Update'">update [<xsl:value-of select="TableBaseName"/>] set <xsl:for-each select="$p[not(@SourceColumn=$keys)]">[<xsl:value-of select="@SourceColumn"/>] = <xsl:value-of select="@Name"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each><xsl:call-template name="where"/></xsl:when>
      <xsl:otherwise>delete from [<xsl:value-of select="TableBaseName"/>]<xsl:call-template name="where"/></xsl:otherwise>
    </xsl:choose>
<xsl:text>&#10;</xsl:text><xsl:value-of select="$Separator"/><xsl:text>&#10;</xsl:text>
  </xsl:template>

  <xsl:template name="where">
    <xsl:for-each select="Parameters/Parameter[@SourceColumn=$keys]">
      <xsl:choose><xsl:when test="position()=1"> where </xsl:when><xsl:otherwise> and </xsl:otherwise></xsl:choose>[<xsl:value-of select="@SourceColumn"/>] = <xsl:value-of select="@Name"/>
    </xsl:for-each>
  </xsl:template>

  <!-- The T-SQL type of a parameter, in lower case. -->
  <xsl:template name="type">
    <xsl:variable name="t" select="translate(@SqlDataType, 'ABCDEFGHIJKLMNOPQRSTUVWXYZ', 'abcdefghijklmnopqrstuvwxyz')"/>
    <xsl:choose>
      <xsl:when test="$t='char' or $t='nchar' or $t='varchar' or $t='nvarchar' or $t='binary' or $t='varbinary'"><xsl:value-of select="$t"/>(<xsl:choose><xsl:when test="@Size &gt; 0"><xsl:value-of select="@Size"/></xsl:when><xsl:otherwise>max</xsl:otherwise></xsl:choose>)</xsl:when>
      <xsl:when test="$t='decimal'">decimal(18, 4)</xsl:when>
      <xsl:when test="$t='variant'">sql_variant</xsl:when>
      <xsl:when test="$t=''">nvarchar(max)</xsl:when>
      <xsl:otherwise><xsl:value-of select="$t"/></xsl:otherwise>
    </xsl:choose>
  </xsl:template>
</xsl:stylesheet>
