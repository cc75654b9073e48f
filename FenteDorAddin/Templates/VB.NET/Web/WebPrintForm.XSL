<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the code file of the web print page from Projects\Miscelleneous\WebPrintForm.xml (Visual Basic).
     It prints the last search result of the session. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="cls" select="/*/@ClassName"/>

  <xsl:template match="/*">Imports FenteDor.Services

#Region "Class Header Comments"
' FenteDor Information
' &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
' &lt;project&gt;&lt;/project&gt;
' &lt;class&gt;WebPrintForm&lt;/class&gt;
' &lt;name&gt;<xsl:value-of select="$cls"/>&lt;/name&gt;
' &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
' &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
' &lt;overwrite_ui&gt;N&lt;/overwrite_ui&gt;
#End Region
Partial Class <xsl:value-of select="$cls"/>
    Inherits System.Web.UI.Page

    #Region "Event Handlers"

    ''' &lt;summary&gt;Shows the last search result&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim ds As DataSet = TryCast(Session("PrintDataSet"), DataSet)
        If Not ds Is Nothing Then
            PrintGridView.DataSource = ds.Tables(0).DefaultView
            PrintGridView.DataBind()
        End If
    End Sub
    '&lt;end_overwrite&gt;

    #End Region

End Class
</xsl:template>
</xsl:stylesheet>
