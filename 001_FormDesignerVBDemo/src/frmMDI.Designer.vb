Partial Class frmMDI
	Inherits System.Windows.Forms.Form

	Friend WithEvents menuItem3 As System.Windows.Forms.MenuItem
	Friend WithEvents mnuHorzSpace As System.Windows.Forms.MenuItem
	Friend WithEvents mnuEqSizeWidth As System.Windows.Forms.MenuItem
	Friend WithEvents SEP3 As System.Windows.Forms.ToolBarButton
	Friend WithEvents mnuEqSizeHeight As System.Windows.Forms.MenuItem
	Friend WithEvents m_toolbarIcons As System.Windows.Forms.ImageList
	Friend WithEvents m_statubar As System.Windows.Forms.StatusBar
	Friend WithEvents m_toolbar As System.Windows.Forms.ToolBar
	Friend WithEvents tbNew As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbAlignTop As System.Windows.Forms.ToolBarButton
	Friend WithEvents mnuEditPaste As System.Windows.Forms.MenuItem
	Friend WithEvents m_propWindowSplitter As System.Windows.Forms.Splitter
	Friend WithEvents m_chkPropertyWindow As System.Windows.Forms.CheckBox
	Friend WithEvents m_propertyGrid As System.Windows.Forms.PropertyGrid
	Friend WithEvents m_PropertyWindowBg As System.Windows.Forms.Panel
	Friend WithEvents mnuFormat As System.Windows.Forms.MenuItem
	Friend WithEvents m_toolBoxSplitter As System.Windows.Forms.Splitter
	Friend WithEvents tbModeDesign As System.Windows.Forms.ToolBarButton
	Friend WithEvents mnuEqSizeBoth As System.Windows.Forms.MenuItem
	Friend WithEvents tbCopy As System.Windows.Forms.ToolBarButton
	Friend WithEvents SEP1 As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbPaste As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbSave As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbOpen As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbSaveAll As System.Windows.Forms.ToolBarButton
	Friend WithEvents m_dlgSaveFile As System.Windows.Forms.SaveFileDialog
	Friend WithEvents SEP2 As System.Windows.Forms.ToolBarButton
	Friend WithEvents m_dlgOpenFile As System.Windows.Forms.OpenFileDialog
	Friend WithEvents tbSizeWidth As System.Windows.Forms.ToolBarButton
	Friend WithEvents m_toolboxIcons As System.Windows.Forms.ImageList
	Friend WithEvents tbSendBack As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbBringFront As System.Windows.Forms.ToolBarButton
	Friend WithEvents SEP6 As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbSizeHeight As System.Windows.Forms.ToolBarButton
	Friend WithEvents SEP5 As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbCut As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbModeRun As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbAlignVCenter As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbAlignRight As System.Windows.Forms.ToolBarButton
	Friend WithEvents mnuHelpContents As System.Windows.Forms.MenuItem
	Friend WithEvents mnuHelpAbout As System.Windows.Forms.MenuItem
	Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
	Friend WithEvents mnuWindow As System.Windows.Forms.MenuItem
	Friend WithEvents m_toolBoxBg As System.Windows.Forms.Panel
	Friend WithEvents m_toolBox As System.Windows.Forms.ListView
	Friend WithEvents mnuViewToolbox As System.Windows.Forms.MenuItem
	Friend WithEvents mnuAllowRenaming As System.Windows.Forms.MenuItem
	Friend WithEvents mnuViewPropertiesWindow As System.Windows.Forms.MenuItem
	Friend WithEvents menuItem1 As System.Windows.Forms.MenuItem
	Friend WithEvents mnuViewToolbar As System.Windows.Forms.MenuItem
	Friend WithEvents mnuViewStatubar As System.Windows.Forms.MenuItem
	Friend WithEvents mnuView As System.Windows.Forms.MenuItem
	Friend WithEvents mnuEditSelectAll As System.Windows.Forms.MenuItem
	Friend WithEvents mnuModeRun As System.Windows.Forms.MenuItem
	Friend WithEvents menuItem9 As System.Windows.Forms.MenuItem
	Friend WithEvents mnuHorzSpaceIncrease As System.Windows.Forms.MenuItem
	Friend WithEvents mnuEditTabOrder As System.Windows.Forms.MenuItem
	Friend WithEvents mnuEditDelete As System.Windows.Forms.MenuItem
	Friend WithEvents menuItem5 As System.Windows.Forms.MenuItem
	Friend WithEvents mnuEditCopy As System.Windows.Forms.MenuItem
	Friend WithEvents mnuEditCut As System.Windows.Forms.MenuItem
	Friend WithEvents menuItem6 As System.Windows.Forms.MenuItem
	Friend WithEvents mnuEditRedo As System.Windows.Forms.MenuItem
	Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem
	Friend WithEvents menuItem35 As System.Windows.Forms.MenuItem
	Friend WithEvents mnuModeDesign As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFileSaveAll As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFileSaveAs As System.Windows.Forms.MenuItem
	Friend WithEvents mnuHorzSpaceDecrease As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFileSave As System.Windows.Forms.MenuItem
	Friend WithEvents menuItem32 As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFileClose As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFileOpen As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFileNew As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
	Friend WithEvents m_mainMenu As System.Windows.Forms.MainMenu
	Friend WithEvents tbSelectAll As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbAlignLeft As System.Windows.Forms.ToolBarButton
	Friend WithEvents mnuMode As System.Windows.Forms.MenuItem
	Friend WithEvents mnuEditUndo As System.Windows.Forms.MenuItem
	Friend WithEvents mnuVertSpaceMakeEqual As System.Windows.Forms.MenuItem
	Friend WithEvents mnuVertSpaceDecrease As System.Windows.Forms.MenuItem
	Friend WithEvents mnuHorzSpaceMakeEqual As System.Windows.Forms.MenuItem
	Friend WithEvents mnuVertSpaceIncrease As System.Windows.Forms.MenuItem
	Friend WithEvents mnuVertSpaceConcatenate As System.Windows.Forms.MenuItem
	Friend WithEvents mnuVertSpace As System.Windows.Forms.MenuItem
	Friend WithEvents menuItem27 As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFormatSize As System.Windows.Forms.MenuItem
	Friend WithEvents tbAlignBottom As System.Windows.Forms.ToolBarButton
	Friend WithEvents menuItem7 As System.Windows.Forms.MenuItem
	Friend WithEvents tbAlignHCenter As System.Windows.Forms.ToolBarButton
	Friend WithEvents mnuProcess As System.Windows.Forms.MenuItem
	Friend WithEvents SEP4 As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbSizeBoth As System.Windows.Forms.ToolBarButton
	Friend WithEvents mnuEqSizeToGrid As System.Windows.Forms.MenuItem
	Friend WithEvents m_chkToolbox As System.Windows.Forms.CheckBox
	Friend WithEvents menuItem18 As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFormatAlign As System.Windows.Forms.MenuItem
	Friend WithEvents mnuAlignLeft As System.Windows.Forms.MenuItem
	Friend WithEvents mnuAlignTop As System.Windows.Forms.MenuItem
	Friend WithEvents mnuAlignRight As System.Windows.Forms.MenuItem
	Friend WithEvents mnuAlignBottom As System.Windows.Forms.MenuItem
	Friend WithEvents menuItem41 As System.Windows.Forms.MenuItem
	Friend WithEvents mnuAlignHorzCenters As System.Windows.Forms.MenuItem
	Friend WithEvents mnuOrderSendToBack As System.Windows.Forms.MenuItem
	Friend WithEvents mnuAlignVertCenters As System.Windows.Forms.MenuItem
	Friend WithEvents menuItem47 As System.Windows.Forms.MenuItem
	Friend WithEvents mnuAlignToGrid As System.Windows.Forms.MenuItem
	Friend WithEvents mnuHorzSpaceConcatenate As System.Windows.Forms.MenuItem
	Friend WithEvents mnuCenterInForm As System.Windows.Forms.MenuItem
	Friend WithEvents mnuCenterHorz As System.Windows.Forms.MenuItem
	Friend WithEvents mnuCenterVert As System.Windows.Forms.MenuItem
	Friend WithEvents menuItem50 As System.Windows.Forms.MenuItem
	Friend WithEvents mnuOrder As System.Windows.Forms.MenuItem
	Friend WithEvents mnuOrderBringToFront As System.Windows.Forms.MenuItem

	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' Dispose all the resources used by the form
	''' </summary>
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If (Not (components) Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	#Region "Windows Form Designer generated code"
	''' <summary>
	''' This method is required for Windows Form Designer support.
	''' Do not change the method contents inside the source code editor. The Forms designer might
	''' not be able to load this method if it was changed manually.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMDI))
		Me.mnuEqSizeWidth = New System.Windows.Forms.MenuItem()
		Me.SEP3 = New System.Windows.Forms.ToolBarButton()
		Me.mnuEqSizeHeight = New System.Windows.Forms.MenuItem()
		Me.tbAlignTop = New System.Windows.Forms.ToolBarButton()
		Me.mnuEditPaste = New System.Windows.Forms.MenuItem()
		Me.m_propWindowSplitter = New System.Windows.Forms.Splitter()
		Me.mnuEqSizeBoth = New System.Windows.Forms.MenuItem()
		Me.m_toolBoxBg = New System.Windows.Forms.Panel()
		Me.m_toolBox = New System.Windows.Forms.ListView()
		Me.m_chkToolbox = New System.Windows.Forms.CheckBox()
		Me.mnuEqSizeToGrid = New System.Windows.Forms.MenuItem()
		Me.tbSizeBoth = New System.Windows.Forms.ToolBarButton()
		Me.SEP4 = New System.Windows.Forms.ToolBarButton()
		Me.tbAlignHCenter = New System.Windows.Forms.ToolBarButton()
		Me.menuItem7 = New System.Windows.Forms.MenuItem()
		Me.tbAlignBottom = New System.Windows.Forms.ToolBarButton()
		Me.mnuFormatSize = New System.Windows.Forms.MenuItem()
		Me.menuItem27 = New System.Windows.Forms.MenuItem()
		Me.mnuVertSpace = New System.Windows.Forms.MenuItem()
		Me.mnuVertSpaceConcatenate = New System.Windows.Forms.MenuItem()
		Me.mnuVertSpaceIncrease = New System.Windows.Forms.MenuItem()
		Me.mnuVertSpaceDecrease = New System.Windows.Forms.MenuItem()
		Me.mnuVertSpaceMakeEqual = New System.Windows.Forms.MenuItem()
		Me.mnuEditUndo = New System.Windows.Forms.MenuItem()
		Me.tbAlignLeft = New System.Windows.Forms.ToolBarButton()
		Me.tbSelectAll = New System.Windows.Forms.ToolBarButton()
		Me.m_mainMenu = New System.Windows.Forms.MainMenu()
		Me.mnuFile = New System.Windows.Forms.MenuItem()
		Me.mnuFileNew = New System.Windows.Forms.MenuItem()
		Me.mnuFileOpen = New System.Windows.Forms.MenuItem()
		Me.mnuFileClose = New System.Windows.Forms.MenuItem()
		Me.menuItem32 = New System.Windows.Forms.MenuItem()
		Me.mnuFileSave = New System.Windows.Forms.MenuItem()
		Me.mnuFileSaveAs = New System.Windows.Forms.MenuItem()
		Me.mnuFileSaveAll = New System.Windows.Forms.MenuItem()
		Me.menuItem35 = New System.Windows.Forms.MenuItem()
		Me.mnuFileExit = New System.Windows.Forms.MenuItem()
		Me.mnuEdit = New System.Windows.Forms.MenuItem()
		Me.mnuEditRedo = New System.Windows.Forms.MenuItem()
		Me.menuItem6 = New System.Windows.Forms.MenuItem()
		Me.mnuEditCut = New System.Windows.Forms.MenuItem()
		Me.mnuEditCopy = New System.Windows.Forms.MenuItem()
		Me.menuItem5 = New System.Windows.Forms.MenuItem()
		Me.mnuEditDelete = New System.Windows.Forms.MenuItem()
		Me.mnuEditTabOrder = New System.Windows.Forms.MenuItem()
		Me.menuItem9 = New System.Windows.Forms.MenuItem()
		Me.mnuEditSelectAll = New System.Windows.Forms.MenuItem()
		Me.mnuView = New System.Windows.Forms.MenuItem()
		Me.mnuViewStatubar = New System.Windows.Forms.MenuItem()
		Me.mnuViewToolbar = New System.Windows.Forms.MenuItem()
		Me.menuItem1 = New System.Windows.Forms.MenuItem()
		Me.mnuViewPropertiesWindow = New System.Windows.Forms.MenuItem()
		Me.mnuViewToolbox = New System.Windows.Forms.MenuItem()
		Me.mnuFormat = New System.Windows.Forms.MenuItem()
		Me.mnuHorzSpace = New System.Windows.Forms.MenuItem()
		Me.mnuHorzSpaceConcatenate = New System.Windows.Forms.MenuItem()
		Me.mnuHorzSpaceIncrease = New System.Windows.Forms.MenuItem()
		Me.mnuHorzSpaceDecrease = New System.Windows.Forms.MenuItem()
		Me.mnuHorzSpaceMakeEqual = New System.Windows.Forms.MenuItem()
		Me.menuItem18 = New System.Windows.Forms.MenuItem()
		Me.mnuFormatAlign = New System.Windows.Forms.MenuItem()
		Me.mnuAlignLeft = New System.Windows.Forms.MenuItem()
		Me.mnuAlignTop = New System.Windows.Forms.MenuItem()
		Me.mnuAlignRight = New System.Windows.Forms.MenuItem()
		Me.mnuAlignBottom = New System.Windows.Forms.MenuItem()
		Me.menuItem41 = New System.Windows.Forms.MenuItem()
		Me.mnuAlignHorzCenters = New System.Windows.Forms.MenuItem()
		Me.mnuAlignVertCenters = New System.Windows.Forms.MenuItem()
		Me.menuItem47 = New System.Windows.Forms.MenuItem()
		Me.mnuAlignToGrid = New System.Windows.Forms.MenuItem()
		Me.menuItem3 = New System.Windows.Forms.MenuItem()
		Me.mnuCenterInForm = New System.Windows.Forms.MenuItem()
		Me.mnuCenterHorz = New System.Windows.Forms.MenuItem()
		Me.mnuCenterVert = New System.Windows.Forms.MenuItem()
		Me.menuItem50 = New System.Windows.Forms.MenuItem()
		Me.mnuOrder = New System.Windows.Forms.MenuItem()
		Me.mnuOrderBringToFront = New System.Windows.Forms.MenuItem()
		Me.mnuOrderSendToBack = New System.Windows.Forms.MenuItem()
		Me.mnuProcess = New System.Windows.Forms.MenuItem()
		Me.mnuMode = New System.Windows.Forms.MenuItem()
		Me.mnuModeDesign = New System.Windows.Forms.MenuItem()
		Me.mnuModeRun = New System.Windows.Forms.MenuItem()
		Me.mnuAllowRenaming = New System.Windows.Forms.MenuItem()
		Me.mnuWindow = New System.Windows.Forms.MenuItem()
		Me.mnuHelp = New System.Windows.Forms.MenuItem()
		Me.mnuHelpAbout = New System.Windows.Forms.MenuItem()
		Me.mnuHelpContents = New System.Windows.Forms.MenuItem()
		Me.tbAlignRight = New System.Windows.Forms.ToolBarButton()
		Me.tbAlignVCenter = New System.Windows.Forms.ToolBarButton()
		Me.tbModeRun = New System.Windows.Forms.ToolBarButton()
		Me.tbCut = New System.Windows.Forms.ToolBarButton()
		Me.SEP5 = New System.Windows.Forms.ToolBarButton()
		Me.tbSizeHeight = New System.Windows.Forms.ToolBarButton()
		Me.SEP6 = New System.Windows.Forms.ToolBarButton()
		Me.tbBringFront = New System.Windows.Forms.ToolBarButton()
		Me.tbSendBack = New System.Windows.Forms.ToolBarButton()
		Me.m_toolboxIcons = New System.Windows.Forms.ImageList(components)
		Me.tbSizeWidth = New System.Windows.Forms.ToolBarButton()
		Me.m_dlgOpenFile = New System.Windows.Forms.OpenFileDialog()
		Me.SEP2 = New System.Windows.Forms.ToolBarButton()
		Me.m_dlgSaveFile = New System.Windows.Forms.SaveFileDialog()
		Me.tbSaveAll = New System.Windows.Forms.ToolBarButton()
		Me.tbOpen = New System.Windows.Forms.ToolBarButton()
		Me.tbSave = New System.Windows.Forms.ToolBarButton()
		Me.tbPaste = New System.Windows.Forms.ToolBarButton()
		Me.SEP1 = New System.Windows.Forms.ToolBarButton()
		Me.tbCopy = New System.Windows.Forms.ToolBarButton()
		Me.tbModeDesign = New System.Windows.Forms.ToolBarButton()
		Me.m_toolBoxSplitter = New System.Windows.Forms.Splitter()
		Me.m_PropertyWindowBg = New System.Windows.Forms.Panel()
		Me.m_propertyGrid = New System.Windows.Forms.PropertyGrid()
		Me.m_chkPropertyWindow = New System.Windows.Forms.CheckBox()
		Me.tbNew = New System.Windows.Forms.ToolBarButton()
		Me.m_toolbar = New System.Windows.Forms.ToolBar()
		Me.m_statubar = New System.Windows.Forms.StatusBar()
		Me.m_toolbarIcons = New System.Windows.Forms.ImageList(components)
		Me.m_toolBoxBg.SuspendLayout()
		Me.m_PropertyWindowBg.SuspendLayout()
		Me.SuspendLayout()
		'
		'mnuEqSizeWidth
		'
		Me.mnuEqSizeWidth.Index = 1
		Me.mnuEqSizeWidth.Text = "&Width"
		'
		'SEP3
		'
		Me.SEP3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
		'
		'mnuEqSizeHeight
		'
		Me.mnuEqSizeHeight.Index = 2
		Me.mnuEqSizeHeight.Text = "&Height"
		'
		'tbAlignTop
		'
		Me.tbAlignTop.ImageIndex = 4
		Me.tbAlignTop.Tag = "ALIGN_TOP"
		Me.tbAlignTop.ToolTipText = "Align top"
		'
		'mnuEditPaste
		'
		Me.mnuEditPaste.Index = 5
		Me.mnuEditPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
		Me.mnuEditPaste.Text = "&Paste"
		'
		'm_propWindowSplitter
		'
		Me.m_propWindowSplitter.Dock = System.Windows.Forms.DockStyle.Right
		Me.m_propWindowSplitter.Location = New System.Drawing.Point(579, 23)
		Me.m_propWindowSplitter.Name = "m_propWindowSplitter"
		Me.m_propWindowSplitter.Size = New System.Drawing.Size(5, 463)
		Me.m_propWindowSplitter.TabIndex = 36
		Me.m_propWindowSplitter.TabStop = False
		'
		'mnuEqSizeBoth
		'
		Me.mnuEqSizeBoth.Index = 0
		Me.mnuEqSizeBoth.Text = "&Both"
		'
		'm_toolBoxBg
		'
		Me.m_toolBoxBg.Controls.AddRange(New System.Windows.Forms.Control() {Me.m_toolBox, Me.m_chkToolbox})
		Me.m_toolBoxBg.Dock = System.Windows.Forms.DockStyle.Left
		Me.m_toolBoxBg.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
		Me.m_toolBoxBg.Location = New System.Drawing.Point(5, 23)
		Me.m_toolBoxBg.Name = "m_toolBoxBg"
		Me.m_toolBoxBg.Size = New System.Drawing.Size(136, 463)
		Me.m_toolBoxBg.TabIndex = 37
		'
		'm_toolBox
		'
		Me.m_toolBox.BackColor = System.Drawing.SystemColors.Control
		Me.m_toolBox.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.m_toolBox.Dock = System.Windows.Forms.DockStyle.Fill
		Me.m_toolBox.FullRowSelect = True
		Me.m_toolBox.HideSelection = False
		Me.m_toolBox.Location = New System.Drawing.Point(0, 16)
		Me.m_toolBox.MultiSelect = False
		Me.m_toolBox.Name = "m_toolBox"
		Me.m_toolBox.Size = New System.Drawing.Size(136, 447)
		Me.m_toolBox.TabIndex = 12
		Me.m_toolBox.View = System.Windows.Forms.View.SmallIcon
		'
		'm_chkToolbox
		'
		Me.m_chkToolbox.BackColor = System.Drawing.SystemColors.ActiveCaption
		Me.m_chkToolbox.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.m_chkToolbox.Checked = True
		Me.m_chkToolbox.CheckState = System.Windows.Forms.CheckState.Checked
		Me.m_chkToolbox.Dock = System.Windows.Forms.DockStyle.Top
		Me.m_chkToolbox.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.m_chkToolbox.Name = "m_chkToolbox"
		Me.m_chkToolbox.Size = New System.Drawing.Size(136, 16)
		Me.m_chkToolbox.TabIndex = 0
		Me.m_chkToolbox.Text = "Toolbox"
		Me.m_chkToolbox.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'mnuEqSizeToGrid
		'
		Me.mnuEqSizeToGrid.Index = 4
		Me.mnuEqSizeToGrid.Text = "Size to &Grid"
		'
		'tbSizeBoth
		'
		Me.tbSizeBoth.ImageIndex = 16
		Me.tbSizeBoth.Tag = "SIZE_BOTH"
		Me.tbSizeBoth.ToolTipText = "Make equal size"
		'
		'SEP4
		'
		Me.SEP4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
		'
		'tbAlignHCenter
		'
		Me.tbAlignHCenter.ImageIndex = 1
		Me.tbAlignHCenter.Tag = "ALIGN_HCENTER"
		Me.tbAlignHCenter.ToolTipText = "Align centers horizontally"
		'
		'menuItem7
		'
		Me.menuItem7.Index = 8
		Me.menuItem7.Text = "-"
		'
		'tbAlignBottom
		'
		Me.tbAlignBottom.ImageIndex = 0
		Me.tbAlignBottom.Tag = "ALIGN_BOTTOM"
		Me.tbAlignBottom.ToolTipText = "Align bottom"
		'
		'mnuFormatSize
		'
		Me.mnuFormatSize.Index = 3
		Me.mnuFormatSize.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEqSizeBoth, Me.mnuEqSizeWidth, Me.mnuEqSizeHeight, Me.menuItem27, Me.mnuEqSizeToGrid})
		Me.mnuFormatSize.Text = "Make Same Si&ze"
		'
		'menuItem27
		'
		Me.menuItem27.Index = 3
		Me.menuItem27.Text = "-"
		'
		'mnuVertSpace
		'
		Me.mnuVertSpace.Index = 1
		Me.mnuVertSpace.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuVertSpaceConcatenate, Me.mnuVertSpaceIncrease, Me.mnuVertSpaceDecrease, Me.mnuVertSpaceMakeEqual})
		Me.mnuVertSpace.Text = "&Vertical Spacing"
		'
		'mnuVertSpaceConcatenate
		'
		Me.mnuVertSpaceConcatenate.Index = 0
		Me.mnuVertSpaceConcatenate.Text = "&Concatenate"
		'
		'mnuVertSpaceIncrease
		'
		Me.mnuVertSpaceIncrease.Index = 1
		Me.mnuVertSpaceIncrease.Text = "&Increase"
		'
		'mnuVertSpaceDecrease
		'
		Me.mnuVertSpaceDecrease.Index = 2
		Me.mnuVertSpaceDecrease.Text = "&Decrese"
		'
		'mnuVertSpaceMakeEqual
		'
		Me.mnuVertSpaceMakeEqual.Index = 3
		Me.mnuVertSpaceMakeEqual.Text = "&Make Equal"
		'
		'mnuEditUndo
		'
		Me.mnuEditUndo.Index = 0
		Me.mnuEditUndo.Text = "&Undo"
		'
		'tbAlignLeft
		'
		Me.tbAlignLeft.ImageIndex = 2
		Me.tbAlignLeft.Tag = "ALIGN_LEFT"
		Me.tbAlignLeft.ToolTipText = "Align left"
		'
		'tbSelectAll
		'
		Me.tbSelectAll.ImageIndex = 20
		Me.tbSelectAll.Tag = "SELECT_ALL"
		Me.tbSelectAll.ToolTipText = "Select all components on active document"
		'
		'm_mainMenu
		'
		Me.m_mainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuEdit, Me.mnuView, Me.mnuFormat, Me.mnuProcess, Me.mnuWindow, Me.mnuHelp})
		'
		'mnuFile
		'
		Me.mnuFile.Index = 0
		Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileNew, Me.mnuFileOpen, Me.mnuFileClose, Me.menuItem32, Me.mnuFileSave, Me.mnuFileSaveAs, Me.mnuFileSaveAll, Me.menuItem35, Me.mnuFileExit})
		Me.mnuFile.Text = "&File"
		'
		'mnuFileNew
		'
		Me.mnuFileNew.Index = 0
		Me.mnuFileNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
		Me.mnuFileNew.Text = "&New"
		'
		'mnuFileOpen
		'
		Me.mnuFileOpen.Index = 1
		Me.mnuFileOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
		Me.mnuFileOpen.Text = "&Open"
		'
		'mnuFileClose
		'
		Me.mnuFileClose.Index = 2
		Me.mnuFileClose.Text = "&Close"
		'
		'menuItem32
		'
		Me.menuItem32.Index = 3
		Me.menuItem32.Text = "-"
		'
		'mnuFileSave
		'
		Me.mnuFileSave.Index = 4
		Me.mnuFileSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
		Me.mnuFileSave.Text = "&Save"
		'
		'mnuFileSaveAs
		'
		Me.mnuFileSaveAs.Index = 5
		Me.mnuFileSaveAs.Text = "Save &As"
		'
		'mnuFileSaveAll
		'
		Me.mnuFileSaveAll.Index = 6
		Me.mnuFileSaveAll.Text = "Save A&ll"
		'
		'menuItem35
		'
		Me.menuItem35.Index = 7
		Me.menuItem35.Text = "-"
		'
		'mnuFileExit
		'
		Me.mnuFileExit.Index = 8
		Me.mnuFileExit.Text = "E&xit"
		'
		'mnuEdit
		'
		Me.mnuEdit.Index = 1
		Me.mnuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEditUndo, Me.mnuEditRedo, Me.menuItem6, Me.mnuEditCut, Me.mnuEditCopy, Me.mnuEditPaste, Me.menuItem5, Me.mnuEditDelete, Me.menuItem7, Me.mnuEditTabOrder, Me.menuItem9, Me.mnuEditSelectAll})
		Me.mnuEdit.Text = "&Edit"
		'
		'mnuEditRedo
		'
		Me.mnuEditRedo.Index = 1
		Me.mnuEditRedo.Text = "&Redo"
		'
		'menuItem6
		'
		Me.menuItem6.Index = 2
		Me.menuItem6.Text = "-"
		'
		'mnuEditCut
		'
		Me.mnuEditCut.Index = 3
		Me.mnuEditCut.Shortcut = System.Windows.Forms.Shortcut.CtrlX
		Me.mnuEditCut.Text = "Cu&t"
		'
		'mnuEditCopy
		'
		Me.mnuEditCopy.Index = 4
		Me.mnuEditCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
		Me.mnuEditCopy.Text = "&Copy"
		'
		'menuItem5
		'
		Me.menuItem5.Index = 6
		Me.menuItem5.Text = "-"
		'
		'mnuEditDelete
		'
		Me.mnuEditDelete.Index = 7
		Me.mnuEditDelete.Shortcut = System.Windows.Forms.Shortcut.Del
		Me.mnuEditDelete.Text = "&Delete"
		'
		'mnuEditTabOrder
		'
		Me.mnuEditTabOrder.Index = 9
		Me.mnuEditTabOrder.Text = "Tab Order"
		'
		'menuItem9
		'
		Me.menuItem9.Index = 10
		Me.menuItem9.Text = "-"
		'
		'mnuEditSelectAll
		'
		Me.mnuEditSelectAll.Index = 11
		Me.mnuEditSelectAll.Shortcut = System.Windows.Forms.Shortcut.CtrlA
		Me.mnuEditSelectAll.Text = "Select All"
		'
		'mnuView
		'
		Me.mnuView.Index = 2
		Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuViewStatubar, Me.mnuViewToolbar, Me.menuItem1, Me.mnuViewPropertiesWindow, Me.mnuViewToolbox})
		Me.mnuView.Text = "&View"
		'
		'mnuViewStatubar
		'
		Me.mnuViewStatubar.Index = 0
		Me.mnuViewStatubar.Text = "&Statusbar"
		'
		'mnuViewToolbar
		'
		Me.mnuViewToolbar.Index = 1
		Me.mnuViewToolbar.Text = "&Toolbar"
		'
		'menuItem1
		'
		Me.menuItem1.Index = 2
		Me.menuItem1.Text = "-"
		'
		'mnuViewPropertiesWindow
		'
		Me.mnuViewPropertiesWindow.Index = 3
		Me.mnuViewPropertiesWindow.Shortcut = System.Windows.Forms.Shortcut.F4
		Me.mnuViewPropertiesWindow.Text = "Properties &Window"
		'
		'mnuViewToolbox
		'
		Me.mnuViewToolbox.Index = 4
		Me.mnuViewToolbox.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftX
		Me.mnuViewToolbox.Text = "Toolbo&x"
		'
		'mnuFormat
		'
		Me.mnuFormat.Index = 3
		Me.mnuFormat.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHorzSpace, Me.mnuVertSpace, Me.menuItem18, Me.mnuFormatSize, Me.mnuFormatAlign, Me.menuItem3, Me.mnuCenterInForm, Me.menuItem50, Me.mnuOrder})
		Me.mnuFormat.Text = "F&ormat"
		'
		'mnuHorzSpace
		'
		Me.mnuHorzSpace.Index = 0
		Me.mnuHorzSpace.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHorzSpaceConcatenate, Me.mnuHorzSpaceIncrease, Me.mnuHorzSpaceDecrease, Me.mnuHorzSpaceMakeEqual})
		Me.mnuHorzSpace.Text = "&Horizontal Spacing"
		'
		'mnuHorzSpaceConcatenate
		'
		Me.mnuHorzSpaceConcatenate.Index = 0
		Me.mnuHorzSpaceConcatenate.Text = "&Concatenate"
		'
		'mnuHorzSpaceIncrease
		'
		Me.mnuHorzSpaceIncrease.Index = 1
		Me.mnuHorzSpaceIncrease.Text = "&Increase"
		'
		'mnuHorzSpaceDecrease
		'
		Me.mnuHorzSpaceDecrease.Index = 2
		Me.mnuHorzSpaceDecrease.Text = "&Decrease"
		'
		'mnuHorzSpaceMakeEqual
		'
		Me.mnuHorzSpaceMakeEqual.Index = 3
		Me.mnuHorzSpaceMakeEqual.Text = "&Make Equal"
		'
		'menuItem18
		'
		Me.menuItem18.Index = 2
		Me.menuItem18.Text = "-"
		'
		'mnuFormatAlign
		'
		Me.mnuFormatAlign.Index = 4
		Me.mnuFormatAlign.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAlignLeft, Me.mnuAlignTop, Me.mnuAlignRight, Me.mnuAlignBottom, Me.menuItem41, Me.mnuAlignHorzCenters, Me.mnuAlignVertCenters, Me.menuItem47, Me.mnuAlignToGrid})
		Me.mnuFormatAlign.Text = "&Align"
		'
		'mnuAlignLeft
		'
		Me.mnuAlignLeft.Index = 0
		Me.mnuAlignLeft.Text = "&Left"
		'
		'mnuAlignTop
		'
		Me.mnuAlignTop.Index = 1
		Me.mnuAlignTop.Text = "&Top"
		'
		'mnuAlignRight
		'
		Me.mnuAlignRight.Index = 2
		Me.mnuAlignRight.Text = "&Right"
		'
		'mnuAlignBottom
		'
		Me.mnuAlignBottom.Index = 3
		Me.mnuAlignBottom.Text = "&Bottom"
		'
		'menuItem41
		'
		Me.menuItem41.Index = 4
		Me.menuItem41.Text = "-"
		'
		'mnuAlignHorzCenters
		'
		Me.mnuAlignHorzCenters.Index = 5
		Me.mnuAlignHorzCenters.Text = "&Horizontal Centers"
		'
		'mnuAlignVertCenters
		'
		Me.mnuAlignVertCenters.Index = 6
		Me.mnuAlignVertCenters.Text = "&Vertical Centers"
		'
		'menuItem47
		'
		Me.menuItem47.Index = 7
		Me.menuItem47.Text = "-"
		'
		'mnuAlignToGrid
		'
		Me.mnuAlignToGrid.Index = 8
		Me.mnuAlignToGrid.Text = "&Grid"
		'
		'menuItem3
		'
		Me.menuItem3.Index = 5
		Me.menuItem3.Text = "-"
		'
		'mnuCenterInForm
		'
		Me.mnuCenterInForm.Index = 6
		Me.mnuCenterInForm.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCenterHorz, Me.mnuCenterVert})
		Me.mnuCenterInForm.Text = "&Center in Form"
		'
		'mnuCenterHorz
		'
		Me.mnuCenterHorz.Index = 0
		Me.mnuCenterHorz.Text = "Hori&zontally"
		'
		'mnuCenterVert
		'
		Me.mnuCenterVert.Index = 1
		Me.mnuCenterVert.Text = "V&ertically"
		'
		'menuItem50
		'
		Me.menuItem50.Index = 7
		Me.menuItem50.Text = "-"
		'
		'mnuOrder
		'
		Me.mnuOrder.Index = 8
		Me.mnuOrder.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOrderBringToFront, Me.mnuOrderSendToBack})
		Me.mnuOrder.Text = "&Order"
		'
		'mnuOrderBringToFront
		'
		Me.mnuOrderBringToFront.Index = 0
		Me.mnuOrderBringToFront.Text = "&Bring to Front"
		'
		'mnuOrderSendToBack
		'
		Me.mnuOrderSendToBack.Index = 1
		Me.mnuOrderSendToBack.Text = "&Send to Back"
		'
		'mnuProcess
		'
		Me.mnuProcess.Index = 4
		Me.mnuProcess.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMode, Me.mnuAllowRenaming})
		Me.mnuProcess.Text = "&Process"
		'
		'mnuMode
		'
		Me.mnuMode.Index = 0
		Me.mnuMode.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuModeDesign, Me.mnuModeRun})
		Me.mnuMode.Text = "&Mode"
		'
		'mnuModeDesign
		'
		Me.mnuModeDesign.Index = 0
		Me.mnuModeDesign.RadioCheck = True
		Me.mnuModeDesign.Text = "&Design"
		'
		'mnuModeRun
		'
		Me.mnuModeRun.Index = 1
		Me.mnuModeRun.RadioCheck = True
		Me.mnuModeRun.Text = "&Run"
		'
		'mnuAllowRenaming
		'
		Me.mnuAllowRenaming.Index = 1
		Me.mnuAllowRenaming.Text = "&Allow Renaming"
		'
		'mnuWindow
		'
		Me.mnuWindow.Index = 5
		Me.mnuWindow.MdiList = True
		Me.mnuWindow.Text = "&Window"
		'
		'mnuHelp
		'
		Me.mnuHelp.Index = 6
		Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpAbout, Me.mnuHelpContents})
		Me.mnuHelp.Text = "&Help"
		'
		'mnuHelpAbout
		'
		Me.mnuHelpAbout.Index = 0
		Me.mnuHelpAbout.Text = "&About"
		'
		'mnuHelpContents
		'
		Me.mnuHelpContents.Index = 1
		Me.mnuHelpContents.Text = "&Contents"
		'
		'tbAlignRight
		'
		Me.tbAlignRight.ImageIndex = 3
		Me.tbAlignRight.Tag = "ALIGN_RIGHT"
		Me.tbAlignRight.ToolTipText = "Align right"
		'
		'tbAlignVCenter
		'
		Me.tbAlignVCenter.ImageIndex = 5
		Me.tbAlignVCenter.Tag = "ALIGN_VCENTER"
		Me.tbAlignVCenter.ToolTipText = "Align centers vertically"
		'
		'tbModeRun
		'
		Me.tbModeRun.ImageIndex = 8
		Me.tbModeRun.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
		Me.tbModeRun.Tag = "MODE_RUN"
		Me.tbModeRun.ToolTipText = "Switch to Run mode"
		'
		'tbCut
		'
		Me.tbCut.ImageIndex = 7
		Me.tbCut.Tag = "CUT"
		Me.tbCut.ToolTipText = "Cut selected components"
		'
		'SEP5
		'
		Me.SEP5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
		'
		'tbSizeHeight
		'
		Me.tbSizeHeight.ImageIndex = 15
		Me.tbSizeHeight.Tag = "SIZE_HEIGHT"
		Me.tbSizeHeight.ToolTipText = "Make equal height"
		'
		'SEP6
		'
		Me.SEP6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
		'
		'tbBringFront
		'
		Me.tbBringFront.ImageIndex = 11
		Me.tbBringFront.Tag = "BRING_FRONT"
		Me.tbBringFront.ToolTipText = "Bring to front"
		'
		'tbSendBack
		'
		Me.tbSendBack.ImageIndex = 12
		Me.tbSendBack.Tag = "SEND_BACK"
		Me.tbSendBack.ToolTipText = "Send to back"
		'
		'm_toolboxIcons
		'
		Me.m_toolboxIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
		Me.m_toolboxIcons.ImageSize = New System.Drawing.Size(16, 16)
		Me.m_toolboxIcons.TransparentColor = System.Drawing.Color.Transparent
		'
		'tbSizeWidth
		'
		Me.tbSizeWidth.ImageIndex = 17
		Me.tbSizeWidth.Tag = "SIZE_WIDTH"
		Me.tbSizeWidth.ToolTipText = "Make equal width"
		'
		'SEP2
		'
		Me.SEP2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
		'
		'm_dlgSaveFile
		'
		Me.m_dlgSaveFile.FileName = "doc1"
		'
		'tbSaveAll
		'
		Me.tbSaveAll.ImageIndex = 18
		Me.tbSaveAll.Tag = "SAVE_ALL"
		Me.tbSaveAll.ToolTipText = "Save all open document"
		'
		'tbOpen
		'
		Me.tbOpen.ImageIndex = 13
		Me.tbOpen.Tag = "OPEN"
		Me.tbOpen.ToolTipText = "Open an existing document"
		'
		'tbSave
		'
		Me.tbSave.ImageIndex = 19
		Me.tbSave.Tag = "SAVE"
		Me.tbSave.ToolTipText = "Save active document"
		'
		'tbPaste
		'
		Me.tbPaste.ImageIndex = 14
		Me.tbPaste.Tag = "PASTE"
		Me.tbPaste.ToolTipText = "Paste components from clipboard"
		'
		'SEP1
		'
		Me.SEP1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
		'
		'tbCopy
		'
		Me.tbCopy.ImageIndex = 6
		Me.tbCopy.Tag = "COPY"
		Me.tbCopy.ToolTipText = "Copy selected components"
		'
		'tbModeDesign
		'
		Me.tbModeDesign.ImageIndex = 9
		Me.tbModeDesign.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
		Me.tbModeDesign.Tag = "MODE_DESIGN"
		Me.tbModeDesign.ToolTipText = "Switch to Design mode"
		'
		'm_toolBoxSplitter
		'
		Me.m_toolBoxSplitter.Location = New System.Drawing.Point(0, 23)
		Me.m_toolBoxSplitter.Name = "m_toolBoxSplitter"
		Me.m_toolBoxSplitter.Size = New System.Drawing.Size(5, 463)
		Me.m_toolBoxSplitter.TabIndex = 38
		Me.m_toolBoxSplitter.TabStop = False
		'
		'm_PropertyWindowBg
		'
		Me.m_PropertyWindowBg.Controls.AddRange(New System.Windows.Forms.Control() {Me.m_propertyGrid, Me.m_chkPropertyWindow})
		Me.m_PropertyWindowBg.Dock = System.Windows.Forms.DockStyle.Right
		Me.m_PropertyWindowBg.Location = New System.Drawing.Point(584, 23)
		Me.m_PropertyWindowBg.Name = "m_PropertyWindowBg"
		Me.m_PropertyWindowBg.Size = New System.Drawing.Size(160, 463)
		Me.m_PropertyWindowBg.TabIndex = 39
		'
		'm_propertyGrid
		'
		Me.m_propertyGrid.CommandsVisibleIfAvailable = True
		Me.m_propertyGrid.Dock = System.Windows.Forms.DockStyle.Fill
		Me.m_propertyGrid.LargeButtons = False
		Me.m_propertyGrid.LineColor = System.Drawing.SystemColors.ScrollBar
		Me.m_propertyGrid.Location = New System.Drawing.Point(0, 16)
		Me.m_propertyGrid.Name = "m_propertyGrid"
		Me.m_propertyGrid.Size = New System.Drawing.Size(160, 447)
		Me.m_propertyGrid.TabIndex = 7
		Me.m_propertyGrid.Text = "PropertyGrid"
		Me.m_propertyGrid.ViewBackColor = System.Drawing.SystemColors.Window
		Me.m_propertyGrid.ViewForeColor = System.Drawing.SystemColors.WindowText
		'
		'm_chkPropertyWindow
		'
		Me.m_chkPropertyWindow.BackColor = System.Drawing.SystemColors.ActiveCaption
		Me.m_chkPropertyWindow.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.m_chkPropertyWindow.Checked = True
		Me.m_chkPropertyWindow.CheckState = System.Windows.Forms.CheckState.Checked
		Me.m_chkPropertyWindow.Dock = System.Windows.Forms.DockStyle.Top
		Me.m_chkPropertyWindow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.m_chkPropertyWindow.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
		Me.m_chkPropertyWindow.Name = "m_chkPropertyWindow"
		Me.m_chkPropertyWindow.Size = New System.Drawing.Size(160, 16)
		Me.m_chkPropertyWindow.TabIndex = 0
		Me.m_chkPropertyWindow.Text = "Property Window"
		Me.m_chkPropertyWindow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'tbNew
		'
		Me.tbNew.ImageIndex = 10
		Me.tbNew.Tag = "NEW"
		Me.tbNew.ToolTipText = "Open a new document"
		'
		'm_toolbar
		'
		Me.m_toolbar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
		Me.m_toolbar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbNew, Me.tbOpen, Me.tbSave, Me.tbSaveAll, Me.SEP1, Me.tbCut, Me.tbCopy, Me.tbPaste, Me.tbSelectAll, Me.SEP2, Me.tbAlignLeft, Me.tbAlignVCenter, Me.tbAlignRight, Me.SEP3, Me.tbAlignTop, Me.tbAlignHCenter, Me.tbAlignBottom, Me.SEP4, Me.tbSizeWidth, Me.tbSizeBoth, Me.tbSizeHeight, Me.SEP5, Me.tbBringFront, Me.tbSendBack, Me.SEP6, Me.tbModeRun, Me.tbModeDesign})
		Me.m_toolbar.Divider = False
		Me.m_toolbar.DropDownArrows = True
		Me.m_toolbar.ImageList = Me.m_toolbarIcons
		Me.m_toolbar.Name = "m_toolbar"
		Me.m_toolbar.ShowToolTips = True
		Me.m_toolbar.Size = New System.Drawing.Size(744, 23)
		Me.m_toolbar.TabIndex = 35
		'
		'm_statubar
		'
		Me.m_statubar.Location = New System.Drawing.Point(141, 470)
		Me.m_statubar.Name = "m_statubar"
		Me.m_statubar.ShowPanels = True
		Me.m_statubar.Size = New System.Drawing.Size(438, 16)
		Me.m_statubar.TabIndex = 34
		'
		'm_toolbarIcons
		'
		Me.m_toolbarIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
		Me.m_toolbarIcons.ImageSize = New System.Drawing.Size(16, 16)
		Me.m_toolbarIcons.ImageStream = CType(resources.GetObject("m_toolbarIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.m_toolbarIcons.TransparentColor = System.Drawing.Color.Magenta
		'
		'frmMDI
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(744, 486)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.m_statubar, Me.m_propWindowSplitter, Me.m_toolBoxBg, Me.m_toolBoxSplitter, Me.m_PropertyWindowBg, Me.m_toolbar})
		Me.IsMdiContainer = True
		Me.Menu = Me.m_mainMenu
		Me.Name = "frmMDI"
		Me.Text = "FormDesigner VB.NET  Demo Application"
		Me.m_toolBoxBg.ResumeLayout(False)
		Me.m_PropertyWindowBg.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	#End Region

End Class
