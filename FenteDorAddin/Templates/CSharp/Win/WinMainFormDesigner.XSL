<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the designer part of the Windows main form from Projects\Miscelleneous\WinMainForm.xml (C#). -->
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
        this.MainMenu = new System.Windows.Forms.MenuStrip();<xsl:for-each select="Menus/Menu|Menus/Menu/MenuItems/MenuItem">
        this.<xsl:value-of select="Name"/> = new System.Windows.Forms.ToolStripMenuItem();</xsl:for-each>
        this.MainMenu.SuspendLayout();
        this.SuspendLayout();
        this.MainMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {<xsl:for-each select="Menus/Menu">this.<xsl:value-of select="Name"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>});
        this.MainMenu.Location = new System.Drawing.Point(0, 0);
        this.MainMenu.Name = "MainMenu";
        this.MainMenu.Size = new System.Drawing.Size(800, 24);<xsl:for-each select="Menus/Menu"><xsl:if test="MenuItems/MenuItem">
        this.<xsl:value-of select="Name"/>.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {<xsl:for-each select="MenuItems/MenuItem">this.<xsl:value-of select="Name"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>});</xsl:if></xsl:for-each><xsl:for-each select="Menus/Menu|Menus/Menu/MenuItems/MenuItem">
        this.<xsl:value-of select="Name"/>.Name = "<xsl:value-of select="Name"/>";
        this.<xsl:value-of select="Name"/>.Text = "<xsl:value-of select="Text"/>";</xsl:for-each><xsl:for-each select="Menus/Menu/MenuItems/MenuItem">
        this.<xsl:value-of select="Name"/>.Click += new System.EventHandler(this.<xsl:value-of select="Name"/>_Click);</xsl:for-each>
        this.ClientSize = new System.Drawing.Size(800, 600);
        this.Controls.Add(this.MainMenu);
        this.IsMdiContainer = true;
        this.MainMenuStrip = this.MainMenu;
        this.Name = "<xsl:value-of select="$cls"/>";
        this.Text = "<xsl:value-of select="Text"/>";
        this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
        this.MainMenu.ResumeLayout(false);
        this.MainMenu.PerformLayout();
        this.ResumeLayout(false);
        this.PerformLayout();
    }

    private System.Windows.Forms.MenuStrip MainMenu;<xsl:for-each select="Menus/Menu|Menus/Menu/MenuItems/MenuItem">
    private System.Windows.Forms.ToolStripMenuItem <xsl:value-of select="Name"/>;</xsl:for-each>
}
</xsl:template>
</xsl:stylesheet>
