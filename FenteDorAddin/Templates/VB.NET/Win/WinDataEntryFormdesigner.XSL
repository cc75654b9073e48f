<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the designer part of the Windows data entry form of a data entry definition (Visual Basic). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:variable name="cls" select="/*/DataEntryFormClass/@ClassName"/>
  <xsl:variable name="m" select="/*/DataEntryFormClass/Mappings/Mapping"/>
  <xsl:variable name="ch" select="/*/ChildDataSources/ChildDataSource"/>
  <xsl:variable name="top" select="20 + 26 * count($m) + 160 * count($ch)"/>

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
        Me.components = New System.ComponentModel.Container()
        Me.RecordBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)<xsl:for-each select="$m">
        Me.<xsl:value-of select="@ControlLabelName"/> = New System.Windows.Forms.Label()
        Me.<xsl:value-of select="@ControlName"/> = New System.Windows.Forms.<xsl:call-template name="type"/>()</xsl:for-each><xsl:for-each select="$ch">
        Me.<xsl:call-template name="coll"/>BindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.<xsl:call-template name="coll"/>DataGridView = New System.Windows.Forms.DataGridView()</xsl:for-each>
        Me.btnFirst = New System.Windows.Forms.Button()
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnLast = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        CType(Me.RecordBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.RecordBindingSource.DataSource = GetType(<xsl:value-of select="BLClass/@ClassName"/>)<xsl:for-each select="$m">
        Me.<xsl:value-of select="@ControlLabelName"/>.Location = New System.Drawing.Point(12, <xsl:value-of select="15 + 26 * (position() - 1)"/>)
        Me.<xsl:value-of select="@ControlLabelName"/>.Name = "<xsl:value-of select="@ControlLabelName"/>"
        Me.<xsl:value-of select="@ControlLabelName"/>.Size = New System.Drawing.Size(130, 20)
        Me.<xsl:value-of select="@ControlLabelName"/>.Text = "<xsl:value-of select="@ControlLabelText"/>"
        Me.<xsl:value-of select="@ControlName"/>.Location = New System.Drawing.Point(150, <xsl:value-of select="12 + 26 * (position() - 1)"/>)
        Me.<xsl:value-of select="@ControlName"/>.Name = "<xsl:value-of select="@ControlName"/>"
        Me.<xsl:value-of select="@ControlName"/>.Size = New System.Drawing.Size(250, 20)<xsl:if test="@ControlType='ComboBox'">
        Me.<xsl:value-of select="@ControlName"/>.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.<xsl:value-of select="@ControlName"/>.DisplayMember = "Value"
        Me.<xsl:value-of select="@ControlName"/>.ValueMember = "Key"</xsl:if><xsl:if test="(@ControlType='TextBox' or not(@ControlType)) and @MaxLength &gt; 0">
        Me.<xsl:value-of select="@ControlName"/>.MaxLength = <xsl:value-of select="@MaxLength"/></xsl:if>
        Me.<xsl:value-of select="@ControlName"/>.DataBindings.Add(New System.Windows.Forms.Binding("<xsl:call-template name="bind"/>", Me.RecordBindingSource, "<xsl:value-of select="@PropertyName"/>", True))</xsl:for-each><xsl:for-each select="$ch">
        Me.<xsl:call-template name="coll"/>DataGridView.DataSource = Me.<xsl:call-template name="coll"/>BindingSource
        Me.<xsl:call-template name="coll"/>DataGridView.Location = New System.Drawing.Point(12, <xsl:value-of select="12 + 26 * count($m) + 160 * (position() - 1)"/>)
        Me.<xsl:call-template name="coll"/>DataGridView.Name = "<xsl:call-template name="coll"/>DataGridView"
        Me.<xsl:call-template name="coll"/>DataGridView.Size = New System.Drawing.Size(600, 150)</xsl:for-each><xsl:call-template name="button"><xsl:with-param name="n">First</xsl:with-param><xsl:with-param name="t">|&lt;</xsl:with-param><xsl:with-param name="x">12</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">Previous</xsl:with-param><xsl:with-param name="t">&lt;</xsl:with-param><xsl:with-param name="x">62</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">Next</xsl:with-param><xsl:with-param name="t">&gt;</xsl:with-param><xsl:with-param name="x">112</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">Last</xsl:with-param><xsl:with-param name="t">&gt;|</xsl:with-param><xsl:with-param name="x">162</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">Add</xsl:with-param><xsl:with-param name="t">&amp;Add</xsl:with-param><xsl:with-param name="x">292</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">Save</xsl:with-param><xsl:with-param name="t">&amp;Save</xsl:with-param><xsl:with-param name="x">372</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">Cancel</xsl:with-param><xsl:with-param name="t">&amp;Cancel</xsl:with-param><xsl:with-param name="x">452</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">Delete</xsl:with-param><xsl:with-param name="t">&amp;Delete</xsl:with-param><xsl:with-param name="x">532</xsl:with-param></xsl:call-template>
        Me.ClientSize = New System.Drawing.Size(624, <xsl:value-of select="$top + 40"/>)<xsl:for-each select="$m">
        Me.Controls.Add(Me.<xsl:value-of select="@ControlLabelName"/>)
        Me.Controls.Add(Me.<xsl:value-of select="@ControlName"/>)</xsl:for-each><xsl:for-each select="$ch">
        Me.Controls.Add(Me.<xsl:call-template name="coll"/>DataGridView)</xsl:for-each>
        Me.Controls.Add(Me.btnFirst)
        Me.Controls.Add(Me.btnPrevious)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnLast)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnDelete)
        Me.Name = "<xsl:value-of select="$cls"/>"
        Me.Text = "<xsl:value-of select="Name"/>"
        CType(Me.RecordBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents RecordBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider<xsl:for-each select="$m">
    Friend WithEvents <xsl:value-of select="@ControlLabelName"/> As System.Windows.Forms.Label
    Friend WithEvents <xsl:value-of select="@ControlName"/> As System.Windows.Forms.<xsl:call-template name="type"/></xsl:for-each><xsl:for-each select="$ch">
    Friend WithEvents <xsl:call-template name="coll"/>BindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents <xsl:call-template name="coll"/>DataGridView As System.Windows.Forms.DataGridView</xsl:for-each>
    Friend WithEvents btnFirst As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnLast As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
End Class
</xsl:template>

  <xsl:template name="type">
    <xsl:choose>
      <xsl:when test="@ControlType='DateTimePicker' or @ControlType='CheckBox' or @ControlType='ComboBox'"><xsl:value-of select="@ControlType"/></xsl:when>
      <xsl:otherwise>TextBox</xsl:otherwise>
    </xsl:choose>
  </xsl:template>

  <xsl:template name="bind">
    <xsl:choose>
      <xsl:when test="@ControlType='DateTimePicker'">Value</xsl:when>
      <xsl:when test="@ControlType='CheckBox'">Checked</xsl:when>
      <xsl:when test="@ControlType='ComboBox'">SelectedValue</xsl:when>
      <xsl:otherwise>Text</xsl:otherwise>
    </xsl:choose>
  </xsl:template>

  <xsl:template name="coll"><xsl:value-of select="translate(ChildTable, ' ', '')"/>Collection</xsl:template>

  <xsl:template name="button">
    <xsl:param name="n"/>
    <xsl:param name="t"/>
    <xsl:param name="x"/>
        Me.btn<xsl:value-of select="$n"/>.Location = New System.Drawing.Point(<xsl:value-of select="$x"/>, <xsl:value-of select="$top"/>)
        Me.btn<xsl:value-of select="$n"/>.Name = "btn<xsl:value-of select="$n"/>"
        Me.btn<xsl:value-of select="$n"/>.Size = New System.Drawing.Size(<xsl:value-of select="75 - 30 * ($x &lt; 200)"/>, 23)
        Me.btn<xsl:value-of select="$n"/>.Text = "<xsl:value-of select="$t"/>"</xsl:template>
</xsl:stylesheet>
