Imports System.Drawing
Imports System.IO
Imports Fenveza.Win.Designer

''' <summary>
''' The VB demo's Edit and Format menus and toolbar buttons on a loaded layout of three buttons:
''' a at (10, 10) 75x23, b at (100, 40) 60x30 and c at (203, 83) 90x20.
''' </summary>
Public Class EditFormatTests
    ''' <summary>
    ''' Builds one Object element for a Button with its Location and Size properties, named by the
    ''' assembly-qualified type name the layout format uses.
    ''' </summary>
    Private Shared Function Button(name As String, x As Integer, y As Integer, w As Integer, h As Integer) As String
        Return "<Object type=""" & GetType(Button).AssemblyQualifiedName & """ name=""" & name & """><Property name=""Location"">" &
            x & ", " & y & "</Property><Property name=""Size"">" & w & ", " & h & "</Property></Object>"
    End Function

    ''' <summary>
    ''' Opens the layout in a new window as File Open does, selects all and makes b the primary.
    ''' </summary>
    Private Shared Function OpenThree(mdi As frmMDI) As FormDesigner
        ' Writes a layout whose root is the designer surface holding a, b and c in its Controls
        ' property, then loads it into a new child window.
        Dim path As String = TempFile()
        File.WriteAllText(path, "<Object type=""" & GetType(FormDesigner).AssemblyQualifiedName & """ name=""m_FormDesigner""><Property name=""Controls"">" &
            Button("a", 10, 10, 75, 23) & Button("b", 100, 40, 60, 30) & Button("c", 203, 83, 90, 20) & "</Property></Object>")
        Dim frm As New frmDesigner()
        frm.MdiParent = mdi
        frm.LoadLayout(path, True)
        Dim designer As FormDesigner = frm.Designer
        ' Select All picks a, b and c. The mouse-down on b then makes it the primary that the
        ' align and size commands measure from.
        mdi.mnuEditSelectAll.PerformClick()
        MouseDownAt(Control(designer, "b"), 1, 1)
        Idle()
        Return designer
    End Function

    Private Shared Function Control(designer As FormDesigner, name As String) As Control
        Return CType(designer.Container.Components(name), Control)
    End Function

    Private Shared Function Bounds(designer As FormDesigner) As String
        ' Rectangle.ToString gives "{X=10,Y=10,Width=75,Height=23}". Stripping the braces leaves
        ' one "X=…,Height=…" entry per button, joined in the order a, b, c.
        Return String.Join(" ", {"a", "b", "c"}.Select(Function(n) Control(designer, n).Bounds.ToString().Replace("{", "").Replace("}", "")))
    End Function

    Private Shared Sub ToolbarClick(mdi As frmMDI, button As ToolBarButton)
        ' Raises the toolbar's protected OnButtonClick with the given button, the path a real
        ' click on that button takes.
        Raise(mdi.m_toolbar, "OnButtonClick", New ToolBarButtonClickEventArgs(button))
    End Sub

    ''' <summary>
    ''' Runs a command, checks the x (or y) of a, b and c, and undoes it.
    ''' </summary>
    Private Shared Sub Check(designer As FormDesigner, command As Action, vertical As Boolean, a As Integer, b As Integer, c As Integer)
        command()
        Dim at As Func(Of String, Integer) = Function(n) If(vertical, Control(designer, n).Top, Control(designer, n).Left)
        Assert.Equal({a, b, c}, {at("a"), at("b"), at("c")})
        ' Undo puts the three buttons back. The selection and b as primary are then restored, so
        ' each Check starts from the same state.
        designer.Undo()
        designer.SelectAllComponents()
        MouseDownAt(Control(designer, "b"), 1, 1)
    End Sub

    <Fact>
    Public Sub EditCommandsAreEnabledOnlyWhenTheyCanAct()
        Using mdi As frmMDI = StartMdi()
            Dim designer As FormDesigner = OpenThree(mdi)
            ' Text that is not a layout on the clipboard keeps Paste disabled.
            Clipboard.SetText("not a layout")
            ' An empty-surface click leaves nothing selected, and a freshly loaded layout has no
            ' undo or redo history.
            MouseDownAt(designer, 300, 5)
            Idle()
            Assert.False(mdi.mnuEditCut.Enabled OrElse mdi.mnuEditCopy.Enabled OrElse mdi.mnuEditDelete.Enabled OrElse mdi.mnuEditPaste.Enabled)
            Assert.False(mdi.mnuEditUndo.Enabled OrElse mdi.mnuEditRedo.Enabled)
            Assert.True(mdi.mnuEditSelectAll.Enabled AndAlso mdi.mnuEditTabOrder.Enabled)
            MouseDownAt(Control(designer, "a"), 1, 1)
            Idle()
            Assert.True(mdi.mnuEditCut.Enabled AndAlso mdi.mnuEditCopy.Enabled AndAlso mdi.mnuEditDelete.Enabled)
            ' Paste with no layout on the clipboard shows a message instead of changing the
            ' surface.
            Assert.Equal("The clipboard holds no layout to paste.", Answer(DialogResult.OK, Sub() mdi.mnuEditPaste.PerformClick()))
            ' Copy puts a layout on the clipboard, which enables Paste at the next idle pass.
            mdi.mnuEditCopy.PerformClick()
            Idle()
            Assert.True(mdi.mnuEditPaste.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CutCopyPasteDeleteWithUndoAndRedo()
        Using mdi As frmMDI = StartMdi()
            Dim designer As FormDesigner = OpenThree(mdi)
            Dim before As String = designer.SaveLayout().OuterXml
            MouseDownAt(designer, 300, 5)
            ' Selects only a before copying.
            MouseDownAt(Control(designer, "a"), 1, 1)
            mdi.mnuEditCopy.PerformClick()
            mdi.mnuEditPaste.PerformClick()
            Dim copy As Control = CType(designer.PrimarySelection, Control)
            Assert.Equal("button1", copy.Name)
            ' The copy is named button1, the first free button number, and sits 8 pixels right of
            ' and below a at (10, 10).
            Assert.Equal(New Point(18, 18), copy.Location)
            Assert.Equal(4, designer.Controls.Count)
            ToolbarClick(mdi, mdi.tbCut)
            Assert.Equal(3, designer.Controls.Count)
            ToolbarClick(mdi, mdi.tbPaste)
            Assert.Equal("button1", designer.PrimarySelection.Site.Name)
            mdi.mnuEditDelete.PerformClick()
            Assert.Null(designer.Container.Components("button1"))
            Dim after As String = designer.SaveLayout().OuterXml
            ' Paste, Cut, Paste and Delete make four undo steps. Undoing all four restores the
            ' loaded layout and leaves nothing to undo.
            For i As Integer = 1 To 4
                mdi.mnuEditUndo.PerformClick()
            Next
            Assert.Equal(before, designer.SaveLayout().OuterXml)
            Assert.False(designer.EnableUndo)
            For i As Integer = 1 To 4
                mdi.mnuEditRedo.PerformClick()
            Next
            Assert.Equal(after, designer.SaveLayout().OuterXml)
            Assert.True(designer.Dirty)
        End Using
    End Sub

    <Fact>
    Public Sub TabOrderFollowsReadingOrder()
        Using mdi As frmMDI = StartMdi()
            Dim designer As FormDesigner = OpenThree(mdi)
            ' Moving c to (0, 10) puts it on a's row but left of it, so the reading order is c, a,
            ' b.
            Control(designer, "c").Location = New Point(0, 10)
            mdi.mnuEditTabOrder.PerformClick()
            Assert.Equal({1, 2, 0}, {Control(designer, "a").TabIndex, Control(designer, "b").TabIndex, Control(designer, "c").TabIndex})
        End Using
    End Sub

    <Fact>
    Public Sub AlignLinesUpOnThePrimaryOneUndoStepEach()
        Using mdi As frmMDI = StartMdi()
            Dim designer As FormDesigner = OpenThree(mdi)
            Dim changes As Integer = 0
            AddHandler designer.ComponentChanged, Sub(s, e) changes += 1
            ' b is primary at x 100, so Align Left moves a and c there.
            Check(designer, Sub()
                                mdi.mnuAlignLeft.PerformClick()
                                ' a and c moved: one change each, in one undo step.
                                Assert.Equal(2, changes)
                            End Sub, False, 100, 100, 100)
            ' Check's undo reverted the only step, so nothing is left to undo.
            Assert.False(designer.EnableUndo)
            ' b's right edge is 160, so a goes to 160 − 75 = 85 and c to 160 − 90 = 70.
            Check(designer, Sub() ToolbarClick(mdi, mdi.tbAlignRight), False, 85, 100, 70)
            ' Centred on b: a's x is 100 + (60 − 75) \ 2 = 93 and c's is 100 + (60 − 90) \ 2 = 85.
            Check(designer, Sub() mdi.mnuAlignVertCenters.PerformClick(), False, 93, 100, 85)
            Check(designer, Sub() ToolbarClick(mdi, mdi.tbAlignTop), True, 40, 40, 40)
            ' b's bottom is 70, so a's top is 70 − 23 = 47 and c's is 70 − 20 = 50.
            Check(designer, Sub() mdi.mnuAlignBottom.PerformClick(), True, 47, 40, 50)
            ' Centred on b: a's y is 40 + (30 − 23) \ 2 = 43 and c's is 40 + (30 − 20) \ 2 = 45.
            Check(designer, Sub() ToolbarClick(mdi, mdi.tbAlignHCenter), True, 43, 40, 45)
            ' Each x goes to the nearest multiple of 8, a half going up: 10 to 8, 100 to 104 and
            ' 203 to 200.
            Check(designer, Sub() mdi.mnuAlignToGrid.PerformClick(), False, 8, 104, 200)
            ' The group spans x 10 to 293 (c's right edge), 283 wide. Centering keeps b and c at
            ' 90 and 193 from a.
            Dim left As Integer = (designer.ClientSize.Width - 283) \ 2
            Check(designer, Sub() mdi.mnuCenterHorz.PerformClick(), False, left, left + 90, left + 193)
            ' The group spans y 10 to 103 (c's bottom), 93 high, with b and c 30 and 73 below a.
            Dim top As Integer = (designer.ClientSize.Height - 93) \ 2
            Check(designer, Sub() mdi.mnuCenterVert.PerformClick(), True, top, top + 30, top + 73)
        End Using
    End Sub

    <Fact>
    Public Sub SameSizeTakesThePrimarySizeAndGridRounds()
        Using mdi As frmMDI = StartMdi()
            Dim designer As FormDesigner = OpenThree(mdi)
            ' b is primary, so all widths become 60 and the heights are kept.
            ToolbarClick(mdi, mdi.tbSizeWidth)
            Assert.Equal("X=10,Y=10,Width=60,Height=23 X=100,Y=40,Width=60,Height=30 X=203,Y=83,Width=60,Height=20", Bounds(designer))
            mdi.mnuEqSizeHeight.PerformClick()
            ToolbarClick(mdi, mdi.tbSizeBoth)
            Assert.Equal("X=10,Y=10,Width=60,Height=30 X=100,Y=40,Width=60,Height=30 X=203,Y=83,Width=60,Height=30", Bounds(designer))
            ' Three undos remove Both, Height and Width, restoring the loaded sizes.
            designer.Undo()
            designer.Undo()
            designer.Undo()
            designer.SelectAllComponents()
            mdi.mnuEqSizeToGrid.PerformClick()
            ' Each width and height goes to the nearest multiple of 8, a half going up: 75 to 72,
            ' 60 to 64, 90 to 88, 23 to 24, 30 to 32 and 20 to 24.
            Assert.Equal("X=10,Y=10,Width=72,Height=24 X=100,Y=40,Width=64,Height=32 X=203,Y=83,Width=88,Height=24", Bounds(designer))
        End Using
    End Sub

    <Fact>
    Public Sub SpacingMovesAllButTheFirstAndMakeEqualKeepsTheLast()
        Using mdi As frmMDI = StartMdi()
            Dim designer As FormDesigner = OpenThree(mdi)
            ' Concatenate closes each gap: b starts at a's right edge 85 and c at b's right edge
            ' 145. Increase and Decrease move each following button by one more step of 8 (b by 8,
            ' c by 16).
            Check(designer, Sub() mdi.mnuHorzSpaceConcatenate.PerformClick(), False, 10, 85, 145)
            Check(designer, Sub() mdi.mnuHorzSpaceIncrease.PerformClick(), False, 10, 108, 219)
            Check(designer, Sub() mdi.mnuHorzSpaceDecrease.PerformClick(), False, 10, 92, 187)
            ' Make Equal keeps a and c in place and splits the 58 free pixels between 10 and 293
            ' into two gaps of 29, putting b at 85 + 29 = 114.
            Check(designer, Sub() mdi.mnuHorzSpaceMakeEqual.PerformClick(), False, 10, 114, 203)
            ' Vertically, b goes to a's bottom 33 and c to b's new bottom 63.
            Check(designer, Sub() mdi.mnuVertSpaceConcatenate.PerformClick(), True, 10, 33, 63)
            Check(designer, Sub() mdi.mnuVertSpaceIncrease.PerformClick(), True, 10, 48, 99)
            ' b's gap of 7 cannot shrink by a whole step, so it stops at 0.
            Check(designer, Sub() mdi.mnuVertSpaceDecrease.PerformClick(), True, 10, 33, 68)
            ' 20 free pixels between 10 and 103 give two gaps of 10, putting b at 43 and c at 83.
            Check(designer, Sub() mdi.mnuVertSpaceMakeEqual.PerformClick(), True, 10, 43, 83)
        End Using
    End Sub

    <Fact>
    Public Sub OrderBringsToFrontAndSendsToBack()
        Using mdi As frmMDI = StartMdi()
            Dim designer As FormDesigner = OpenThree(mdi)
            MouseDownAt(Control(designer, "c"), 1, 1)
            ToolbarClick(mdi, mdi.tbBringFront)
            ' Controls(0) is the front of the z-order and the last index is the back, so c moves
            ' to index 0 and then to index 2.
            Assert.Same(Control(designer, "c"), designer.Controls(0))
            mdi.mnuOrderSendToBack.PerformClick()
            Assert.Same(Control(designer, "c"), designer.Controls(2))
            ' Undo reverts only Send to Back, leaving c in front.
            designer.Undo()
            Assert.Equal("c", designer.Controls(0).Name)
        End Using
    End Sub
End Class
