Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports Fenveza.Win.Designer

''' <summary>
''' What the VB demo's designer does: place, select, change, save, open, close, run mode, renaming and
''' the tree and XML tabs, through its own menus and windows.
''' </summary>
Public Class DesignerTests
    ''' <summary>
    ''' Clicks File New and lets one idle pass run, so the new child window is active and its
    ''' commands are updated. Returns that window, whose Designer is the surface that Place and
    ''' MouseDownAt act on.
    ''' </summary>
    Private Shared Function NewDesigner(mdi As frmMDI) As frmDesigner
        mdi.mnuFileNew.PerformClick()
        Idle()
        Return CType(mdi.ActiveMdiChild, frmDesigner)
    End Function

    <Fact>
    Public Sub PlacingAControlOrComponentAddsItAndResetsTheToolbox()
        Using mdi As frmMDI = StartMdi()
            Dim designer As FormDesigner = NewDesigner(mdi).Designer
            ' Place selects the "Button" toolbox entry and clicks the surface at (40, 30). The
            ' control lands with its top-left at that point and comes back as the primary
            ' selection.
            Dim button As Button = Place(mdi, "Button", 40, 30)
            Assert.Equal("myText", button.Text)
            Assert.Equal(New Point(40, 30), button.Location)
            Assert.Same(designer, button.Parent)
            ' After a placement the toolbox returns to its first entry (Pointer) and the surface
            ' holds no current tool type, so the next click selects instead of placing another
            ' control.
            Assert.True(mdi.m_toolBox.Items(0).Selected)
            Assert.Null(designer.CurrentToolType)
            Dim timer As IComponent = Place(mdi, "Timer", 200, 30)
            Assert.IsType(Of Timer)(timer)
            Assert.Equal("timer1", timer.Site.Name)
            ' A timer is a component, not a control. It joins the container beside button1 but not
            ' the surface's Controls, giving one control and two components.
            Assert.Equal(1, designer.Controls.Count)
            Assert.Equal(2, designer.Container.Components.Count)
            ' The timer just placed is the primary selection, so Delete removes it and leaves only
            ' the button.
            mdi.mnuEditDelete.PerformClick()
            Assert.Equal(1, designer.Container.Components.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SelectionSetsThePropertyPanelAndItsCaption()
        Using mdi As frmMDI = StartMdi()
            Dim designer As FormDesigner = NewDesigner(mdi).Designer
            Dim button As Button = Place(mdi, "Button", 40, 30)
            Place(mdi, "Label", 40, 90)
            MouseDownAt(button, 5, 5)
            ' A single selection names the object in the caption; selecting all (button1 and
            ' label1, two objects) falls back to the plain caption.
            Assert.Equal("Properties - button1", mdi.PropertyGridCaption)
            Assert.Same(button, mdi.m_propertyGrid.SelectedObject)
            mdi.mnuEditSelectAll.PerformClick()
            Assert.Equal("Property Window", mdi.PropertyGridCaption)
            Assert.Equal(2, mdi.m_propertyGrid.SelectedObjects.Length)
            ' A click on an empty part of the surface selects the surface itself, which the
            ' caption reports by its type name.
            MouseDownAt(designer, 300, 10)
            Assert.Equal("Properties - FormDesigner", mdi.PropertyGridCaption)
            Assert.Same(designer, mdi.m_propertyGrid.SelectedObject)
        End Using
    End Sub

    <Fact>
    Public Sub AClickThatAnOpenMenuHandsOnSelectsWithoutActingAndLetsTheMouseGo()
        Using mdi As frmMDI = StartMdi()
            Dim designer As FormDesigner = NewDesigner(mdi).Designer
            Dim box As CheckBox = Place(mdi, "CheckBox", 40, 30)
            ' Clicking empty surface first clears the selection, so selecting the box has to come
            ' from the messages below.
            MouseDownAt(designer, 300, 10)
            ' While a menu is open, Mono sends the button-down straight to the control under the
            ' mouse; the button-up comes through the message loop.
            Dim xplat As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI")
            Dim msg As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.Msg")
            Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Static
            Dim types As Type() = {GetType(IntPtr), msg, GetType(IntPtr), GetType(IntPtr)}
            ' 5 * &H10001 puts 5 in both the low and high 16-bit words of the message's lParam,
            ' which is the client point (5, 5).
            Dim point As New IntPtr(5 * &H10001)
            ' SendMessage delivers the left button-down at once with wParam 1 (left button held).
            ' PostMessage only queues the button-up, and the Idle pass below pumps it through the
            ' message loop.
            xplat.GetMethod("SendMessage", flags, Nothing, types, Nothing).Invoke(Nothing, New Object() {box.Handle, [Enum].ToObject(msg, &H201), New IntPtr(1), point})
            xplat.GetMethod("PostMessage", flags, Nothing, types, Nothing).Invoke(Nothing, New Object() {box.Handle, [Enum].ToObject(msg, &H202), IntPtr.Zero, point})
            Idle()
            ' The click has to select the box without toggling it, and the button-up has to end
            ' the capture the button-down began.
            Assert.Same(box, designer.PrimarySelection)
            Assert.False(box.Checked)
            Assert.False(box.Capture)
        End Using
    End Sub

    <Fact>
    Public Sub SaveAsSaveAndChangesFollowTheCaption()
        Using mdi As frmMDI = StartMdi()
            Dim frm As frmDesigner = NewDesigner(mdi)
            Dim button As Button = Place(mdi, "Button", 40, 30)
            ' A placement marks the untitled window as changed, which shows as the trailing " * "
            ' in the caption.
            Assert.Equal("Form Designer - <untitled 1> * ", frm.Text)
            Dim path As String = TempFile()
            mdi.m_dlgSaveFile.FileName = path
            ' Save on an untitled window asks for a name.
            Answer(DialogResult.OK, Sub() mdi.mnuFileSave.PerformClick())
            ' After the first save the caption shows the file name and loses the change mark.
            Assert.Equal("Form Designer - " & System.IO.Path.GetFileName(path), frm.Text)
            Assert.Contains("name=""button1""", File.ReadAllText(path))
            ' A change in the grid marks the window, and Save writes it to the same file.
            TypeDescriptor.GetProperties(button)("Text").SetValue(button, "Hello")
            Assert.EndsWith(" * ", frm.Text)
            ' The idle pass lets the Save item's update handler enable it before the click.
            Idle()
            Assert.True(mdi.mnuFileSave.Enabled)
            ' The window now has a file, so Save writes there with no dialog.
            mdi.mnuFileSave.PerformClick()
            Assert.False(frm.IsDirty)
            Assert.Contains(">Hello<", File.ReadAllText(path))
        End Using
    End Sub

    <Fact>
    Public Sub SaveAllSavesEveryChangedWindowAndOpenReadsALayoutBack()
        Using mdi As frmMDI = StartMdi()
            Dim first As frmDesigner = NewDesigner(mdi)
            Place(mdi, "Button", 40, 30)
            Place(mdi, "ToolTip", 200, 30)
            Dim path As String = TempFile()
            ' first gets a file, and the Text change after it marks it changed again. second stays
            ' untitled, so Save All opens one save dialog, answered with path2.
            first.SaveAs(path)
            TypeDescriptor.GetProperties(first.Designer.Controls(0))("Text").SetValue(first.Designer.Controls(0), "Saved")
            Dim second As frmDesigner = NewDesigner(mdi)
            Place(mdi, "CheckBox", 40, 30)
            Dim path2 As String = TempFile()
            mdi.m_dlgSaveFile.FileName = path2
            Answer(DialogResult.OK, Sub() mdi.mnuFileSaveAll.PerformClick())
            Assert.False(first.IsDirty OrElse second.IsDirty)
            Assert.True(File.Exists(path2))
            mdi.m_dlgOpenFile.FileName = path
            ' Open reads path into a new window, which becomes the active child.
            Answer(DialogResult.OK, Sub() mdi.mnuFileOpen.PerformClick())
            Dim opened As frmDesigner = CType(mdi.ActiveMdiChild, frmDesigner)
            Assert.Equal("Form Designer - " & System.IO.Path.GetFileName(path), opened.Text)
            ' path holds first's layout as Save All wrote it, so it includes "Saved". A freshly
            ' opened layout starts unchanged with nothing to undo.
            Assert.Equal(first.Designer.SaveLayout().OuterXml, opened.Designer.SaveLayout().OuterXml)
            Assert.Equal("Saved", opened.Designer.Controls(0).Text)
            Assert.False(opened.IsDirty OrElse opened.Designer.EnableUndo)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingAChangedWindowAsksToSaveThenExitCloses()
        Using mdi As frmMDI = StartMdi()
            Dim frm As frmDesigner = NewDesigner(mdi)
            Place(mdi, "Button", 40, 30)
            ' Cancel at the save prompt stops the close, so the window stays alive.
            Dim message As String = Answer(DialogResult.Cancel, Sub() mdi.mnuFileClose.PerformClick())
            Assert.Equal("<untitled 1> has been modified, save?", message)
            Assert.False(frm.IsDisposed)
            Dim path As String = TempFile()
            frm.SaveAs(path)
            ' frm has a file now; placing a label changes it again. other, also saved, then
            ' becomes the active window.
            Place(mdi, "Label", 40, 90)
            Dim other As frmDesigner = NewDesigner(mdi)
            other.SaveAs(TempFile())
            ' Yes saves the window being closed, also when another one is active (as on exit).
            Answer(DialogResult.Yes, Sub() frm.Close())
            Assert.True(frm.IsDisposed)
            Assert.Contains("name=""label1""", File.ReadAllText(path))
            Place(mdi, "Button", 40, 30)
            ' The active window is now other, and No closes it without saving.
            Answer(DialogResult.No, Sub() mdi.mnuFileClose.PerformClick())
            Assert.True(other.IsDisposed)
            NewDesigner(mdi)
            Place(mdi, "Button", 40, 30)
            NewDesigner(mdi)
            Place(mdi, "Button", 40, 30)
            ' Cancel at a prompt on exit keeps the program and every window open; no other window is asked.
            Assert.Single(Answers(Sub() mdi.mnuFileExit.PerformClick(), DialogResult.Cancel, DialogResult.No))
            Assert.True(mdi.Visible)
            Assert.Equal(2, mdi.MdiChildren.Length)
            Assert.All(mdi.MdiChildren, Sub(child) Assert.True(CType(child, frmDesigner).IsDirty))
            ' With No to both prompts each window closes unsaved, giving two messages in all, and
            ' the main window closes after them.
            Assert.Equal(2, Answers(Sub() mdi.mnuFileExit.PerformClick(), DialogResult.No, DialogResult.No).Length)
            Assert.True(mdi.IsDisposed OrElse Not mdi.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub RunModeHidesPanelsAndReportsClicksDesignModeBringsThemBack()
        Using mdi As frmMDI = StartMdi()
            Dim designer As FormDesigner = NewDesigner(mdi).Designer
            Dim button As Button = Place(mdi, "Button", 40, 30)
            Dim selectionEvents As Integer = 0
            ' The handler checks that each selection change happens while the surface is still in
            ' Design mode, and counts the changes.
            AddHandler designer.SelectionChanged, Sub(s, e)
                                                      Assert.Equal(ModeOption.Design, designer.Mode)
                                                      selectionEvents += 1
                                                  End Sub
            mdi.mnuModeRun.PerformClick()
            ' Entering Run mode clears the selection once, raising one event before the mode
            ' changes.
            Assert.Equal(1, selectionEvents)
            Assert.Equal(0, designer.SelectionCount)
            Assert.False(mdi.m_toolBoxBg.Visible OrElse mdi.m_PropertyWindowBg.Visible)
            ' In Run mode a mouse-down on the button selects nothing. Its click goes to the
            ' listener, which shows a message box naming the control.
            MouseDownAt(button, 5, 5)
            Assert.Equal(0, designer.SelectionCount)
            Dim message As String = Answer(DialogResult.OK, Sub() Raise(button, "OnClick", EventArgs.Empty))
            Assert.Equal("Click event listener : " & button.ToString(), message)
            mdi.mnuModeDesign.PerformClick()
            Assert.True(mdi.m_toolBoxBg.Visible AndAlso mdi.m_PropertyWindowBg.Visible)
            ' Returning to Design mode shows the panels again and raises no selection event.
            Assert.Equal(1, selectionEvents)
        End Using
    End Sub

    <Fact>
    Public Sub AllowRenamingShowsNameInTheGridAndRefusesADuplicate()
        Using mdi As frmMDI = StartMdi()
            Dim frm As frmDesigner = NewDesigner(mdi)
            Dim button As Button = Place(mdi, "Button", 40, 30)
            Place(mdi, "Label", 40, 90)
            ' Before renaming is allowed, Name is hidden from the grid.
            Assert.False(TypeDescriptor.GetProperties(button)("Name").IsBrowsable)
            ' The idle pass updates the menu before it is clicked.
            Idle()
            mdi.mnuAllowRenaming.PerformClick()
            Assert.True(frm.Designer.AllowRenaming)
            Dim name As PropertyDescriptor = TypeDescriptor.GetProperties(button)("Name")
            Assert.True(name.IsBrowsable)
            name.SetValue(button, "okButton")
            Assert.Equal("okButton", button.Site.Name)
            Assert.Equal("okButton", button.Name)
            ' label1 already names the other control, and an empty name is refused as well. Each
            ' attempt throws and leaves okButton in place.
            Assert.Throws(Of ArgumentException)(Sub() name.SetValue(button, "label1"))
            Assert.Throws(Of ArgumentException)(Sub() name.SetValue(button, ""))
            Assert.Equal("okButton", button.Site.Name)
            Idle()
            mdi.mnuAllowRenaming.PerformClick()
            Assert.False(frm.Designer.AllowRenaming)
        End Using
    End Sub

    <Fact>
    Public Sub TreeAndXmlTabsShowTheCurrentLayout()
        Using mdi As frmMDI = StartMdi()
            Dim frm As frmDesigner = NewDesigner(mdi)
            Place(mdi, "Button", 40, 30)
            Place(mdi, "Timer", 200, 30)
            frm.designerTab.SelectedTab = frm.treePage
            Dim root As TreeNode = frm.xmlTree.Nodes(0)
            ' The tree lists the surface as root, the timer as its first child, and the controls
            ' under a separate Controls node. Each control has its property values as child nodes.
            Assert.Equal("Component: m_FormDesigner", root.Text)
            Assert.Equal("Component: timer1", root.Nodes(0).Text)
            Assert.Equal("Controls", root.Nodes(1).Text)
            Assert.Equal("Component: button1", root.Nodes(1).Nodes(0).Text)
            Assert.Contains("Text = myText", root.Nodes(1).Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            frm.designerTab.SelectedTab = frm.xmlPage
            ' The XML tab shows the same layout as text.
            Assert.Contains("<Property name=""Location"">40, 30</Property>", frm.txtLayoutXml.Text)
        End Using
    End Sub

    <Fact>
    Public Sub NamesAreTheTypeNameWithTheFirstFreeNumber()
        Using mdi As frmMDI = StartMdi()
            Dim designer As FormDesigner = NewDesigner(mdi).Designer
            ' first is button1, so the next button takes 2. A new type starts again at 1, with the
            ' first letter of its name lowered.
            Dim first As IComponent = Place(mdi, "Button", 10, 10)
            Assert.Equal("button2", Place(mdi, "Button", 10, 60).Site.Name)
            Assert.Equal("openFileDialog1", Place(mdi, "OpenFileDialog", 200, 10).Site.Name)
            ' Selects only button1 and lets the menu update before Delete removes it.
            MouseDownAt(CType(first, Control), 1, 1)
            Idle()
            mdi.mnuEditDelete.PerformClick()
            ' The number 1 is free again, so the new button takes it instead of button3.
            Assert.Equal("button1", Place(mdi, "Button", 10, 110).Site.Name)
        End Using
    End Sub
End Class
