<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the designer part of the Windows search form of a data entry definition (C#). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:variable name="cls" select="/*/SearchScreenClass/@ClassName"/>
  <xsl:variable name="ns" select="string(/*/SearchScreenClass/@PLNamespace)"/>
  <xsl:variable name="m" select="/*/SearchScreenClass/Mappings/Mapping"/>
  <xsl:variable name="top" select="20 + 26 * count($m)"/>

  <xsl:template match="/*"><xsl:if test="$ns!=''">namespace <xsl:value-of select="$ns"/>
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
    {<xsl:for-each select="$m">
        this.<xsl:value-of select="@ControlLabelName"/> = new System.Windows.Forms.Label();
        this.<xsl:value-of select="@ControlName"/> = new System.Windows.Forms.TextBox();</xsl:for-each>
        this.SearchResultDataGridView = new System.Windows.Forms.DataGridView();
        this.btnSearch = new System.Windows.Forms.Button();
        this.btnView = new System.Windows.Forms.Button();
        this.btnEdit = new System.Windows.Forms.Button();
        this.btnNew = new System.Windows.Forms.Button();
        this.btnDelete = new System.Windows.Forms.Button();
        this.lblRecordCount = new System.Windows.Forms.Label();
        ((System.ComponentModel.ISupportInitialize)(this.SearchResultDataGridView)).BeginInit();
        this.SuspendLayout();<xsl:for-each select="$m">
        this.<xsl:value-of select="@ControlLabelName"/>.Location = new System.Drawing.Point(12, <xsl:value-of select="15 + 26 * (position() - 1)"/>);
        this.<xsl:value-of select="@ControlLabelName"/>.Name = "<xsl:value-of select="@ControlLabelName"/>";
        this.<xsl:value-of select="@ControlLabelName"/>.Size = new System.Drawing.Size(130, 20);
        this.<xsl:value-of select="@ControlLabelName"/>.Text = "<xsl:value-of select="@ControlLabelText"/>";
        this.<xsl:value-of select="@ControlName"/>.Location = new System.Drawing.Point(150, <xsl:value-of select="12 + 26 * (position() - 1)"/>);
        this.<xsl:value-of select="@ControlName"/>.Name = "<xsl:value-of select="@ControlName"/>";
        this.<xsl:value-of select="@ControlName"/>.Size = new System.Drawing.Size(250, 20);</xsl:for-each>
        this.SearchResultDataGridView.AllowUserToAddRows = false;
        this.SearchResultDataGridView.AllowUserToDeleteRows = false;
        this.SearchResultDataGridView.Anchor = (System.Windows.Forms.AnchorStyles)15;
        this.SearchResultDataGridView.Location = new System.Drawing.Point(12, <xsl:value-of select="$top"/>);
        this.SearchResultDataGridView.MultiSelect = false;
        this.SearchResultDataGridView.Name = "SearchResultDataGridView";
        this.SearchResultDataGridView.ReadOnly = true;
        this.SearchResultDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
        this.SearchResultDataGridView.Size = new System.Drawing.Size(600, 300);
        this.SearchResultDataGridView.DoubleClick += new System.EventHandler(this.SearchResultDataGridView_DoubleClick);
        this.lblRecordCount.Anchor = (System.Windows.Forms.AnchorStyles)6;
        this.lblRecordCount.Location = new System.Drawing.Point(12, <xsl:value-of select="$top + 312"/>);
        this.lblRecordCount.Name = "lblRecordCount";
        this.lblRecordCount.Size = new System.Drawing.Size(180, 23);<xsl:call-template name="button"><xsl:with-param name="n">Search</xsl:with-param><xsl:with-param name="x">212</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">View</xsl:with-param><xsl:with-param name="x">292</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">Edit</xsl:with-param><xsl:with-param name="x">372</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">New</xsl:with-param><xsl:with-param name="x">452</xsl:with-param></xsl:call-template><xsl:call-template name="button"><xsl:with-param name="n">Delete</xsl:with-param><xsl:with-param name="x">532</xsl:with-param></xsl:call-template>
        this.ClientSize = new System.Drawing.Size(624, <xsl:value-of select="$top + 345"/>);<xsl:for-each select="$m">
        this.Controls.Add(this.<xsl:value-of select="@ControlLabelName"/>);
        this.Controls.Add(this.<xsl:value-of select="@ControlName"/>);</xsl:for-each>
        this.Controls.Add(this.SearchResultDataGridView);
        this.Controls.Add(this.lblRecordCount);
        this.Controls.Add(this.btnSearch);
        this.Controls.Add(this.btnView);
        this.Controls.Add(this.btnEdit);
        this.Controls.Add(this.btnNew);
        this.Controls.Add(this.btnDelete);
        this.Name = "<xsl:value-of select="$cls"/>";
        this.Text = "<xsl:value-of select="Name"/> Search";
        this.Load += new System.EventHandler(this.<xsl:value-of select="$cls"/>_Load);
        ((System.ComponentModel.ISupportInitialize)(this.SearchResultDataGridView)).EndInit();
        this.ResumeLayout(false);
        this.PerformLayout();
    }
<xsl:for-each select="$m">
    private System.Windows.Forms.Label <xsl:value-of select="@ControlLabelName"/>;
    private System.Windows.Forms.TextBox <xsl:value-of select="@ControlName"/>;</xsl:for-each>
    private System.Windows.Forms.DataGridView SearchResultDataGridView;
    private System.Windows.Forms.Button btnSearch;
    private System.Windows.Forms.Button btnView;
    private System.Windows.Forms.Button btnEdit;
    private System.Windows.Forms.Button btnNew;
    private System.Windows.Forms.Button btnDelete;
    private System.Windows.Forms.Label lblRecordCount;
}
<xsl:if test="$ns!=''">}
</xsl:if></xsl:template>

  <xsl:template name="button">
    <xsl:param name="n"/>
    <xsl:param name="x"/>
        this.btn<xsl:value-of select="$n"/>.Anchor = (System.Windows.Forms.AnchorStyles)10;
        this.btn<xsl:value-of select="$n"/>.Location = new System.Drawing.Point(<xsl:value-of select="$x"/>, <xsl:value-of select="$top + 308"/>);
        this.btn<xsl:value-of select="$n"/>.Name = "btn<xsl:value-of select="$n"/>";
        this.btn<xsl:value-of select="$n"/>.Size = new System.Drawing.Size(75, 23);
        this.btn<xsl:value-of select="$n"/>.Text = "&amp;<xsl:value-of select="$n"/>";
        this.btn<xsl:value-of select="$n"/>.Click += new System.EventHandler(this.btn<xsl:value-of select="$n"/>_Click);</xsl:template>
</xsl:stylesheet>
