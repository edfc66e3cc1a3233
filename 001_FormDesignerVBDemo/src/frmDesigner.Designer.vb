Partial Public Class frmDesigner
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents designerTab As System.Windows.Forms.TabControl
    Friend WithEvents designerPage As System.Windows.Forms.TabPage
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.designerTab = New System.Windows.Forms.TabControl
        Me.designerPage = New System.Windows.Forms.TabPage
        Me.m_FormDesigner = New Fenveza.Win.Designer.FormDesigner
        Me.treePage = New System.Windows.Forms.TabPage
        Me.xmlTree = New System.Windows.Forms.TreeView
        Me.txtXmlLayout = New System.Windows.Forms.LinkLabel
        Me.xmlPage = New System.Windows.Forms.TabPage
        Me.txtLayoutXml = New System.Windows.Forms.TextBox
        Me.designerTab.SuspendLayout()
        Me.designerPage.SuspendLayout()
        Me.treePage.SuspendLayout()
        Me.xmlPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'designerTab
        '
        Me.designerTab.Controls.AddRange(New System.Windows.Forms.Control() {Me.designerPage, Me.treePage, Me.xmlPage})
        Me.designerTab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.designerTab.HotTrack = True
        Me.designerTab.Name = "designerTab"
        Me.designerTab.SelectedIndex = 0
        Me.designerTab.Size = New System.Drawing.Size(328, 285)
        Me.designerTab.TabIndex = 1
        '
        'designerPage
        '
        Me.designerPage.BackColor = System.Drawing.SystemColors.Control
        Me.designerPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.m_FormDesigner})
        Me.designerPage.Location = New System.Drawing.Point(4, 22)
        Me.designerPage.Name = "designerPage"
        Me.designerPage.Size = New System.Drawing.Size(320, 259)
        Me.designerPage.TabIndex = 0
        Me.designerPage.Text = "Designer"
        '
        'm_FormDesigner
        '
        Me.m_FormDesigner.AutoScroll = True
        Me.m_FormDesigner.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_FormDesigner.Enabled = False
        Me.m_FormDesigner.Name = "m_FormDesigner"
        Me.m_FormDesigner.Size = New System.Drawing.Size(320, 259)
        Me.m_FormDesigner.TabIndex = 0
        Me.m_FormDesigner.Text = "Designer"
        '
        'treePage
        '
        Me.treePage.Controls.AddRange(New System.Windows.Forms.Control() {Me.xmlTree, Me.txtXmlLayout})
        Me.treePage.Location = New System.Drawing.Point(4, 22)
        Me.treePage.Name = "treePage"
        Me.treePage.Size = New System.Drawing.Size(304, 243)
        Me.treePage.TabIndex = 1
        Me.treePage.Text = "Component Tree"
        Me.treePage.Visible = False
        '
        'xmlTree
        '
        Me.xmlTree.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.xmlTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xmlTree.ImageIndex = -1
        Me.xmlTree.Name = "xmlTree"
        Me.xmlTree.SelectedImageIndex = -1
        Me.xmlTree.Size = New System.Drawing.Size(304, 243)
        Me.xmlTree.TabIndex = 1
        '
        'txtXmlLayout
        '
        Me.txtXmlLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtXmlLayout.Name = "txtXmlLayout"
        Me.txtXmlLayout.Size = New System.Drawing.Size(304, 243)
        Me.txtXmlLayout.TabIndex = 0
        '
        'xmlPage
        '
        Me.xmlPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtLayoutXml})
        Me.xmlPage.Location = New System.Drawing.Point(4, 22)
        Me.xmlPage.Name = "xmlPage"
        Me.xmlPage.Size = New System.Drawing.Size(304, 243)
        Me.xmlPage.TabIndex = 2
        Me.xmlPage.Text = "Layout XML"
        Me.xmlPage.Visible = False
        '
        'txtLayoutXml
        '
        Me.txtLayoutXml.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLayoutXml.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLayoutXml.Multiline = True
        Me.txtLayoutXml.Name = "txtLayoutXml"
        Me.txtLayoutXml.ReadOnly = True
        Me.txtLayoutXml.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLayoutXml.Size = New System.Drawing.Size(304, 243)
        Me.txtLayoutXml.TabIndex = 1
        Me.txtLayoutXml.Text = ""
        '
        'frmDesigner
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(328, 285)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.designerTab})
        Me.Name = "frmDesigner"
        Me.Text = "Form Designer <untitled>"
        Me.designerTab.ResumeLayout(False)
        Me.designerPage.ResumeLayout(False)
        Me.treePage.ResumeLayout(False)
        Me.xmlPage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents m_FormDesigner As Fenveza.Win.Designer.FormDesigner
    Friend WithEvents treePage As System.Windows.Forms.TabPage
    Friend WithEvents xmlTree As System.Windows.Forms.TreeView
    Friend WithEvents txtXmlLayout As System.Windows.Forms.LinkLabel
    Friend WithEvents xmlPage As System.Windows.Forms.TabPage
    Friend WithEvents txtLayoutXml As System.Windows.Forms.TextBox

End Class
