<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the designer part of the Windows main form from Projects\Miscelleneous\WinMainForm.xml (Visual Basic). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:variable name="cls" select="/*/@ClassName"/>

  <xsl:template match="/*">&lt;Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()&gt; _
Partial Class <xsl:value-of select="$cls"/>
    Inherits System.Windows.Forms.Form

    &lt;System.Diagnostics.DebuggerNonUserCode()&gt; _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    &lt;System.Diagnostics.DebuggerStepThrough()&gt; _
    Private Sub InitializeComponent()
        Me.MainMenu = New System.Windows.Forms.MenuStrip()<xsl:for-each select="Menus/Menu|Menus/Menu/MenuItems/MenuItem">
        Me.<xsl:value-of select="Name"/> = New System.Windows.Forms.ToolStripMenuItem()</xsl:for-each>
        Me.MainMenu.SuspendLayout()
        Me.SuspendLayout()
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {<xsl:for-each select="Menus/Menu">Me.<xsl:value-of select="Name"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Size = New System.Drawing.Size(800, 24)<xsl:for-each select="Menus/Menu"><xsl:if test="MenuItems/MenuItem">
        Me.<xsl:value-of select="Name"/>.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {<xsl:for-each select="MenuItems/MenuItem">Me.<xsl:value-of select="Name"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>})</xsl:if></xsl:for-each><xsl:for-each select="Menus/Menu|Menus/Menu/MenuItems/MenuItem">
        Me.<xsl:value-of select="Name"/>.Name = "<xsl:value-of select="Name"/>"
        Me.<xsl:value-of select="Name"/>.Text = "<xsl:value-of select="Text"/>"</xsl:for-each>
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.MainMenu)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MainMenu
        Me.Name = "<xsl:value-of select="$cls"/>"
        Me.Text = "<xsl:value-of select="Text"/>"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents MainMenu As System.Windows.Forms.MenuStrip<xsl:for-each select="Menus/Menu|Menus/Menu/MenuItems/MenuItem">
    Friend WithEvents <xsl:value-of select="Name"/> As System.Windows.Forms.ToolStripMenuItem</xsl:for-each>
End Class
</xsl:template>
</xsl:stylesheet>
