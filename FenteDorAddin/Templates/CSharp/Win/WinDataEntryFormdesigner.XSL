<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the designer part of the Windows data entry form of a data entry definition (C#). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:variable name="cls" select="/*/DataEntryFormClass/@ClassName"/>
  <xsl:variable name="ns" select="string(/*/DataEntryFormClass/@PLNamespace)"/>
  <xsl:variable name="m" select="/*/DataEntryFormClass/Mappings/Mapping"/>
  <xsl:variable name="ch" select="/*/ChildDataSources/ChildDataSource"/>
  <xsl:variable name="top" select="20 + 26 * count($m) + 160 * count($ch)"/>

  <xsl:template match="/*"><xsl:for-each select="BLClass/@BLNamespace"><xsl:if test=".!='' and .!=$ns">using <xsl:value-of select="."/>;
</xsl:if></xsl:for-each><xsl:if test="$ns!=''">namespace <xsl:value-of select="$ns"/>
{
</xsl:if>partial class <xsl:value-of select="$cls"/>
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
        this.components = new System.ComponentModel.Container();
        this.RecordBindingSource = new System.Windows.Forms.BindingSource(this.components);
        this.ErrorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);<xsl:for-each select="$m">
        this.<xsl:value-of select="@ControlLabelName"/> = new System.Windows.Forms.Label();
        this.<xsl:value-of select="@ControlName"/> = new System.Windows.Forms.<xsl:call-template name="type"/>();</xsl:for-each><xsl:for-each select="$ch">
        this.<xsl:call-template name="coll"/>BindingSource = new System.Windows.Forms.BindingSource(this.components);
        this.<xsl:call-template name="coll"/>DataGridView = new System.Windows.Forms.DataGridView();</xsl:for-each>
        this.btnFirst = new System.Windows.Forms.Button();
        this.btnPrevious = new System.Windows.Forms.Button();
        this.btnNext = new System.Windows.Forms.Button();
        this.btnLast = new System.Windows.Forms.Button();
        this.btnAdd = new System.Windows.Forms.Button();
        this.btnSave = new System.Windows.Forms.Button();
        this.btnCancel = new System.Windows.Forms.Button();
        this.btnDelete = new System.Windows.Forms.Button();
        ((System.ComponentModel.ISupportInitialize)(this.RecordBindingSource)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.ErrorProvider1)).BeginInit();
        this.SuspendLayout();
        this.RecordBindingSource.DataSource = typeof(<xsl:value-of select="BLClass/@ClassName"/>);<xsl:for-each select="$m">
        this.<xsl:value-of select="@ControlLabelName"/>.Location = new System.Drawing.Point(12, <xsl:value-of select="15 + 26 * (position() - 1)"/>);
        this.<xsl:value-of select="@ControlLabelName"/>.Name = "<xsl:value-of select="@ControlLabelName"/>";
        this.<xsl:value-of select="@ControlLabelName"/>.Size = new System.Drawing.Size(130, 20);
        this.<xsl:value-of select="@ControlLabelName"/>.Text = "<xsl:value-of select="@ControlLabelText"/>";
        this.<xsl:value-of select="@ControlName"/>.Location = new System.Drawing.Point(150, <xsl:value-of select="12 + 26 * (position() - 1)"/>);
        this.<xsl:value-of select="@ControlName"/>.Name = "<xsl:value-of select="@ControlName"/>";
        this.<xsl:value-of select="@ControlName"/>.Size = new System.Drawing.Size(250, 20);<xsl:if test="@ControlType='ComboBox'">
        this.<xsl:value-of select="@ControlName"/>.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
        this.<xsl:value-of select="@ControlName"/>.DisplayMember = "Value";
        this.<xsl:value-of select="@ControlName"/>.ValueMember = "Key";</xsl:if><xsl:if test="(@ControlType='TextBox' or not(@ControlType)) and @MaxLength &gt; 0">
        this.<xsl:value-of select="@ControlName"/>.MaxLength = <xsl:value-of select="@MaxLength"/>;</xsl:if>
        this.<xsl:value-of select="@ControlName"/>.DataBindings.Add(new System.Windows.Forms.Binding("<xsl:call-template name="bind"/>", this.RecordBindingSource, "<xsl:value-of select="@PropertyName"/>", true));</xsl:for-each><xsl:for-each select="$ch">
        this.<xsl:call-template name="coll"/>DataGridView.DataSource = this.<xsl:call-template name="coll"/>BindingSource;
        this.<xsl:call-template name="coll"/>DataGridView.Location = new System.Drawing.Point(12, <xsl:value-of select="12 + 26 * count($m) + 160 * (position() - 1)"/>);
        this.<xsl:call-template name="coll"/>DataGridView.Name = "<xsl:call-template name="coll"/>DataGridView";
        this.<xsl:call-template name="coll"/>DataGridView.Size = new System.Drawing.Size(600, 150);</xsl:for-each><xsl:call-template name="button"><xsl:with-param name="n">First</xsl:with-param><xsl:with-param name="t">|&lt;</xsl:with-param><xsl:with-param name="x">12</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">Previous</xsl:with-param><xsl:with-param name="t">&lt;</xsl:with-param><xsl:with-param name="x">62</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">Next</xsl:with-param><xsl:with-param name="t">&gt;</xsl:with-param><xsl:with-param name="x">112</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">Last</xsl:with-param><xsl:with-param name="t">&gt;|</xsl:with-param><xsl:with-param name="x">162</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">Add</xsl:with-param><xsl:with-param name="t">&amp;Add</xsl:with-param><xsl:with-param name="x">292</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">Save</xsl:with-param><xsl:with-param name="t">&amp;Save</xsl:with-param><xsl:with-param name="x">372</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">Cancel</xsl:with-param><xsl:with-param name="t">&amp;Cancel</xsl:with-param><xsl:with-param name="x">452</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">Delete</xsl:with-param><xsl:with-param name="t">&amp;Delete</xsl:with-param><xsl:with-param name="x">532</xsl:with-param></xsl:call-template>
        this.ClientSize = new System.Drawing.Size(624, <xsl:value-of select="$top + 40"/>);<xsl:for-each select="$m">
        this.Controls.Add(this.<xsl:value-of select="@ControlLabelName"/>);
        this.Controls.Add(this.<xsl:value-of select="@ControlName"/>);</xsl:for-each><xsl:for-each select="$ch">
        this.Controls.Add(this.<xsl:call-template name="coll"/>DataGridView);</xsl:for-each>
        this.Controls.Add(this.btnFirst);
        this.Controls.Add(this.btnPrevious);
        this.Controls.Add(this.btnNext);
        this.Controls.Add(this.btnLast);
        this.Controls.Add(this.btnAdd);
        this.Controls.Add(this.btnSave);
        this.Controls.Add(this.btnCancel);
        this.Controls.Add(this.btnDelete);
        this.Name = "<xsl:value-of select="$cls"/>";
        this.Text = "<xsl:value-of select="Name"/>";
        this.Load += new System.EventHandler(this.<xsl:value-of select="$cls"/>_Load);
        this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.<xsl:value-of select="$cls"/>_FormClosing);
        ((System.ComponentModel.ISupportInitialize)(this.RecordBindingSource)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.ErrorProvider1)).EndInit();
        this.ResumeLayout(false);
        this.PerformLayout();
    }

    private System.Windows.Forms.BindingSource RecordBindingSource;
    private System.Windows.Forms.ErrorProvider ErrorProvider1;<xsl:for-each select="$m">
    private System.Windows.Forms.Label <xsl:value-of select="@ControlLabelName"/>;
    private System.Windows.Forms.<xsl:call-template name="type"/><xsl:text> </xsl:text><xsl:value-of select="@ControlName"/>;</xsl:for-each><xsl:for-each select="$ch">
    private System.Windows.Forms.BindingSource <xsl:call-template name="coll"/>BindingSource;
    private System.Windows.Forms.DataGridView <xsl:call-template name="coll"/>DataGridView;</xsl:for-each>
    private System.Windows.Forms.Button btnFirst;
    private System.Windows.Forms.Button btnPrevious;
    private System.Windows.Forms.Button btnNext;
    private System.Windows.Forms.Button btnLast;
    private System.Windows.Forms.Button btnAdd;
    private System.Windows.Forms.Button btnSave;
    private System.Windows.Forms.Button btnCancel;
    private System.Windows.Forms.Button btnDelete;
}
<xsl:if test="$ns!=''">}
</xsl:if></xsl:template>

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
        this.btn<xsl:value-of select="$n"/>.Location = new System.Drawing.Point(<xsl:value-of select="$x"/>, <xsl:value-of select="$top"/>);
        this.btn<xsl:value-of select="$n"/>.Name = "btn<xsl:value-of select="$n"/>";
        this.btn<xsl:value-of select="$n"/>.Size = new System.Drawing.Size(<xsl:value-of select="75 - 30 * ($x &lt; 200)"/>, 23);
        this.btn<xsl:value-of select="$n"/>.Text = "<xsl:value-of select="$t"/>";
        this.btn<xsl:value-of select="$n"/>.Click += new System.EventHandler(this.btn<xsl:value-of select="$n"/>_Click);</xsl:template>
</xsl:stylesheet>
