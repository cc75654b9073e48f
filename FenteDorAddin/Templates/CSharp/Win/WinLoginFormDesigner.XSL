<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the designer part of the Windows login form from Projects\Miscelleneous\WinLoginForm.xml (C#). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:variable name="cls" select="/*/@ClassName"/>

  <xsl:template match="/*">partial class <xsl:value-of select="$cls"/>
{
    private System.ComponentModel.IContainer components = null;

    protected override void Dispose(bool disposing)
    {
        if (disposing &amp;&amp; (components != null))
            components.Dispose();
        base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
        this.lblUserID = new System.Windows.Forms.Label();
        this.txtUserID = new System.Windows.Forms.TextBox();
        this.lblPassword = new System.Windows.Forms.Label();
        this.txtPassword = new System.Windows.Forms.TextBox();
        this.btnOK = new System.Windows.Forms.Button();
        this.btnCancel = new System.Windows.Forms.Button();
        this.SuspendLayout();
        this.lblUserID.Location = new System.Drawing.Point(12, 15);
        this.lblUserID.Name = "lblUserID";
        this.lblUserID.Size = new System.Drawing.Size(80, 20);
        this.lblUserID.Text = "&amp;User name";
        this.txtUserID.Location = new System.Drawing.Point(100, 12);
        this.txtUserID.Name = "txtUserID";
        this.txtUserID.Size = new System.Drawing.Size(180, 20);
        this.lblPassword.Location = new System.Drawing.Point(12, 41);
        this.lblPassword.Name = "lblPassword";
        this.lblPassword.Size = new System.Drawing.Size(80, 20);
        this.lblPassword.Text = "&amp;Password";
        this.txtPassword.Location = new System.Drawing.Point(100, 38);
        this.txtPassword.Name = "txtPassword";
        this.txtPassword.PasswordChar = '*';
        this.txtPassword.Size = new System.Drawing.Size(180, 20);
        this.btnOK.Location = new System.Drawing.Point(124, 72);
        this.btnOK.Name = "btnOK";
        this.btnOK.Size = new System.Drawing.Size(75, 23);
        this.btnOK.Text = "OK";
        this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
        this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        this.btnCancel.Location = new System.Drawing.Point(205, 72);
        this.btnCancel.Name = "btnCancel";
        this.btnCancel.Size = new System.Drawing.Size(75, 23);
        this.btnCancel.Text = "Cancel";
        this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
        this.AcceptButton = this.btnOK;
        this.CancelButton = this.btnCancel;
        this.ClientSize = new System.Drawing.Size(292, 107);
        this.Controls.Add(this.lblUserID);
        this.Controls.Add(this.txtUserID);
        this.Controls.Add(this.lblPassword);
        this.Controls.Add(this.txtPassword);
        this.Controls.Add(this.btnOK);
        this.Controls.Add(this.btnCancel);
        this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
        this.MaximizeBox = false;
        this.MinimizeBox = false;
        this.Name = "<xsl:value-of select="$cls"/>";
        this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
        this.Text = "<xsl:value-of select="Text"/>";
        this.ResumeLayout(false);
        this.PerformLayout();
    }

    private System.Windows.Forms.Label lblUserID;
    private System.Windows.Forms.TextBox txtUserID;
    private System.Windows.Forms.Label lblPassword;
    private System.Windows.Forms.TextBox txtPassword;
    private System.Windows.Forms.Button btnOK;
    private System.Windows.Forms.Button btnCancel;
}
</xsl:template>
</xsl:stylesheet>
