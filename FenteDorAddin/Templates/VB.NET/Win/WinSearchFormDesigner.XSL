<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the designer part of the Windows search form of a data entry definition (Visual Basic). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:variable name="cls" select="/*/SearchScreenClass/@ClassName"/>
  <xsl:variable name="m" select="/*/SearchScreenClass/Mappings/Mapping"/>
  <xsl:variable name="top" select="20 + 26 * count($m)"/>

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
    Private Sub InitializeComponent()<xsl:for-each select="$m">
        Me.<xsl:value-of select="@ControlLabelName"/> = New System.Windows.Forms.Label()
        Me.<xsl:value-of select="@ControlName"/> = New System.Windows.Forms.TextBox()</xsl:for-each>
        Me.SearchResultDataGridView = New System.Windows.Forms.DataGridView()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.btnView = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.lblRecordCount = New System.Windows.Forms.Label()
        CType(Me.SearchResultDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()<xsl:for-each select="$m">
        Me.<xsl:value-of select="@ControlLabelName"/>.Location = New System.Drawing.Point(12, <xsl:value-of select="15 + 26 * (position() - 1)"/>)
        Me.<xsl:value-of select="@ControlLabelName"/>.Name = "<xsl:value-of select="@ControlLabelName"/>"
        Me.<xsl:value-of select="@ControlLabelName"/>.Size = New System.Drawing.Size(130, 20)
        Me.<xsl:value-of select="@ControlLabelName"/>.Text = "<xsl:value-of select="@ControlLabelText"/>"
        Me.<xsl:value-of select="@ControlName"/>.Location = New System.Drawing.Point(150, <xsl:value-of select="12 + 26 * (position() - 1)"/>)
        Me.<xsl:value-of select="@ControlName"/>.Name = "<xsl:value-of select="@ControlName"/>"
        Me.<xsl:value-of select="@ControlName"/>.Size = New System.Drawing.Size(250, 20)</xsl:for-each>
        Me.SearchResultDataGridView.AllowUserToAddRows = False
        Me.SearchResultDataGridView.AllowUserToDeleteRows = False
        Me.SearchResultDataGridView.Anchor = CType(15, System.Windows.Forms.AnchorStyles)
        Me.SearchResultDataGridView.Location = New System.Drawing.Point(12, <xsl:value-of select="$top"/>)
        Me.SearchResultDataGridView.MultiSelect = False
        Me.SearchResultDataGridView.Name = "SearchResultDataGridView"
        Me.SearchResultDataGridView.ReadOnly = True
        Me.SearchResultDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.SearchResultDataGridView.Size = New System.Drawing.Size(600, 300)
        Me.lblRecordCount.Anchor = CType(6, System.Windows.Forms.AnchorStyles)
        Me.lblRecordCount.Location = New System.Drawing.Point(12, <xsl:value-of select="$top + 312"/>)
        Me.lblRecordCount.Name = "lblRecordCount"
        Me.lblRecordCount.Size = New System.Drawing.Size(180, 23)<xsl:call-template name="button"><xsl:with-param name="n">Search</xsl:with-param><xsl:with-param name="x">212</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">View</xsl:with-param><xsl:with-param name="x">292</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">Edit</xsl:with-param><xsl:with-param name="x">372</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">New</xsl:with-param><xsl:with-param name="x">452</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">Delete</xsl:with-param><xsl:with-param name="x">532</xsl:with-param></xsl:call-template>
        Me.ClientSize = New System.Drawing.Size(624, <xsl:value-of select="$top + 345"/>)<xsl:for-each select="$m">
        Me.Controls.Add(Me.<xsl:value-of select="@ControlLabelName"/>)
        Me.Controls.Add(Me.<xsl:value-of select="@ControlName"/>)</xsl:for-each>
        Me.Controls.Add(Me.SearchResultDataGridView)
        Me.Controls.Add(Me.lblRecordCount)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.btnView)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.btnDelete)
        Me.Name = "<xsl:value-of select="$cls"/>"
        Me.Text = "<xsl:value-of select="Name"/> Search"
        CType(Me.SearchResultDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
<xsl:for-each select="$m">
    Friend WithEvents <xsl:value-of select="@ControlLabelName"/> As System.Windows.Forms.Label
    Friend WithEvents <xsl:value-of select="@ControlName"/> As System.Windows.Forms.TextBox</xsl:for-each>
    Friend WithEvents SearchResultDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents lblRecordCount As System.Windows.Forms.Label
End Class
</xsl:template>

  <xsl:template name="button">
    <xsl:param name="n"/>
    <xsl:param name="x"/>
        Me.btn<xsl:value-of select="$n"/>.Anchor = CType(10, System.Windows.Forms.AnchorStyles)
        Me.btn<xsl:value-of select="$n"/>.Location = New System.Drawing.Point(<xsl:value-of select="$x"/>, <xsl:value-of select="$top + 308"/>)
        Me.btn<xsl:value-of select="$n"/>.Name = "btn<xsl:value-of select="$n"/>"
        Me.btn<xsl:value-of select="$n"/>.Size = New System.Drawing.Size(75, 23)
        Me.btn<xsl:value-of select="$n"/>.Text = "&amp;<xsl:value-of select="$n"/>"</xsl:template>
</xsl:stylesheet>
