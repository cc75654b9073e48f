<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the code of the Windows login form from Projects\Miscelleneous\WinLoginForm.xml (C#). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="cls" select="/*/@ClassName"/>

  <xsl:template match="/*">using System;
using System.Windows.Forms;
using FenteDor.Services;

#region "Class Header Comments"
// FenteDor Information
// &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
// &lt;project&gt;&lt;/project&gt;
// &lt;class&gt;WinLoginForm&lt;/class&gt;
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
        InitializeComponent();
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Logs the user in&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void btnOK_Click(object sender, EventArgs e)
    {
        try
        {
            if (ApplicationPrincipal.Login(txtUserID.Text, txtPassword.Text))
            {
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
            else
                MessageBox.Show("The user name or the password is not valid", this.Text);
        }
        catch (Exception ex)
        {
            PublishException(ex, "btnOK_Click");
        }
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Gives up the login&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void btnCancel_Click(object sender, EventArgs e)
    {
        this.DialogResult = DialogResult.Cancel;
        this.Close();
    }
    //&lt;end_overwrite&gt;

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
