' Runs as the application's MDI frame: it hosts designer child windows and keeps a table of UI
' commands, each binding a menu item and, optionally, a toolbar button to an execute handler and
' an optional update handler. On every Application.Idle the frame walks that table and calls
' ProcessUpdates on each command, while the update handlers recompute Enabled and Checked from the
' active child's designer state. Execute handlers mostly forward to the active child's
' FormDesigner through ActiveFormDesigner, which yields Nothing when no child is active. A toolbox
' list is filled from a fixed array of control types, and its selection is pushed to a designer as
' the current tool type when a form is created or the toolbox is clicked.
Imports System.ComponentModel
Imports Fenveza.Win.Designer

''' <summary>
''' MDI frame that hosts the form designer windows.
''' </summary>
Public Class frmMDI

	' Private/public data members
	Private m_uiCommands As Hashtable			' Holds UICommands, stored by name
	''' <summary>
	''' Passed to NewForm and then incremented, so the first new form gets 1, the second 2, and so
	''' on; opened files do not consume a number.
	''' </summary>
	Private m_newFormCounter As Short = 1 ' Counter used to number forms as they're opened
	''' <summary>
	''' Create a MDI frame and initializes the components
	''' </summary>
	Public Sub New()
		' InitializeComponent must run before the other two calls, because the command table reads
		' the menu items and m_toolbar.Buttons and the toolbox fill uses m_toolBox and
		' m_toolboxIcons, all of which InitializeComponent creates.
		MyBase.New()

		'
		' Required for Windows Form Designer support
		'
		InitializeComponent()

		' Create the UICommands
		'
		InitializeUICommandManager()

		' Populate the Toolbox
		'
		PopupateToolbox()
	End Sub

	''' <summary>
	''' The main entry point for the application.
	''' </summary>
	<STAThread()> _
	Public Shared Sub Main()
		' STAThread puts the UI thread in a single-threaded apartment, which the common dialogs
		' and clipboard operations used here need; Application.Run pumps messages until the frame
		' closes.
		Application.Run(New frmMDI())
	End Sub

	#Region "UICommand stuff"
	Private Sub InitializeUICommandManager()
		' Rebuilt from empty, so calling this method a second time would not hit duplicate-key
		' errors, but it would add a second Idle handler.
		m_uiCommands = New Hashtable()

		' File new, open, close, save, save as command
		Dim cmd As UICommand = New UICommand("FILE_NEW", mnuFileNew, m_toolbar.Buttons(0), AddressOf OnFileNew, Nothing)
		' Commands passing Nothing for the button have no toolbar button, and those passing
		' Nothing for the last argument, such as new, open and exit, are given no update handler.
		' Used button indexes skip 4, 9, 13, 17, 21 and 24, which no command takes, and inserting
		' a toolbar button shifts every later index used below.
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FILE_OPEN", mnuFileOpen, m_toolbar.Buttons(1), AddressOf OnFileOpen, Nothing)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FILE_CLOSE", mnuFileClose, Nothing, AddressOf OnFileClose, AddressOf OnUpdateFileClose)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FILE_SAVE", mnuFileSave, m_toolbar.Buttons(2), AddressOf OnFileSave, AddressOf OnUpdateFileSave)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FILE_SAVEAS", mnuFileSaveAs, Nothing, AddressOf OnFileSaveAs, AddressOf OnUpdateFileSaveAs)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FILE_SAVEALL", mnuFileSaveAll, m_toolbar.Buttons(3), AddressOf OnFileSaveAll, AddressOf OnUpdateFileSaveAll)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FILE_EXIT", mnuFileExit, Nothing, AddressOf OnFileExit, Nothing)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		'
		' Edit menu commands
		'
		cmd = New UICommand("EDIT_CUT", mnuEditCut, m_toolbar.Buttons(5), AddressOf OnEditCut, AddressOf OnUpdateEditCut)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("EDIT_COPY", mnuEditCopy, m_toolbar.Buttons(6), AddressOf OnEditCopy, AddressOf OnUpdateEditCopy)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("EDIT_PASTE", mnuEditPaste, m_toolbar.Buttons(7), AddressOf OnEditPaste, AddressOf OnUpdateEditPaste)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("EDIT_DELETE", mnuEditDelete, Nothing, AddressOf OnEditDelete, AddressOf OnUpdateEditDelete)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("EDIT_TABORDER", mnuEditTabOrder, Nothing, AddressOf OnEditTabOrder, AddressOf OnUpdateEditTabOrder)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("EDIT_SELECTALL", mnuEditSelectAll, m_toolbar.Buttons(8), AddressOf OnEditSelectAll, AddressOf OnUpdateEditSelectAll)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("EDIT_UNDO", mnuEditUndo, Nothing, AddressOf OnEditUndo, AddressOf OnUpdateEditUndo)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("EDIT_REDO", mnuEditRedo, Nothing, AddressOf OnEditRedo, AddressOf OnUpdateEditRedo)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		'
		' View menu commands
		'
		cmd = New UICommand("VIEW_STATUSBAR", mnuViewStatubar, Nothing, AddressOf OnViewStatusbar, AddressOf OnUpdateViewStatusbar)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("VIEW_TOOLBAR", mnuViewToolbar, Nothing, AddressOf OnViewToolbar, AddressOf OnUpdateViewToolbar)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("VIEW_PROPWINDOW", mnuViewPropertiesWindow, Nothing, AddressOf OnViewPropertiesWindow, AddressOf OnUpdateViewPropertiesWindow)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("VIEW_TOOLBOX", mnuViewToolbox, Nothing, AddressOf OnViewToolbox, AddressOf OnUpdateViewToolbox)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		'
		' Format menu commands
		'
		cmd = New UICommand("FORMAT_HSPACE_CONCATENATE", mnuHorzSpaceConcatenate, Nothing, AddressOf OnHorzSpaceConcatenate, AddressOf OnUpdateSpaceConcatenate)
		' Horizontal and vertical variants of the same spacing action share one update handler,
		' e.g. OnUpdateSpaceConcatenate serves both HSPACE and VSPACE concatenate, so the enabling
		' rule for a pair lives in one place.
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_HSPACE_INCREASE", mnuHorzSpaceIncrease, Nothing, AddressOf OnHorzSpaceIncrease, AddressOf OnUpdateSpaceIncrease)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_HSPACE_DECREASE", mnuHorzSpaceDecrease, Nothing, AddressOf OnHorzSpaceDecrease, AddressOf OnUpdateSpaceDecrease)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_HSPACE_MAKE_EQUAL", mnuHorzSpaceMakeEqual, Nothing, AddressOf OnHorzSpaceMakeEqual, AddressOf OnUpdateSpaceMakeEqual)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_VSPACE_CONCATENATE", mnuVertSpaceConcatenate, Nothing, AddressOf OnVertSpaceConcatenate, AddressOf OnUpdateSpaceConcatenate)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_VSPACE_INCREASE", mnuVertSpaceIncrease, Nothing, AddressOf OnVertSpaceIncrease, AddressOf OnUpdateSpaceIncrease)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_VSPACE_DECREASE", mnuVertSpaceDecrease, Nothing, AddressOf OnVertSpaceDecrease, AddressOf OnUpdateSpaceDecrease)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_VSPACE_MAKE_EQUAL", mnuVertSpaceMakeEqual, Nothing, AddressOf OnVertSpaceMakeEqual, AddressOf OnUpdateSpaceMakeEqual)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_EQSIZE_WIDTH", mnuEqSizeWidth, m_toolbar.Buttons(18), AddressOf OnEqSizeWidth, AddressOf OnUpdateEqSize)
		' Width, both and height map to buttons 18, 19 and 20 in that order; the grid variant has
		' no toolbar button.
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_EQSIZE_BOTH", mnuEqSizeBoth, m_toolbar.Buttons(19), AddressOf OnEqSizeBoth, AddressOf OnUpdateEqSize)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_EQSIZE_HEIGHT", mnuEqSizeHeight, m_toolbar.Buttons(20), AddressOf OnEqSizeHeight, AddressOf OnUpdateEqSize)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_EQSIZE_GRID", mnuEqSizeToGrid, Nothing, AddressOf OnEqSizeToGrid, AddressOf OnUpdateEqSizeToGrid)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_ALIGN_LEFT", mnuAlignLeft, m_toolbar.Buttons(10), AddressOf OnAlignLeft, AddressOf OnUpdateAlignRelative)
		' Left, vertical centers and right take buttons 10 to 12, top, horizontal centers and
		' bottom take 14 to 16, and all six share the two-component rule in OnUpdateAlignRelative.
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_ALIGN_VCENTER", mnuAlignVertCenters, m_toolbar.Buttons(11), AddressOf OnAlignVertCenters, AddressOf OnUpdateAlignRelative)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_ALIGN_RIGNT", mnuAlignRight, m_toolbar.Buttons(12), AddressOf OnAlignRight, AddressOf OnUpdateAlignRelative)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_ALIGN_TOP", mnuAlignTop, m_toolbar.Buttons(14), AddressOf OnAlignTop, AddressOf OnUpdateAlignRelative)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_ALIGN_HCENTER", mnuAlignHorzCenters, m_toolbar.Buttons(15), AddressOf OnAlignHorzCenters, AddressOf OnUpdateAlignRelative)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_ALIGN_BOTTOM", mnuAlignBottom, m_toolbar.Buttons(16), AddressOf OnAlignBottom, AddressOf OnUpdateAlignRelative)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_ALIGN_TOGRID", mnuAlignToGrid, Nothing, AddressOf OnAlignToGrid, AddressOf OnUpdateAlignAbsolute)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_ALIGN_CENTER_HORZ", mnuCenterHorz, Nothing, AddressOf OnCenterHorz, AddressOf OnUpdateAlignAbsolute)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_ALIGN_CENTER_VERT", mnuCenterVert, Nothing, AddressOf OnCenterVert, AddressOf OnUpdateAlignAbsolute)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_BRING_FRONT", mnuOrderBringToFront, m_toolbar.Buttons(22), AddressOf OnOrderBringToFront, AddressOf OnUpdateOrder)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("FORMAT_SEND_BACK", mnuOrderSendToBack, m_toolbar.Buttons(23), AddressOf OnOrderSendToBack, AddressOf OnUpdateOrder)
		m_uiCommands.Add(cmd.CommandKey, cmd)

		cmd = New UICommand("MODE_RUN", mnuModeRun, m_toolbar.Buttons(25), AddressOf OnModeRun, AddressOf OnUpdateModeRun)
		' Run and design take the adjacent buttons 25 and 26 and are kept mutually exclusive only
		' through their update handlers, which check the one matching the active designer's Mode.
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("MODE_DESIGN", mnuModeDesign, m_toolbar.Buttons(26), AddressOf OnModeDesign, AddressOf OnUpdateModeDesign)
		m_uiCommands.Add(cmd.CommandKey, cmd)
		cmd = New UICommand("ALLOW_RENAMING", mnuAllowRenaming, Nothing, AddressOf OnAllowRenaming, AddressOf OnUpdateAllowRenaming)
		m_uiCommands.Add(cmd.CommandKey, cmd)

		' Idle is raised whenever the message queue empties, so every update handler runs very
		' often and has to stay cheap.
		AddHandler Application.Idle, AddressOf OnIdle
	End Sub

	#Region "Command handlers"
	Private Sub OnFileNew(ByVal cmd As UICommand)
		' Create a new form
		'
		Dim frm As frmDesigner = New frmDesigner()
		' MdiParent is set before NewForm so the child already belongs to the frame when it is
		' initialised.
		frm.MdiParent = Me
		frm.NewForm(m_newFormCounter)
		m_newFormCounter += 1
		' The toolbox's current selection is applied to the new designer immediately, so a form
		' created while a control type is selected starts with that tool.
		UpdateCurrentTool(frm.Designer)
	End Sub

	Private Sub OnFileOpen(ByVal cmd As UICommand)
		' Open an existing form from disk
		'
		m_dlgOpenFile.Filter = "Layout Files (*.xml)|*.xml|All files (*.*)|*.*"
		' FilterIndex is one-based, so 1 selects the first pair in the filter string, the XML
		' layout files.
		m_dlgOpenFile.FilterIndex = 1

		Dim dres As DialogResult = m_dlgOpenFile.ShowDialog(Me)
		If (dres = DialogResult.OK) Then
			Dim filename As String = m_dlgOpenFile.FileName
			Dim frm As frmDesigner = New frmDesigner()
			frm.MdiParent = Me
			' A new child is created only after the dialog returns OK; a cancelled dialog leaves
			' the frame unchanged.
			frm.LoadLayout(filename, True)
		End If

	End Sub

	Private Sub OnFileClose(ByVal cmd As UICommand)
		' Close designer window
		If (Not (Me.ActiveMdiChild) Is Nothing) Then
			' Only the active child is closed; with no active child the command does nothing, and
			' its update handler keeps it disabled in that case.
			Dim frm As frmDesigner = CType(Me.ActiveMdiChild, frmDesigner)
			frm.Close()
		End If
	End Sub


	''' <summary>
	''' Returns True when the form is clean or the user answers No, False on Cancel, and after a Yes
	''' it returns whether the save actually cleared the dirty flag. For example, an unnamed form
	''' answered Yes goes to the save dialog; cancelling it makes GetSaveAsFilename return Nothing,
	''' no save happens, IsDirty stays True, and this returns False.
	''' </summary>
	Public Function CanCloseForm(ByVal frm As frmDesigner) As Boolean
		If (frm.IsDirty) Then
			Dim dres As DialogResult = MessageBox.Show(Me, frm.FileTitle + " has been modified, save?", "Form Designer", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
			If (dres = DialogResult.Cancel) Then
				Return False
			ElseIf (dres = DialogResult.Yes) Then
				' Save works on the active window, so the window being closed is activated first.
				frm.Activate()
				OnFileSave(Nothing)
				' Re-checking IsDirty catches any path where the save did not happen, such as a
				' cancelled save dialog, so unsaved changes are never discarded silently.
				If (frm.IsDirty) Then
					Return False
				End If
			End If
		End If

		Return True
	End Function


	Private Sub OnUpdateFileClose(ByVal cmd As UICommand)
		' Close needs only an active designer, not unsaved changes.
		cmd.Enabled = (Not (ActiveFormDesigner) Is Nothing)
	End Sub

	Private Sub OnFileSave(ByVal cmd As UICommand)
		' Save current document
		'
		Dim frm As frmDesigner = CType(Me.ActiveMdiChild, frmDesigner)
		' A form with no Filename has never been saved, so it goes through Save As to get one.
		' With no active child the call also lands in OnFileSaveAs, which then finds no form and
		' does nothing.
		If (Not (frm) Is Nothing AndAlso Not (frm.Filename) Is Nothing) Then
			frm.Save()
		Else
			OnFileSaveAs(cmd)
		End If
	End Sub

	Private Sub OnUpdateFileSave(ByVal cmd As UICommand)
		Dim frm As frmDesigner = CType(Me.ActiveMdiChild, frmDesigner)
		If (Not (frm) Is Nothing) Then
			' Save is offered only for an active form with unsaved changes; Save As below is
			' offered for any active form.
			cmd.Enabled = frm.IsDirty
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnFileSaveAs(ByVal cmd As UICommand)
		' Save current form to different name
		'
		Dim frm As frmDesigner = CType(Me.ActiveMdiChild, frmDesigner)
		If (Not (frm) Is Nothing) Then
			Dim filename As String = GetSaveAsFilename()
			If (Not (filename) Is Nothing) Then
				' GetSaveAsFilename returns Nothing on cancel, which leaves the form and its
				' Filename untouched.
				frm.SaveAs(filename)
			End If
		End If
	End Sub

	Private Sub OnUpdateFileSaveAs(ByVal cmd As UICommand)
		Dim frm As frmDesigner = CType(Me.ActiveMdiChild, frmDesigner)
		If (Not (frm) Is Nothing) Then
			' Enabled for any active form, clean or dirty, so a saved layout can be copied to a
			' new name.
			cmd.Enabled = True
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnFileSaveAll(ByVal cmd As UICommand)
		' Save all open forms
		'
		Dim frm As Form
		' Walks every MDI child rather than just the active one; Save and SaveAs are called on
		' each form directly, so no window is activated along the way.
		For Each frm In Me.MdiChildren
			Dim fdsg As frmDesigner = CType(frm, frmDesigner)
			If (Not (fdsg) Is Nothing) Then
				If (fdsg.IsDirty) Then
					If (Not (fdsg.Filename) Is Nothing) Then
						fdsg.Save()
					Else
						' Each unnamed dirty form gets its own save dialog; cancelling one skips
						' that form and the loop carries on with the rest.
						Dim filename As String = GetSaveAsFilename()
						If (Not (filename) Is Nothing) Then
							fdsg.SaveAs(filename)
						End If
					End If
				End If
			End If
		Next
	End Sub

	Private Sub OnUpdateFileSaveAll(ByVal cmd As UICommand)
		' Save all open forms is enabled if at least one is changed
		'
		Dim enable As Boolean = False
		Dim frm As Form
		' Scans every child without stopping early; one dirty form is enough to enable Save All.
		For Each frm In Me.MdiChildren
			Dim fdsg As frmDesigner = CType(frm, frmDesigner)
			If (Not (fdsg) Is Nothing) Then
				If (fdsg.IsDirty) Then
					enable = True
				End If
			End If
		Next
		cmd.Enabled = enable
	End Sub
	Private Sub OnFileExit(ByVal cmd As UICommand)
		Me.Close()
	End Sub

	Private Sub OnEditCut(ByVal cmd As UICommand)
		' Expects an active designer window; the paired update handler keeps this command disabled
		' otherwise, and the same holds for the other edit handlers below.
		ActiveFormDesigner.CutSelectedComponentsToClipboard()
	End Sub

	Private Sub OnUpdateEditCut(ByVal cmd As UICommand)
		' The edit commands test the frame's ActiveControl rather than ActiveMdiChild, so they are
		' enabled only while that control is a designer window, and focus on another frame control
		' disables them.
		If (TypeOf Me.ActiveControl Is frmDesigner) Then
			cmd.Enabled = ActiveFormDesigner.EnableCut
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnEditCopy(ByVal cmd As UICommand)
		ActiveFormDesigner.CopySelectedComponentsToClipboard()
	End Sub

	Private Sub OnUpdateEditCopy(ByVal cmd As UICommand)
		If (TypeOf Me.ActiveControl Is frmDesigner) Then
			cmd.Enabled = ActiveFormDesigner.EnableCopy
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnEditPaste(ByVal cmd As UICommand)
		Try
			' Paste alone is guarded: an exception from the designer is shown to the user instead
			' of escaping the menu or toolbar event.
			ActiveFormDesigner.PasteComponentsFromClipboard()
		Catch e As Exception
			MessageBox.Show(Me, e.Message)
		End Try
	End Sub

	Private Sub OnUpdateEditPaste(ByVal cmd As UICommand)
		If (TypeOf Me.ActiveControl Is frmDesigner) Then
			cmd.Enabled = ActiveFormDesigner.EnablePaste
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnEditDelete(ByVal cmd As UICommand)
		ActiveFormDesigner.DeleteSelectedComponents()
	End Sub

	Private Sub OnUpdateEditDelete(ByVal cmd As UICommand)
		If (TypeOf Me.ActiveControl Is frmDesigner) Then
			cmd.Enabled = ActiveFormDesigner.EnableDelete
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnEditTabOrder(ByVal cmd As UICommand)
		ActiveFormDesigner.EditTabOrder()
	End Sub

	Private Sub OnUpdateEditTabOrder(ByVal cmd As UICommand)
		If (TypeOf Me.ActiveControl Is frmDesigner) Then
			cmd.Enabled = ActiveFormDesigner.EnableEditTabOrder
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnEditSelectAll(ByVal cmd As UICommand)
		ActiveFormDesigner.SelectAllComponents()
	End Sub

	Private Sub OnUpdateEditSelectAll(ByVal cmd As UICommand)
		If (TypeOf Me.ActiveControl Is frmDesigner) Then
			cmd.Enabled = ActiveFormDesigner.EnableSelectAll
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnEditUndo(ByVal cmd As UICommand)
		ActiveFormDesigner.Undo()
	End Sub

	Private Sub OnUpdateEditUndo(ByVal cmd As UICommand)
		If (TypeOf Me.ActiveControl Is frmDesigner) Then
			cmd.Enabled = ActiveFormDesigner.EnableUndo
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnEditRedo(ByVal cmd As UICommand)
		ActiveFormDesigner.Redo()
	End Sub

	Private Sub OnUpdateEditRedo(ByVal cmd As UICommand)
		If (TypeOf Me.ActiveControl Is frmDesigner) Then
			cmd.Enabled = ActiveFormDesigner.EnableRedo
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnViewStatusbar(ByVal cmd As UICommand)
		' Toggles visibility; the paired update handler mirrors the result into the menu's check
		' mark on the next idle pass.
		m_statubar.Visible = Not (m_statubar.Visible)
	End Sub

	Private Sub OnUpdateViewStatusbar(ByVal cmd As UICommand)
		cmd.Checked = m_statubar.Visible
	End Sub

	Private Sub OnViewToolbar(ByVal cmd As UICommand)
		m_toolbar.Visible = Not (m_toolbar.Visible)
	End Sub

	Private Sub OnUpdateViewToolbar(ByVal cmd As UICommand)
		cmd.Checked = m_toolbar.Visible
	End Sub

	Private Sub OnViewPropertiesWindow(ByVal cmd As UICommand)
		' Setting the checkbox too keeps it in step with the panel; its CheckedChanged handler
		' would set the same visibility again.
		m_PropertyWindowBg.Visible = True
		m_chkPropertyWindow.Checked = True
	End Sub

	Private Sub OnUpdateViewPropertiesWindow(ByVal cmd As UICommand)
		If (Not (ActiveFormDesigner) Is Nothing) Then
			' With a designer active, the panel can only be reopened in Design mode, since
			' OnModeRun hides it; with no designer it is always available.
			cmd.Enabled = (ActiveFormDesigner.Mode = ModeOption.Design)
		Else
			cmd.Enabled = True
		End If
	End Sub

	Private Sub OnViewToolbox(ByVal cmd As UICommand)
		m_toolBoxBg.Visible = True
		m_chkToolbox.Checked = True
	End Sub

	Private Sub OnUpdateViewToolbox(ByVal cmd As UICommand)
		If (Not (ActiveFormDesigner) Is Nothing) Then
			cmd.Enabled = (ActiveFormDesigner.Mode = ModeOption.Design)
		Else
			cmd.Enabled = True
		End If
	End Sub

	Private Sub OnHorzSpaceConcatenate(ByVal cmd As UICommand)
		' Horizontal handlers pass the plain SpacingCommand values and the vertical ones below
		' pass the Vert variants, all acting on the active designer's selection.
		ActiveFormDesigner.AdjustSelectedComponentsSpacing(SpacingCommand.Concatenate)
	End Sub

	Private Sub OnHorzSpaceIncrease(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsSpacing(SpacingCommand.Increase)
	End Sub

	Private Sub OnHorzSpaceDecrease(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsSpacing(SpacingCommand.Decrease)
	End Sub

	Private Sub OnHorzSpaceMakeEqual(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsSpacing(SpacingCommand.MakeEqual)
	End Sub

	Private Sub OnVertSpaceConcatenate(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsSpacing(SpacingCommand.VertConcatenate)
	End Sub

	Private Sub OnVertSpaceIncrease(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsSpacing(SpacingCommand.VertIncrease)
	End Sub

	Private Sub OnVertSpaceDecrease(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsSpacing(SpacingCommand.VertDecrease)
	End Sub

	Private Sub OnVertSpaceMakeEqual(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsSpacing(SpacingCommand.VertMakeEqual)
	End Sub

	Private Sub OnUpdateSpaceConcatenate(ByVal cmd As UICommand)
		If (Not (ActiveFormDesigner) Is Nothing) Then
			' Spacing relates components to one another, so at least two must be selected; one
			' selected component leaves this disabled.
			cmd.Enabled = (ActiveFormDesigner.SelectionCount > 1)
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnUpdateSpaceIncrease(ByVal cmd As UICommand)
		If (Not (ActiveFormDesigner) Is Nothing) Then
			cmd.Enabled = (ActiveFormDesigner.SelectionCount > 1)
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnUpdateSpaceDecrease(ByVal cmd As UICommand)
		If (Not (ActiveFormDesigner) Is Nothing) Then
			cmd.Enabled = (ActiveFormDesigner.SelectionCount > 1)
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnUpdateSpaceMakeEqual(ByVal cmd As UICommand)
		If (Not (ActiveFormDesigner) Is Nothing) Then
			' Make Equal needs at least three selected components: with two selected it stays
			' disabled, with three it enables.
			cmd.Enabled = (ActiveFormDesigner.SelectionCount > 2)
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnEqSizeBoth(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsSize(SizingCommand.Both)
	End Sub

	Private Sub OnEqSizeWidth(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsSize(SizingCommand.Width)
	End Sub

	Private Sub OnEqSizeHeight(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsSize(SizingCommand.Height)
	End Sub

	Private Sub OnUpdateEqSize(ByVal cmd As UICommand)
		If (Not (ActiveFormDesigner) Is Nothing) Then
			' Width, height and both need at least two selected components.
			cmd.Enabled = (ActiveFormDesigner.SelectionCount > 1)
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnEqSizeToGrid(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsSize(SizingCommand.Grid)
	End Sub

	Private Sub OnUpdateEqSizeToGrid(ByVal cmd As UICommand)
		If (Not (ActiveFormDesigner) Is Nothing) Then
			' Sizing to the grid needs only one selected component.
			cmd.Enabled = (ActiveFormDesigner.SelectionCount > 0)
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnAlignLeft(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsAlignment(AlignCommand.Left)
	End Sub

	Private Sub OnAlignTop(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsAlignment(AlignCommand.Top)
	End Sub

	Private Sub OnAlignRight(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsAlignment(AlignCommand.Right)
	End Sub

	Private Sub OnAlignBottom(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsAlignment(AlignCommand.Bottom)
	End Sub

	Private Sub OnAlignHorzCenters(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsAlignment(AlignCommand.HorzCenters)
	End Sub

	Private Sub OnAlignVertCenters(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsAlignment(AlignCommand.VertCenters)
	End Sub

	Private Sub OnUpdateAlignRelative(ByVal cmd As UICommand)
		If (Not (ActiveFormDesigner) Is Nothing) Then
			' Relative alignment lines components up against each other and needs two or more
			' selected.
			cmd.Enabled = (ActiveFormDesigner.SelectionCount > 1)
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnCenterHorz(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsAlignment(AlignCommand.CenterHorz)
	End Sub

	Private Sub OnCenterVert(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsAlignment(AlignCommand.CenterVert)
	End Sub

	Private Sub OnAlignToGrid(ByVal cmd As UICommand)
		ActiveFormDesigner.AdjustSelectedComponentsAlignment(AlignCommand.Grid)
	End Sub

	Private Sub OnUpdateAlignAbsolute(ByVal cmd As UICommand)
		If (Not (ActiveFormDesigner) Is Nothing) Then
			' Grid and centering alignment need just one selected component.
			cmd.Enabled = (ActiveFormDesigner.SelectionCount > 0)
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnOrderBringToFront(ByVal cmd As UICommand)
		ActiveFormDesigner.BringSelectedComponentsToFront()
	End Sub

	Private Sub OnOrderSendToBack(ByVal cmd As UICommand)
		ActiveFormDesigner.SendSelectedComponentsToBack()
	End Sub

	Private Sub OnUpdateOrder(ByVal cmd As UICommand)
		If (Not (ActiveFormDesigner) Is Nothing) Then
			' Both the designer's Controls count and the selection count are tested: a form
			' holding one control, even selected, leaves z-order commands disabled.
			cmd.Enabled = (ActiveFormDesigner.Controls.Count > 1 AndAlso ActiveFormDesigner.SelectionCount > 0)
		Else
			cmd.Enabled = False
		End If
	End Sub

	Private Sub OnModeDesign(ByVal cmd As UICommand)
		ActiveFormDesigner.Mode = ModeOption.Design
		' Panels come back according to their checkboxes, which OnModeRun left untouched while
		' hiding the panels, so the user's choice survives a run.
		m_toolBoxBg.Visible = m_chkToolbox.Checked
		m_PropertyWindowBg.Visible = m_chkPropertyWindow.Checked
	End Sub

	Private Sub OnUpdateModeDesign(ByVal cmd As UICommand)
		If (Not (ActiveFormDesigner) Is Nothing) Then
			cmd.Enabled = True
			cmd.Checked = (ActiveFormDesigner.Mode = ModeOption.Design)
		Else
			cmd.Enabled = False
			cmd.Checked = False
		End If
	End Sub

	Private Sub OnModeRun(ByVal cmd As UICommand)
		' Only the panels are hidden, not their checkboxes, so OnModeDesign can restore the
		' earlier layout.
		ActiveFormDesigner.Mode = ModeOption.Run
		m_toolBoxBg.Visible = False
		m_PropertyWindowBg.Visible = False
	End Sub

	Private Sub OnUpdateModeRun(ByVal cmd As UICommand)
		If (Not (ActiveFormDesigner) Is Nothing) Then
			cmd.Enabled = True
			cmd.Checked = (ActiveFormDesigner.Mode = ModeOption.Run)
		Else
			cmd.Enabled = False
			cmd.Checked = False
		End If
	End Sub

	Private Sub OnAllowRenaming(ByVal cmd As UICommand)
		' cmd.Checked still holds the value OnUpdateAllowRenaming copied from the designer, so
		' negating it toggles the setting: True becomes False and the next idle pass unchecks the
		' menu.
		ActiveFormDesigner.AllowRenaming = Not (cmd.Checked)
	End Sub

	Private Sub OnUpdateAllowRenaming(ByVal cmd As UICommand)
		If (Not (ActiveFormDesigner) Is Nothing) Then
			cmd.Enabled = True
			cmd.Checked = ActiveFormDesigner.AllowRenaming
		Else
			cmd.Enabled = False
			cmd.Checked = False
		End If
	End Sub
	Private Sub OnUpdateHelpAbout(ByVal cmd As UICommand)
		cmd.Enabled = (Not (ActiveFormDesigner) Is Nothing)
	End Sub
	#End Region
	#End Region

	#Region "Helper functions"
	''' <summary>
	''' Re-reads ActiveMdiChild on each access and returns Nothing when no child is active; CType,
	''' unlike TryCast, throws for a child of another type, so every MDI child here must be a
	''' frmDesigner.
	''' </summary>
	Private ReadOnly Property ActiveFormDesigner As Fenveza.Win.Designer.FormDesigner
		Get
			Dim frm As frmDesigner = CType(Me.ActiveMdiChild, frmDesigner)
			If (Not (frm) Is Nothing) Then
				Return frm.Designer
			Else
				Return Nothing
			End If
		End Get
	End Property

	''' <summary>
	''' Returns Nothing on cancel, which every caller tests before saving.
	''' </summary>
	Public Function GetSaveAsFilename() As String
		m_dlgSaveFile.Filter = "Layout Files (*.xml)|*.xml|All files (*.*)|*.*"
		m_dlgSaveFile.FilterIndex = 1

		Dim dres As DialogResult = m_dlgSaveFile.ShowDialog(Me)
		If (dres = DialogResult.OK) Then
			Return (m_dlgSaveFile.FileName)
		End If

		Return Nothing
	End Function

	Private Sub OnIdle(ByVal sender As Object, ByVal args As EventArgs)
		Dim enmr As IEnumerator = m_uiCommands.GetEnumerator()
		' Hashtable enumeration order is unspecified, so no update handler may depend on another
		' having run earlier in the same pass.
		While enmr.MoveNext()
			Dim cmd As UICommand = CType(CType(enmr.Current, DictionaryEntry).Value, UICommand)
			If (Not (cmd) Is Nothing) Then
				cmd.ProcessUpdates()
			End If
		End While
	End Sub

	Public ReadOnly Property PropertyGrid As System.Windows.Forms.PropertyGrid
		Get
			' One grid serves the whole frame, shared by every designer window.
			Return m_propertyGrid
		End Get
	End Property
	Public Property PropertyGridCaption As String
		Get
			Return m_chkPropertyWindow.Text
		End Get
		Set(ByVal Value As String)
			' The caption is the text of the checkbox that toggles the properties panel.
			m_chkPropertyWindow.Text = Value
		End Set

	End Property

	#End Region

	#Region "Toolbox and Toolbar stuff"
	''' <summary>
	''' The leading Nothing becomes the "Pointer" entry, so toolbox item indexes follow this array
	''' and item 0 is always the pointer. The field initializer runs before the constructor body, so
	''' the array is ready when PopupateToolbox reads it.
	''' </summary>
	Private m_toolTypes() As Type = {Nothing, GetType(Label), GetType(LinkLabel), GetType(Button), GetType(TextBox), GetType(CheckBox), GetType(RadioButton), GetType(GroupBox), GetType(PictureBox), GetType(Panel), GetType(DataGrid), GetType(ListBox), GetType(CheckedListBox), GetType(ComboBox), GetType(ListView), GetType(TreeView), GetType(TabControl), GetType(DateTimePicker), GetType(MonthCalendar), GetType(HScrollBar), GetType(VScrollBar), GetType(Timer), GetType(Splitter), GetType(DomainUpDown), GetType(NumericUpDown), GetType(TrackBar), GetType(ProgressBar), GetType(RichTextBox), GetType(ImageList), GetType(HelpProvider), GetType(ToolTip), GetType(ToolBar), GetType(StatusBar), GetType(UserControl), GetType(NotifyIcon), GetType(OpenFileDialog), GetType(SaveFileDialog), GetType(FontDialog), GetType(ColorDialog), GetType(PrintDialog), GetType(PrintPreviewDialog), GetType(PrintPreviewControl), GetType(ErrorProvider), GetType(System.Drawing.Printing.PrintDocument), GetType(PageSetupDialog)}

	''' <summary>
	''' Creates one ListViewItem per entry of m_toolTypes, in array order, with the Type stored in
	''' Tag for UpdateCurrentTool.
	''' </summary>
	Private Sub PopupateToolbox()
		For Each t As Type In m_toolTypes
			Dim newImage As Bitmap = Nothing
			Dim item As New _
				ListViewItem()
			' Retrieve and size the image
			'
			m_toolBox.SmallImageList = m_toolboxIcons
			' Types without a ToolboxBitmapAttribute keep the item's default image index and get
			' no entry in the image list.
			If (Not (t) Is Nothing) Then
				Dim ta As ToolboxBitmapAttribute = CType(TypeDescriptor.GetAttributes(t)(GetType(ToolboxBitmapAttribute)), ToolboxBitmapAttribute)
				If (Not (ta) Is Nothing) Then
					' GetImage can return Nothing (Mono does for every framework type); a blank
					' image keeps the item's index in step.
					newImage = If(CType(ta.GetImage(t), Bitmap), New Bitmap(16, 16))
					m_toolboxIcons.Images.Add(newImage)
					' The image just added is the last one, so after the third added image this
					' index is 2.
					item.ImageIndex = m_toolboxIcons.Images.Count - 1
				End If
				item.Text = t.Name
				item.Tag = t
			Else
				item.Text = "Pointer"
				item.Tag = Nothing
			End If
			m_toolBox.Items.Add(item)
		Next
	End Sub

	Private Sub UpdateCurrentTool(ByVal designer As Fenveza.Win.Designer.FormDesigner)
		' Uses only the first selected item; an empty selection and the Pointer item both clear
		' the designer's tool type.
		If (m_toolBox.SelectedItems.Count > 0) Then
			Dim item As ListViewItem = m_toolBox.SelectedItems(0)
			If (Not (item.Tag) Is Nothing) Then
				designer.CurrentToolType = CType(item.Tag, Type)
			Else
				designer.CurrentToolType = Nothing
			End If
		Else
			designer.CurrentToolType = Nothing
		End If
	End Sub

	Public Sub ClearToolboxSelection()
		' Item 0 is the Pointer entry, so this selects the pointer; it does not itself push the
		' change to any designer.
		m_toolBox.Items(0).Selected = True
	End Sub
	Private Sub m_chkToolbox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
		Handles m_chkToolbox.CheckedChanged

		' Keeps the toolbox panel in step with its checkbox whenever the checkbox changes,
		' including when OnViewToolbox sets it.
		m_toolBoxBg.Visible = m_chkToolbox.Checked
	End Sub

	Private Sub m_chkPropertyWindow_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
		Handles m_chkPropertyWindow.CheckedChanged

		' Keeps the properties panel in step with its checkbox, as above.
		m_PropertyWindowBg.Visible = m_chkPropertyWindow.Checked
	End Sub

	Private Sub m_toolBox_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_toolBox.Click
		' Only the active designer receives the new tool; other open designers keep the tool they
		' had.
		If (Not (ActiveFormDesigner) Is Nothing) Then
			UpdateCurrentTool(ActiveFormDesigner)
		End If
	End Sub

	Private Sub frmMDI_MdiChildActivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.MdiChildActivate
		Dim frm As frmDesigner = CType(Me.ActiveMdiChild, frmDesigner)
		' With no active child, such as after the last window closes, panel visibility is left as
		' it was.
		If (Not (frm) Is Nothing) Then
			' Panels show only when their checkbox is checked and the newly active child is
			' designing, so switching from a running form to a designing one brings a checked
			' toolbox back.
			m_toolBoxBg.Visible = m_chkToolbox.Checked AndAlso frm.Designing
			m_PropertyWindowBg.Visible = m_chkPropertyWindow.Checked AndAlso frm.Designing
		End If
	End Sub
	#End Region

End Class
