<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the code of the Windows main form from Projects\Miscelleneous\WinMainForm.xml (C#).
     Custom "True" asks for a login when the form opens. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:param name="Custom">False</xsl:param>
  <xsl:variable name="cls" select="/*/@ClassName"/>

  <xsl:template match="/*">using System;
using System.Windows.Forms;
using FenteDor.Services;

#region "Class Header Comments"
// FenteDor Information
// &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
// &lt;project&gt;&lt;/project&gt;
// &lt;class&gt;WinMainForm&lt;/class&gt;
// &lt;name&gt;<xsl:value-of select="$cls"/>&lt;/name&gt;
// &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
// &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
// &lt;overwrite_ui&gt;N&lt;/overwrite_ui&gt;
// &lt;overwrite_private_variables&gt;Y&lt;/overwrite_private_variables&gt;
#endregion
public partial class <xsl:value-of select="$cls"/> : Form
{
    #region "Private Variables"
    private const string CLASS_NAME = "<xsl:value-of select="$cls"/>";
    #endregion

    #region "Event Handlers"

    /// &lt;summary&gt;Builds the form&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public <xsl:value-of select="$cls"/>()
    {
        InitializeComponent();<xsl:if test="$Custom='True'">
        this.Load += new EventHandler(this.<xsl:value-of select="$cls"/>_Load);</xsl:if>
    }
    //&lt;end_overwrite&gt;
<xsl:if test="$Custom='True'">
    /// &lt;summary&gt;Asks for a login and ends the application without one&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void <xsl:value-of select="$cls"/>_Load(object sender, EventArgs e)
    {
        try
        {
            using (LoginForm login = new LoginForm())
            {
                if (login.ShowDialog() != DialogResult.OK)
                    Application.Exit();
            }
        }
        catch (Exception ex)
        {
            PublishException(ex, "<xsl:value-of select="$cls"/>_Load");
        }
    }
    //&lt;end_overwrite&gt;
</xsl:if><xsl:for-each select="Menus/Menu/MenuItems/MenuItem">
    /// &lt;summary&gt;Menu item <xsl:value-of select="Name"/>&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void <xsl:value-of select="Name"/>_Click(object sender, EventArgs e)
    {
<xsl:value-of select="CSharpCode"/>
    }
    //&lt;end_overwrite&gt;
</xsl:for-each>
    #endregion

    #region "Methods"

    /// &lt;summary&gt;Shows and logs an error&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void PublishException(Exception ex, string MethodName)
    {
        try
        {
            System.Collections.Specialized.NameValueCollection info = new System.Collections.Specialized.NameValueCollection();
            info.Add("ClassName", CLASS_NAME);
            info.Add("MethodName", MethodName);
            ExceptionPublisher.Display(this, "Exception Display", ex, info);
            ExceptionPublisher.Publish(ex, info);
        }
        catch
        {
        }
    }
    //&lt;end_overwrite&gt;

    #endregion
}
</xsl:template>
</xsl:stylesheet>
