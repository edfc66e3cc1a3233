Imports System.Reflection
Imports Fenveza.Win.Designer

''' <summary>
''' Drives the program's own windows as a user does: idle passes, clicks, and answers to the
''' modal windows (message boxes and file dialogs) that a command opens.
''' </summary>
Public Module Ui
    ''' <summary>
    ''' Starts the main window as Main does.
    ''' </summary>
    Public Function StartMdi() As frmMDI
        Dim mdi As New frmMDI()
        mdi.Show()
        Idle()
        Return mdi
    End Function

    ''' <summary>
    ''' An idle pass of the message loop: every command's update handler runs.
    ''' </summary>
    Public Sub Idle()
        Application.DoEvents()
        Application.RaiseIdle(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Raises a protected On... method of a control, as the mouse does.
    ''' </summary>
    Public Sub Raise(target As Object, method As String, e As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {e.GetType()}, Nothing).Invoke(target, New Object() {e})
    End Sub

    Public Sub MouseDownAt(target As Control, x As Integer, y As Integer)
        Raise(target, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    ''' <summary>
    ''' Picks a toolbox entry by name and clicks the surface at x, y.
    ''' </summary>
    Public Function Place(mdi As frmMDI, tool As String, x As Integer, y As Integer) As IComponent
        For Each item As ListViewItem In mdi.m_toolBox.Items
            item.Selected = (item.Text = tool)
        Next
        Raise(mdi.m_toolBox, "OnClick", EventArgs.Empty)
        Dim designer As FormDesigner = CType(mdi.ActiveMdiChild, frmDesigner).Designer
        MouseDownAt(designer, x, y)
        Idle()
        Return designer.PrimarySelection
    End Function

    ''' <summary>
    ''' Runs action and answers the modal window it opens with result; returns the message shown.
    ''' </summary>
    Public Function Answer(result As DialogResult, action As Action) As String
        Dim shown As String() = Answers(action, result)
        Return If(shown.Length > 0, shown(0), Nothing)
    End Function

    ''' <summary>
    ''' Runs action and answers the modal windows it opens, one after another, with results; returns the messages shown.
    ''' </summary>
    Public Function Answers(action As Action, ParamArray results As DialogResult()) As String()
        Dim shown As New System.Collections.Generic.List(Of String)
        Dim answered As Form = Nothing
        Dim timer As New Timer()
        timer.Interval = 50
        AddHandler timer.Tick, Sub()
                                   For Each frm As Form In Application.OpenForms
                                       If frm.Modal AndAlso frm IsNot answered Then
                                           answered = frm
                                           If shown.Count + 1 = results.Length Then timer.Stop()
                                           Dim text As FieldInfo = frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                           shown.Add(If(text Is Nothing, frm.Text, CStr(text.GetValue(frm))))
                                           If text Is Nothing AndAlso frm.AcceptButton IsNot Nothing Then
                                               ' A file dialog takes its name only from its own OK button.
                                               CType(frm.AcceptButton, Button).PerformClick()
                                           Else
                                               frm.DialogResult = results(shown.Count - 1)
                                           End If
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        action()
        timer.Stop()
        timer.Dispose()
        Return shown.ToArray()
    End Function

    Public Function TempFile() As String
        Return System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
    End Function
End Module
