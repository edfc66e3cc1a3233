' An MDI child window that hosts a FormDesigner surface for editing layout files, loading and
' saving them and showing the file name and an unsaved-changes marker in its title bar. NewForm or
' LoadLayout prepares and shows the window, while Save and SaveAs write the layout and clear the
' Dirty flag; each of these ends in UpdateCaption. Designer events connect it to its frmMDI
' parent: the selection sets the parent's property grid caption, added components clear the
' parent's toolbox selection and get a Click listener, and closing asks the parent for permission.
' Switching tabs in design mode renders the in-memory layout as a tree or as indented XML text.
Imports Fenveza.Win.Designer

Public Class frmDesigner

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' name of the current layout file
    ''' </summary>
    Private m_filename As String
    ''' <summary>
    ''' index into new form number
    ''' </summary>
    Private m_newIndex As Integer

    ''' <summary>
    ''' Start a new form with the index number provided
    ''' </summary>
    ''' <param name="NewIndex">index number for titlebar</param>
    ''' <remarks>set index and then show the form</remarks>
    Public Sub NewForm(ByVal NewIndex As Integer)
        m_FormDesigner.Mode = ModeOption.Design
        ' The index must be stored before UpdateCaption reads it; NewForm(3) with no file gives
        ' the title "Form Designer - <untitled 3>".
        m_newIndex = NewIndex
        UpdateCaption()
        m_FormDesigner.Mode = ModeOption.Design
        Me.Show()
    End Sub

    ''' <summary>
    ''' Load a solution layout file
    ''' </summary>
    Public Function LoadLayout(ByVal filename As String, ByVal bShow As Boolean)
        Try
            ' If loading throws, the catch shows the message and m_filename keeps its previous
            ' value, because it is assigned only after a successful load.
            m_FormDesigner.LoadLayout(filename)
            m_filename = filename
            ' The freshly loaded layout counts as unchanged, and the flag is cleared before
            ' UpdateCaption so no asterisk appears.
            m_FormDesigner.Dirty = False
            UpdateCaption()
            If bShow Then
                Me.Show()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Save the current layout to the current file
    ''' </summary>
    Public Sub Save()
        Try
            m_FormDesigner.SaveLayout(m_filename)
            ' Dirty is cleared only if SaveLayout returned without throwing, so a failed save
            ' keeps the asterisk.
            m_FormDesigner.Dirty = False
            UpdateCaption()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Public ReadOnly Property Filename() As String
        Get
            Return m_filename
        End Get
    End Property


    Public ReadOnly Property FileTitle() As String
        Get
            ' Uses the same naming rule as UpdateCaption: for a path ending in main.xml,
            ' FileInfo.Name yields "main.xml".
            If Not m_filename Is Nothing Then
                Dim fi As New System.IO.FileInfo(m_filename)
                Return fi.Name
            Else
                Return "<untitled " & m_newIndex.ToString & ">"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Save the current layout to the file provided
    ''' </summary>
    ''' <remarks>Saves the layout settings for the current FormDesigner instance</remarks>
    Public Sub SaveAs(ByVal filename As String)
        Try
            m_FormDesigner.SaveLayout(filename)
            ' The new name is recorded only after the write succeeds, so a failed SaveAs keeps the
            ' old file as the Save target.
            m_filename = filename
            m_FormDesigner.Dirty = False
            UpdateCaption()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Draw the XML layout in the tree and text tabs
    ''' </summary>
    Private Sub designerTab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles designerTab.SelectedIndexChanged
        ' Both views are emptied first, so view mode or any other tab shows nothing instead of a
        ' stale layout.
        xmlTree.Nodes.Clear()
        txtLayoutXml.Text = ""

        If Not Designing Then Exit Sub

        If designerTab.SelectedTab Is treePage Then
            ' The SaveLayout overload that returns an XmlDocument builds the layout from the
            ' designer's current state.
            Dim layout As System.Xml.XmlDocument = m_FormDesigner.SaveLayout
            ' A Nothing parent makes the document element a root node of the tree.
            AddTreeNode(Nothing, layout.DocumentElement)
            xmlTree.ExpandAll()
        ElseIf designerTab.SelectedTab Is xmlPage Then
            Dim layout As System.Xml.XmlDocument = m_FormDesigner.SaveLayout
            Dim s As String
            Dim sw As New System.IO.StringWriter
            Dim xtw As New System.Xml.XmlTextWriter(sw)
            ' Indented formatting gives the text tab one element per line.
            xtw.Formatting = Xml.Formatting.Indented
            layout.WriteTo(xtw)
            s = sw.ToString
            sw.Close()
            Me.txtLayoutXml.Text = s
        End If

    End Sub

    ''' <summary>
    ''' Partial implementation, drill the XML tree from the eyes of an XmlDocument object
    ''' </summary>
    ''' <param name="parent">Parent TreeView node to use for the current operation</param>
    ''' <param name="node">XmlNode reference currently being drilled/added</param>
    Private Sub AddTreeNode(ByVal parent As TreeNode, ByVal node As System.Xml.XmlNode)

        ' Declare variables
        Dim tn As TreeNode = Nothing
        ' Stays empty for elements without a name attribute, such as the document element.
        Dim nodeName As String = ""
        Dim recurse As Boolean = False

        ' Read the name attribute
        If Not node.Attributes Is Nothing AndAlso Not node.Attributes("name") Is Nothing Then
            nodeName = node.Attributes("name").Value
        End If

        ' Object elements become green "Component: name" nodes and their children are drilled.
        If node.Name.Equals("Object") Then
            tn = New TreeNode("Component: " & nodeName)
            tn.ForeColor = Color.Green
            recurse = True
        ElseIf node.Name.Equals("Property") Then
            Dim s As String
            ' Only the Controls property is drilled, because it holds child Object elements; any
            ' other property becomes a gray leaf, so a Text property containing myText shows "Text
            ' = myText".
            If nodeName.Equals("Controls") Then
                recurse = True
                s = nodeName
            Else
                s = nodeName & " = " & node.InnerXml
            End If
            tn = New TreeNode(s)
            tn.ForeColor = Color.Gray
        Else
            ' Any other node is shown by its Name in blue and drilled; for an XML text node that
            ' Name is "#text".
            tn = New TreeNode(node.Name)
            tn.ForeColor = Color.Blue
            recurse = True
        End If

        If Not tn Is Nothing Then
            If parent Is Nothing Then
                xmlTree.Nodes.Add(tn)
            Else
                parent.Nodes.Add(tn)
            End If
            If recurse Then
                Dim subnode As Xml.XmlNode
                For Each subnode In node.ChildNodes
                    AddTreeNode(tn, subnode)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Changing the selection
    ''' </summary>
    Private Sub m_FormDesigner_SelectionChanged(ByVal sender As Object, ByVal e As Fenveza.Win.Designer.SelectionEventArgs) Handles m_FormDesigner.SelectionChanged

        ' Selection handling expects design mode; the assert only fires in debug builds.
        Debug.Assert(m_FormDesigner.Mode = Fenveza.Win.Designer.ModeOption.Design)

        ' Unlike ComponentAdded, this handler does not check MdiParent for Nothing before using
        ' it.
        Dim frmParent As frmMDI = MdiParent
        Dim propgrid As PropertyGrid = frmParent.PropertyGrid

        ' No selection, one selected component, or several each give a different caption; one
        ' component is shown by its site name.
        If m_FormDesigner.SelectionCount = 0 Then
            frmParent.PropertyGridCaption = "Properties - FormDesigner"
        ElseIf m_FormDesigner.SelectionCount = 1 Then
            frmParent.PropertyGridCaption = "Properties - " & m_FormDesigner.PrimarySelection.Site.Name
        Else
            frmParent.PropertyGridCaption = "Property Window"
        End If

    End Sub

    Private Sub m_FormDesigner_ComponentChanged(ByVal sender As Object, ByVal e As System.ComponentModel.Design.ComponentChangedEventArgs) Handles m_FormDesigner.ComponentChanged
        ' Refreshes the title so the asterisk follows the designer's current Dirty flag.
        UpdateCaption()
    End Sub

    Public ReadOnly Property Designer() As Fenveza.Win.Designer.FormDesigner
        Get
            Return m_FormDesigner
        End Get
    End Property

    Public ReadOnly Property PropertyGrid() As System.Windows.Forms.PropertyGrid
        Get
            Dim frmParent As frmMDI = MdiParent
            Return frmParent.PropertyGrid
        End Get
    End Property

    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return m_FormDesigner.Dirty
        End Get
    End Property

    Public Property Designing() As Boolean
        Get
            ' True only in Design mode; the setter maps False to View mode.
            Return m_FormDesigner.Mode = ModeOption.Design
        End Get
        Set(ByVal value As Boolean)
            If value Then
                m_FormDesigner.Mode = ModeOption.Design
            Else
                m_FormDesigner.Mode = ModeOption.View
            End If
        End Set
    End Property

    Private Sub UpdateCaption()
        ' Example: a dirty layout loaded from main.xml gives "Form Designer - main.xml * ".
        Dim title As String = "<untitled " & m_newIndex.ToString & ">"
        If Not m_filename Is Nothing Then
            Dim fileinfo As New System.IO.FileInfo(m_filename)
            title = fileinfo.Name
        End If
        Me.Text = "Form Designer - " & title
        If IsDirty Then
            Me.Text = Me.Text + " * "
        End If
    End Sub


    Private Sub m_FormDesigner_ComponentAdded(ByVal sender As Object, ByVal e As System.ComponentModel.Design.ComponentEventArgs) Handles m_FormDesigner.ComponentAdded

        ' The toolbox selection is cleared after every added component, but only when hosted in a
        ' frmMDI.
        Dim frmParent As frmMDI = CType(MdiParent, frmMDI)
        If (frmParent IsNot Nothing) Then
            frmParent.ClearToolboxSelection()
        End If

        Dim ctrl As Control = TryCast(e.Component, Control)
        If ctrl IsNot Nothing Then
            ' The listener is paired with the RemoveHandler in ComponentRemoved, which names the
            ' same method so the delegate matches.
            AddHandler ctrl.Click, AddressOf OnControlClick
            ' Each added control's Text is overwritten with "myText".
            ctrl.Text = "myText"
        End If

    End Sub

    Private Sub m_FormDesigner_ComponentRemoved(ByVal sender As Object, ByVal e As System.ComponentModel.Design.ComponentEventArgs) Handles m_FormDesigner.ComponentRemoved
        Dim ctrl As Control = TryCast(e.Component, Control)
        If ctrl IsNot Nothing Then
            RemoveHandler ctrl.Click, AddressOf OnControlClick
        End If
    End Sub

    Private Sub frmDesigner_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim frmParent As frmMDI = CType(MdiParent, frmMDI)
        ' The parent is asked only if nobody has already cancelled; CanCloseForm returning False
        ' keeps the window open.
        If frmParent IsNot Nothing AndAlso Not e.Cancel Then
            e.Cancel = Not frmParent.CanCloseForm(Me)
        End If
    End Sub

    Private Sub m_FormDesigner_SerializeForm(ByVal sender As Object, ByVal e As Fenveza.Win.Designer.SerializeComponentEventArgs) Handles m_FormDesigner.SerializeForm

    End Sub

    Private Sub m_FormDesigner_SerializeComponent(ByVal sender As Object, ByVal e As Fenveza.Win.Designer.SerializeComponentEventArgs) Handles m_FormDesigner.SerializeComponent

    End Sub

    Private Sub m_FormDesigner_DeserializeComponent(ByVal sender As Object, ByVal e As Fenveza.Win.Designer.DeserializeComponentEventArgs) Handles m_FormDesigner.DeserializeComponent

    End Sub

    Private Sub m_FormDesigner_DeserializeForm(ByVal sender As Object, ByVal e As Fenveza.Win.Designer.DeserializeComponentEventArgs) Handles m_FormDesigner.DeserializeForm

    End Sub

    Private Sub m_FormDesigner_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_FormDesigner.ParentChanged
        ' The designer gets the parent's property grid only when this window is hosted in a
        ' frmMDI; otherwise it is detached.
        If TypeOf Me.MdiParent Is frmMDI Then
            m_FormDesigner.PropertyGrid = Me.PropertyGrid
        Else
            m_FormDesigner.PropertyGrid = Nothing
        End If
    End Sub

    Private Sub OnControlClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Clicks are reported only in View mode, so clicking controls while designing shows no
        ' message.
        If Not Designing Then
            MessageBox.Show("Click event listener : " & sender.ToString, "Form Designer")
        End If
    End Sub

    Private Sub m_FormDesigner_SelectionChanging(ByVal sender As Object, ByVal e As Fenveza.Win.Designer.SelectionEventArgs) Handles m_FormDesigner.SelectionChanging
        ' Debug output only; the selection is not changed here.
        Debug.WriteLine("m_FormDesigner_SelectionChanging ")
    End Sub

End Class
