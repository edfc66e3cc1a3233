/*
 * Hosts an MDI shell in which each child window is a form designer, with a toolbox of control
 * types on the left and a property grid on the right. Menu items and toolbar buttons are wrapped
 * in UICommand objects held in a hashtable; each command pairs an execute handler with an optional
 * update handler. On every Application.Idle the update handlers recompute Enabled and Checked from
 * the active child's state. The toolbox selection is pushed into the active designer as its
 * current tool type. Switching between Design and Run mode shows or hides the side panels, while
 * their header checkboxes keep the user's chosen visibility.
 */
#region Using directives

using System;
using System.Collections;
using System.Reflection;
using System.Windows.Forms;
using System.Drawing;
using System.IO;
using System.Text;
using Fenveza.Win.Designer;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Collections.Generic;

#endregion

namespace Fenveza.Win.Demo.Scripting
{
    public class frmMDI : System.Windows.Forms.Form
    {
        /// <summary>
        /// Separator item between Close and Save in the File menu; its text is "-".
        /// </summary>
        private System.Windows.Forms.MenuItem menuItem32;
        /// <summary>
        /// Separator item between Save All and Exit in the File menu.
        /// </summary>
        private System.Windows.Forms.MenuItem menuItem35;
        private System.Windows.Forms.MenuItem mnuFile;
        private System.Windows.Forms.MenuItem mnuFileOpen;
        private System.Windows.Forms.MenuItem mnuFileClose;
        private System.Windows.Forms.MenuItem mnuFileSave;
        private System.Windows.Forms.MenuItem mnuFileSaveAs;
        private System.Windows.Forms.MenuItem mnuFileExit;
        private System.Windows.Forms.MenuItem mnuHelp;
        private System.Windows.Forms.MenuItem mnuHelpAbout;
        private System.Windows.Forms.MenuItem mnuView;
        private System.Windows.Forms.MenuItem mnuViewStatubar;
        private System.Windows.Forms.MenuItem mnuViewToolbar;
        private System.Windows.Forms.MenuItem mnuViewPropertiesWindow;
        /// <summary>
        /// Status bar toggled by the View &gt; Statusbar command; its Visible value also drives
        /// that item's check mark.
        /// </summary>
        private System.Windows.Forms.StatusBar m_statubar;
        private System.Windows.Forms.ToolBar m_toolbar;
        private System.Windows.Forms.MenuItem mnuViewToolbox;
        private System.Windows.Forms.MenuItem mnuHelpContents;
        private System.Windows.Forms.MenuItem mnuMode;
        private System.Windows.Forms.MenuItem mnuModeDesign;
        private System.Windows.Forms.MenuItem mnuModeRun;
        private System.Windows.Forms.MenuItem mnuProcess;
        private System.Windows.Forms.MenuItem mnuFileNew;
        private System.Windows.Forms.MainMenu m_mainMenu;
        private System.Windows.Forms.OpenFileDialog m_dlgOpenFile;
        private System.Windows.Forms.SaveFileDialog m_dlgSaveFile;
        private System.Windows.Forms.ImageList m_toolbarIcons;
        private System.Windows.Forms.ToolBarButton tbNew;
        private System.Windows.Forms.ToolBarButton tbOpen;
        private System.Windows.Forms.ToolBarButton tbSave;
        private System.Windows.Forms.ToolBarButton tbSaveAll;
        /// <summary>
        /// Toolbar separator at index 4, which is why the mode buttons are found at indexes 5 and 6
        /// in InitializeUICommandManager.
        /// </summary>
        private System.Windows.Forms.ToolBarButton SEP1;
        private System.Windows.Forms.ToolBarButton tbModeRun;
        private System.Windows.Forms.ToolBarButton tbModeDesign;
        private System.Windows.Forms.MenuItem mnuFileSaveAll;
        /// <summary>
        /// Owns both image lists, so Dispose releases them along with this form.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.MenuItem mnuWindow;
        private System.Windows.Forms.Splitter m_propWindowSplitter;
        /// <summary>
        /// Receives one image per toolbox type that carries a ToolboxBitmapAttribute, in the order
        /// PopupateToolbox visits them.
        /// </summary>
        private ImageList m_toolboxIcons;
        /// <summary>
        /// Maps each command key string, such as "FILE_SAVE", to its UICommand; OnIdle walks all
        /// values to refresh them.
        /// </summary>
        private Hashtable m_uiCommands;

        /// <summary>
        /// Tool types shown in the toolbox, in display order. The leading null becomes the
        /// "Pointer" item at index 0, which ClearToolboxSelection depends on.
        /// </summary>
        private Type[] m_toolTypes = new Type[4] { null, typeof(Fenveza.Win.Demo.Scripting.Controls.CButton), typeof(Fenveza.Win.Demo.Scripting.Controls.CCheckBox), 
            typeof(Fenveza.Win.Demo.Scripting.Controls.CTextBox)};
        /// <summary>
        /// Number passed to the next new designer; it starts at 1 and is post-incremented, so the
        /// first New gets 1 and the second gets 2.
        /// </summary>
        private int m_newFormCounter = 1;
        private Panel m_toolBoxBg;
        private ListView m_toolBox;
        /// <summary>
        /// Header of the toolbox panel; its Checked state records whether the user wants the
        /// toolbox shown and survives Run mode hiding the panel.
        /// </summary>
        private CheckBox m_chkToolbox;
        private Splitter m_toolBoxSplitter;
        private Panel m_PropertyWindowBg;
        /// <summary>
        /// Header of the property panel; its Checked state is the show preference restored on a
        /// return to Design mode, and its Text is exposed as PropertyGridCaption.
        /// </summary>
        private CheckBox m_chkPropertyWindow;
        private PropertyGrid m_propertyGrid;
        /// <summary>
        /// Separator between the toolbar item and the panel items in the View menu.
        /// </summary>
        private MenuItem menuItem1;

        /// <summary>
        /// The order of calls matters: the controls must exist before commands index
        /// m_toolbar.Buttons and before the toolbox ListView is filled.
        /// </summary>
        public frmMDI()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
            // Also subscribes OnIdle to Application.Idle, which starts the periodic refresh of
            // command states.
            InitializeUICommandManager();

            // Fills the toolbox from m_toolTypes; with the four current entries this yields
            // Pointer, CButton, CCheckBox and CTextBox.
            PopupateToolbox();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Managed components are released only on an explicit dispose, not from a finalizer.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(frmMDI));
            this.m_mainMenu = new System.Windows.Forms.MainMenu();
            this.mnuFile = new System.Windows.Forms.MenuItem();
            this.mnuFileNew = new System.Windows.Forms.MenuItem();
            this.mnuFileOpen = new System.Windows.Forms.MenuItem();
            this.mnuFileClose = new System.Windows.Forms.MenuItem();
            this.menuItem32 = new System.Windows.Forms.MenuItem();
            this.mnuFileSave = new System.Windows.Forms.MenuItem();
            this.mnuFileSaveAs = new System.Windows.Forms.MenuItem();
            this.mnuFileSaveAll = new System.Windows.Forms.MenuItem();
            this.menuItem35 = new System.Windows.Forms.MenuItem();
            this.mnuFileExit = new System.Windows.Forms.MenuItem();
            this.mnuView = new System.Windows.Forms.MenuItem();
            this.mnuViewStatubar = new System.Windows.Forms.MenuItem();
            this.mnuViewToolbar = new System.Windows.Forms.MenuItem();
            this.menuItem1 = new System.Windows.Forms.MenuItem();
            this.mnuViewPropertiesWindow = new System.Windows.Forms.MenuItem();
            this.mnuViewToolbox = new System.Windows.Forms.MenuItem();
            this.mnuProcess = new System.Windows.Forms.MenuItem();
            this.mnuMode = new System.Windows.Forms.MenuItem();
            this.mnuModeDesign = new System.Windows.Forms.MenuItem();
            this.mnuModeRun = new System.Windows.Forms.MenuItem();
            this.mnuWindow = new System.Windows.Forms.MenuItem();
            this.mnuHelp = new System.Windows.Forms.MenuItem();
            this.mnuHelpAbout = new System.Windows.Forms.MenuItem();
            this.mnuHelpContents = new System.Windows.Forms.MenuItem();
            this.m_statubar = new System.Windows.Forms.StatusBar();
            this.m_toolbar = new System.Windows.Forms.ToolBar();
            this.tbNew = new System.Windows.Forms.ToolBarButton();
            this.tbOpen = new System.Windows.Forms.ToolBarButton();
            this.tbSave = new System.Windows.Forms.ToolBarButton();
            this.tbSaveAll = new System.Windows.Forms.ToolBarButton();
            this.SEP1 = new System.Windows.Forms.ToolBarButton();
            this.tbModeRun = new System.Windows.Forms.ToolBarButton();
            this.tbModeDesign = new System.Windows.Forms.ToolBarButton();
            this.m_toolbarIcons = new System.Windows.Forms.ImageList(this.components);
            this.m_dlgOpenFile = new System.Windows.Forms.OpenFileDialog();
            this.m_dlgSaveFile = new System.Windows.Forms.SaveFileDialog();
            this.m_propWindowSplitter = new System.Windows.Forms.Splitter();
            this.m_toolboxIcons = new System.Windows.Forms.ImageList(this.components);
            this.m_toolBoxBg = new System.Windows.Forms.Panel();
            this.m_toolBox = new System.Windows.Forms.ListView();
            this.m_chkToolbox = new System.Windows.Forms.CheckBox();
            this.m_toolBoxSplitter = new System.Windows.Forms.Splitter();
            this.m_PropertyWindowBg = new System.Windows.Forms.Panel();
            this.m_propertyGrid = new System.Windows.Forms.PropertyGrid();
            this.m_chkPropertyWindow = new System.Windows.Forms.CheckBox();
            this.m_toolBoxBg.SuspendLayout();
            this.m_PropertyWindowBg.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_mainMenu
            // 
            this.m_mainMenu.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuFile,
            this.mnuView,
            this.mnuProcess,
            this.mnuWindow,
            this.mnuHelp});
            // 
            // mnuFile
            // 
            this.mnuFile.Index = 0;
            this.mnuFile.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuFileNew,
            this.mnuFileOpen,
            this.mnuFileClose,
            this.menuItem32,
            this.mnuFileSave,
            this.mnuFileSaveAs,
            this.mnuFileSaveAll,
            this.menuItem35,
            this.mnuFileExit});
            this.mnuFile.Text = "&File";
            // 
            // mnuFileNew
            // 
            this.mnuFileNew.Index = 0;
            this.mnuFileNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN;
            this.mnuFileNew.Text = "&New";
            // 
            // mnuFileOpen
            // 
            this.mnuFileOpen.Index = 1;
            this.mnuFileOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO;
            this.mnuFileOpen.Text = "&Open";
            // 
            // mnuFileClose
            // 
            this.mnuFileClose.Index = 2;
            this.mnuFileClose.Text = "&Close";
            // 
            // menuItem32
            // 
            this.menuItem32.Index = 3;
            this.menuItem32.Text = "-";
            // 
            // mnuFileSave
            // 
            this.mnuFileSave.Index = 4;
            this.mnuFileSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS;
            this.mnuFileSave.Text = "&Save";
            // 
            // mnuFileSaveAs
            // 
            this.mnuFileSaveAs.Index = 5;
            this.mnuFileSaveAs.Text = "Save &As";
            // 
            // mnuFileSaveAll
            // 
            this.mnuFileSaveAll.Index = 6;
            this.mnuFileSaveAll.Text = "Save A&ll";
            // 
            // menuItem35
            // 
            this.menuItem35.Index = 7;
            this.menuItem35.Text = "-";
            // 
            // mnuFileExit
            // 
            this.mnuFileExit.Index = 8;
            this.mnuFileExit.Text = "E&xit";
            // 
            // mnuView
            // 
            this.mnuView.Index = 1;
            this.mnuView.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuViewStatubar,
            this.mnuViewToolbar,
            this.menuItem1,
            this.mnuViewPropertiesWindow,
            this.mnuViewToolbox});
            this.mnuView.Text = "&View";
            // 
            // mnuViewStatubar
            // 
            this.mnuViewStatubar.Index = 0;
            this.mnuViewStatubar.Text = "&Statusbar";
            // 
            // mnuViewToolbar
            // 
            this.mnuViewToolbar.Index = 1;
            this.mnuViewToolbar.Text = "&Toolbar";
            // 
            // menuItem1
            // 
            this.menuItem1.Index = 2;
            this.menuItem1.Text = "-";
            // 
            // mnuViewPropertiesWindow
            // 
            this.mnuViewPropertiesWindow.Index = 3;
            this.mnuViewPropertiesWindow.Shortcut = System.Windows.Forms.Shortcut.F4;
            this.mnuViewPropertiesWindow.Text = "Properties &Window";
            // 
            // mnuViewToolbox
            // 
            this.mnuViewToolbox.Index = 4;
            this.mnuViewToolbox.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftX;
            this.mnuViewToolbox.Text = "Toolbo&x";
            // 
            // mnuProcess
            // 
            this.mnuProcess.Index = 2;
            this.mnuProcess.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuMode});
            this.mnuProcess.Text = "&Process";
            // 
            // mnuMode
            // 
            this.mnuMode.Index = 0;
            this.mnuMode.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuModeDesign,
            this.mnuModeRun});
            this.mnuMode.Text = "&Mode";
            // 
            // mnuModeDesign
            // 
            this.mnuModeDesign.Index = 0;
            this.mnuModeDesign.RadioCheck = true;
            this.mnuModeDesign.Text = "&Design";
            // 
            // mnuModeRun
            // 
            this.mnuModeRun.Index = 1;
            this.mnuModeRun.RadioCheck = true;
            this.mnuModeRun.Text = "&Run";
            // 
            // mnuWindow
            // 
            this.mnuWindow.Index = 3;
            this.mnuWindow.MdiList = true;
            this.mnuWindow.Text = "&Window";
            // 
            // mnuHelp
            // 
            this.mnuHelp.Index = 4;
            this.mnuHelp.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuHelpAbout,
            this.mnuHelpContents});
            this.mnuHelp.Text = "&Help";
            // 
            // mnuHelpAbout
            // 
            this.mnuHelpAbout.Index = 0;
            this.mnuHelpAbout.Text = "&About";
            // 
            // mnuHelpContents
            // 
            this.mnuHelpContents.Index = 1;
            this.mnuHelpContents.Text = "&Contents";
            // 
            // m_statubar
            // 
            this.m_statubar.Location = new System.Drawing.Point(0, 449);
            this.m_statubar.Name = "m_statubar";
            this.m_statubar.ShowPanels = true;
            this.m_statubar.Size = new System.Drawing.Size(744, 16);
            this.m_statubar.TabIndex = 1;
            // 
            // m_toolbar
            // 
            this.m_toolbar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat;
            this.m_toolbar.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
            this.tbNew,
            this.tbOpen,
            this.tbSave,
            this.tbSaveAll,
            this.SEP1,
            this.tbModeRun,
            this.tbModeDesign});
            this.m_toolbar.Divider = false;
            this.m_toolbar.DropDownArrows = true;
            this.m_toolbar.ImageList = this.m_toolbarIcons;
            this.m_toolbar.Name = "m_toolbar";
            this.m_toolbar.ShowToolTips = true;
            this.m_toolbar.Size = new System.Drawing.Size(744, 23);
            this.m_toolbar.TabIndex = 2;
            // 
            // tbNew
            // 
            this.tbNew.ImageIndex = 10;
            this.tbNew.Tag = "NEW";
            this.tbNew.ToolTipText = "Open a new document";
            // 
            // tbOpen
            // 
            this.tbOpen.ImageIndex = 13;
            this.tbOpen.Tag = "OPEN";
            this.tbOpen.ToolTipText = "Open an existing document";
            // 
            // tbSave
            // 
            this.tbSave.ImageIndex = 19;
            this.tbSave.Tag = "SAVE";
            this.tbSave.ToolTipText = "Save active document";
            // 
            // tbSaveAll
            // 
            this.tbSaveAll.ImageIndex = 18;
            this.tbSaveAll.Tag = "SAVE_ALL";
            this.tbSaveAll.ToolTipText = "Save all open document";
            // 
            // SEP1
            // 
            this.SEP1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator;
            // 
            // tbModeRun
            // 
            this.tbModeRun.ImageIndex = 8;
            this.tbModeRun.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton;
            this.tbModeRun.Tag = "MODE_RUN";
            this.tbModeRun.ToolTipText = "Switch to Run mode";
            // 
            // tbModeDesign
            // 
            this.tbModeDesign.ImageIndex = 9;
            this.tbModeDesign.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton;
            this.tbModeDesign.Tag = "MODE_DESIGN";
            this.tbModeDesign.ToolTipText = "Switch to Design mode";
            // 
            // m_toolbarIcons
            // 
            this.m_toolbarIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
            this.m_toolbarIcons.ImageSize = new System.Drawing.Size(16, 16);
            this.m_toolbarIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("m_toolbarIcons.ImageStream")));
            this.m_toolbarIcons.TransparentColor = System.Drawing.Color.Magenta;
            // 
            // m_dlgSaveFile
            // 
            this.m_dlgSaveFile.FileName = "doc1";
            // 
            // m_propWindowSplitter
            // 
            this.m_propWindowSplitter.Dock = System.Windows.Forms.DockStyle.Right;
            this.m_propWindowSplitter.Location = new System.Drawing.Point(579, 23);
            this.m_propWindowSplitter.Name = "m_propWindowSplitter";
            this.m_propWindowSplitter.Size = new System.Drawing.Size(5, 426);
            this.m_propWindowSplitter.TabIndex = 7;
            this.m_propWindowSplitter.TabStop = false;
            // 
            // m_toolboxIcons
            // 
            this.m_toolboxIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
            this.m_toolboxIcons.ImageSize = new System.Drawing.Size(16, 16);
            this.m_toolboxIcons.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // m_toolBoxBg
            // 
            this.m_toolBoxBg.Controls.AddRange(new System.Windows.Forms.Control[] {
            this.m_toolBox,
            this.m_chkToolbox});
            this.m_toolBoxBg.Dock = System.Windows.Forms.DockStyle.Left;
            this.m_toolBoxBg.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.m_toolBoxBg.Location = new System.Drawing.Point(0, 23);
            this.m_toolBoxBg.Name = "m_toolBoxBg";
            this.m_toolBoxBg.Size = new System.Drawing.Size(136, 426);
            this.m_toolBoxBg.TabIndex = 16;
            // 
            // m_toolBox
            // 
            this.m_toolBox.BackColor = System.Drawing.SystemColors.Control;
            this.m_toolBox.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.m_toolBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_toolBox.FullRowSelect = true;
            this.m_toolBox.HideSelection = false;
            this.m_toolBox.Location = new System.Drawing.Point(0, 16);
            this.m_toolBox.MultiSelect = false;
            this.m_toolBox.Name = "m_toolBox";
            this.m_toolBox.Size = new System.Drawing.Size(136, 410);
            this.m_toolBox.TabIndex = 12;
            this.m_toolBox.View = System.Windows.Forms.View.SmallIcon;
            this.m_toolBox.Click += new System.EventHandler(this.m_toolBox_Click);
            // 
            // m_chkToolbox
            // 
            this.m_chkToolbox.BackColor = System.Drawing.SystemColors.ActiveCaption;
            this.m_chkToolbox.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.m_chkToolbox.Checked = true;
            this.m_chkToolbox.CheckState = System.Windows.Forms.CheckState.Checked;
            this.m_chkToolbox.Dock = System.Windows.Forms.DockStyle.Top;
            this.m_chkToolbox.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.m_chkToolbox.Name = "m_chkToolbox";
            this.m_chkToolbox.Size = new System.Drawing.Size(136, 16);
            this.m_chkToolbox.TabIndex = 0;
            this.m_chkToolbox.Text = "Toolbox";
            this.m_chkToolbox.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.m_chkToolbox.CheckedChanged += new System.EventHandler(this.m_chkToolbox_CheckedChanged);
            // 
            // m_toolBoxSplitter
            // 
            this.m_toolBoxSplitter.Location = new System.Drawing.Point(136, 23);
            this.m_toolBoxSplitter.Name = "m_toolBoxSplitter";
            this.m_toolBoxSplitter.Size = new System.Drawing.Size(5, 426);
            this.m_toolBoxSplitter.TabIndex = 17;
            this.m_toolBoxSplitter.TabStop = false;
            // 
            // m_PropertyWindowBg
            // 
            this.m_PropertyWindowBg.Controls.AddRange(new System.Windows.Forms.Control[] {
            this.m_propertyGrid,
            this.m_chkPropertyWindow});
            this.m_PropertyWindowBg.Dock = System.Windows.Forms.DockStyle.Right;
            this.m_PropertyWindowBg.Location = new System.Drawing.Point(584, 23);
            this.m_PropertyWindowBg.Name = "m_PropertyWindowBg";
            this.m_PropertyWindowBg.Size = new System.Drawing.Size(160, 426);
            this.m_PropertyWindowBg.TabIndex = 19;
            // 
            // m_propertyGrid
            // 
            this.m_propertyGrid.CommandsVisibleIfAvailable = true;
            this.m_propertyGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_propertyGrid.LargeButtons = false;
            this.m_propertyGrid.LineColor = System.Drawing.SystemColors.ScrollBar;
            this.m_propertyGrid.Location = new System.Drawing.Point(0, 16);
            this.m_propertyGrid.Name = "m_propertyGrid";
            this.m_propertyGrid.Size = new System.Drawing.Size(160, 410);
            this.m_propertyGrid.TabIndex = 7;
            this.m_propertyGrid.Text = "PropertyGrid";
            this.m_propertyGrid.ViewBackColor = System.Drawing.SystemColors.Window;
            this.m_propertyGrid.ViewForeColor = System.Drawing.SystemColors.WindowText;
            // 
            // m_chkPropertyWindow
            // 
            this.m_chkPropertyWindow.BackColor = System.Drawing.SystemColors.ActiveCaption;
            this.m_chkPropertyWindow.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.m_chkPropertyWindow.Checked = true;
            this.m_chkPropertyWindow.CheckState = System.Windows.Forms.CheckState.Checked;
            this.m_chkPropertyWindow.Dock = System.Windows.Forms.DockStyle.Top;
            this.m_chkPropertyWindow.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.m_chkPropertyWindow.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.m_chkPropertyWindow.Name = "m_chkPropertyWindow";
            this.m_chkPropertyWindow.Size = new System.Drawing.Size(160, 16);
            this.m_chkPropertyWindow.TabIndex = 0;
            this.m_chkPropertyWindow.Text = "Property Window";
            this.m_chkPropertyWindow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.m_chkPropertyWindow.CheckedChanged += new System.EventHandler(this.m_chkPropertyWindow_CheckedChanged);
            // 
            // frmMDI
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(744, 465);
            this.Controls.AddRange(new System.Windows.Forms.Control[] {
            this.m_toolBoxSplitter,
            this.m_toolBoxBg,
            this.m_propWindowSplitter,
            this.m_PropertyWindowBg,
            this.m_toolbar,
            this.m_statubar});
            this.IsMdiContainer = true;
            this.Menu = this.m_mainMenu;
            this.Name = "frmMDI";
            this.Text = "Form Designer CSharp Demo Application";
            this.MdiChildActivate += new System.EventHandler(this.frmMDI_MdiChildActivate);
            this.Load += new System.EventHandler(this.frmMDI_Load);
            this.m_toolBoxBg.ResumeLayout(false);
            this.m_PropertyWindowBg.ResumeLayout(false);
            this.ResumeLayout(false);

        }
		#endregion

		/// <summary>
		/// WinForms requires a single-threaded apartment for the common file dialogs and other
		/// COM-based UI.
		/// </summary>
		[STAThread]
		static void Main() 
		{
			Application.Run(new frmMDI());
		}

        /// <summary>
        /// Toolbar buttons are bound by position, so reordering the toolbar's Buttons collection
        /// silently rebinds commands. Hashtable.Add throws on a duplicate key, so each key string
        /// must be unique. A null update handler is passed where the command's state never changes.
        /// </summary>
        private void InitializeUICommandManager()
        {
            m_uiCommands = new Hashtable();
            UICommand uiCommand;
            
            uiCommand = new UICommand("FILE_NEW", mnuFileNew, m_toolbar.Buttons[0], new UICommand.ExecuteHandler(OnFileNew), null);
            m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

            uiCommand = new UICommand("FILE_OPEN", mnuFileOpen, m_toolbar.Buttons[1], new UICommand.ExecuteHandler(OnFileOpen), null);
            m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

            uiCommand = new UICommand("FILE_CLOSE", mnuFileClose, null, new UICommand.ExecuteHandler(OnFileClose), 
                new UICommand.UpdateHandler(OnUpdateFileClose));
            m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

            uiCommand = new UICommand("FILE_SAVE", mnuFileSave, m_toolbar.Buttons[2], new UICommand.ExecuteHandler(OnFileSave), 
                new UICommand.UpdateHandler(OnUpdateFileSave));
            m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

            uiCommand = new UICommand("FILE_SAVEAS", mnuFileSaveAs, null, new UICommand.ExecuteHandler(OnFileSaveAs), 
                new UICommand.UpdateHandler(OnUpdateFileSaveAs));
            m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

            uiCommand = new UICommand("FILE_SAVEALL", mnuFileSaveAll, m_toolbar.Buttons[3], new UICommand.ExecuteHandler(OnFileSaveAll), 
                new UICommand.UpdateHandler(OnUpdateFileSaveAll));
            m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

            uiCommand = new UICommand("FILE_EXIT", mnuFileExit, null, new UICommand.ExecuteHandler(OnFileExit), null);
            m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

            uiCommand = new UICommand("VIEW_STATUSBAR", mnuViewStatubar, null, new UICommand.ExecuteHandler(OnViewStatusbar), 
                new UICommand.UpdateHandler(OnUpdateViewStatusbar));
            m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

            uiCommand = new UICommand("VIEW_TOOLBAR", mnuViewToolbar, null, new UICommand.ExecuteHandler(OnViewToolbar), 
                new UICommand.UpdateHandler(OnUpdateViewToolbar));
            m_uiCommands.Add(uiCommand.CommandKey, uiCommand);
            
            uiCommand = new UICommand("VIEW_PROPWINDOW", mnuViewPropertiesWindow, null, new UICommand.ExecuteHandler(OnViewPropertiesWindow), 
                new UICommand.UpdateHandler(OnUpdateViewPropertiesWindow));
            m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

            uiCommand = new UICommand("VIEW_TOOLBOX", mnuViewToolbox, null, new UICommand.ExecuteHandler(OnViewToolbox), 
                new UICommand.UpdateHandler(OnUpdateViewToolbox));
            m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

            // Buttons[5] and Buttons[6] are the Run and Design toggle buttons; index 4 is the
            // separator.
            uiCommand = new UICommand("MODE_RUN", mnuModeRun, m_toolbar.Buttons[5], new UICommand.ExecuteHandler(OnModeRun), 
                new UICommand.UpdateHandler(OnUpdateModeRun));
            m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

            uiCommand = new UICommand("MODE_DESIGN", mnuModeDesign, m_toolbar.Buttons[6], new UICommand.ExecuteHandler(OnModeDesign), 
                new UICommand.UpdateHandler(OnUpdateModeDesign));
            m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

            uiCommand = new UICommand("HELP_ABOUT", mnuHelpAbout, null, new UICommand.ExecuteHandler(OnHelpAbout), 
                new UICommand.UpdateHandler(OnUpdateHelpAbout));
            m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

            Application.Idle += new EventHandler(OnIdle);
        }

        #region Begin Menu Handlers

        /// <summary>
        /// Creates and numbers a new designer child, then applies the current toolbox selection so
        /// the new form starts with the same tool.
        /// </summary>
        private void OnFileNew(UICommand cmd)
        {
            frmDesigner frm = new frmDesigner();
            frm.MdiParent = this;
            frm.New(m_newFormCounter++);

            UpdateCurrentTool(frm.Designer);
        }

        /// <summary>
        /// FilterIndex is 1-based, so 1 preselects the layout (*.xml) filter. Nothing is created if
        /// the dialog is cancelled.
        /// </summary>
        private void OnFileOpen(UICommand cmd)
        {
            m_dlgOpenFile.Filter = "Layout Files (*.xml)|*.xml|All files (*.*)|*.*";
            m_dlgOpenFile.FilterIndex = 1;
            DialogResult result = m_dlgOpenFile.ShowDialog(this);
            if (result == DialogResult.OK)
            {
                string filename = m_dlgOpenFile.FileName;
                frmDesigner frm = new frmDesigner();
                frm.MdiParent = this;
                frm.LoadLayout(filename, true);
            }
        }

        /// <summary>
        /// Closing goes through the child's own Close, so any closing logic in frmDesigner applies.
        /// </summary>
        private void OnFileClose(UICommand cmd)
        {
            if (this.ActiveMdiChild != null)
            {
                frmDesigner frm = this.ActiveMdiChild as frmDesigner;
                frm.Close();
            }
        }

        /// <summary>
        /// Returns false when the user cancels, or chooses Yes but the save leaves the form dirty.
        /// It returns true when the form is clean or the user declines to save.
        /// </summary>
        public bool CanCloseForm(frmDesigner frm)
        {
            if (frm.IsDirty)
            {
                DialogResult result = MessageBox.Show(this, frm.FileTitle + " has been modified, save?", "Form Designer", 
                    MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
                if (result == DialogResult.Cancel)
                    return false;
                if (result == DialogResult.Yes)
                {
                    // OnFileSave works on the active MDI child, so frm is activated first. If the
                    // save did not clear the dirty flag, because the dialog was cancelled, the close
                    // is refused.
                    frm.Activate();
                    OnFileSave(null);
                    if (frm.IsDirty)
                        return false;
                }
            }
            return true;
        }

        private void OnUpdateFileClose(UICommand cmd)
        {
            cmd.Enabled = (ActiveFormDesigner != null);
        }

        /// <summary>
        /// A form with no file name yet falls through to Save As. When called with a null cmd, the
        /// null is just passed on, because neither save method reads it.
        /// </summary>
        private void OnFileSave(UICommand cmd)
        {
            frmDesigner frm = this.ActiveMdiChild as frmDesigner;
            if (frm != null)
            {
                if (frm.Filename != null)
                    frm.Save();
                else
                    OnFileSaveAs(cmd);
            }
        }

        /// <summary>
        /// Save is enabled only while the active designer reports unsaved changes; it is disabled
        /// with no designer child.
        /// </summary>
        private void OnUpdateFileSave(UICommand cmd)
        {
            frmDesigner frm = this.ActiveMdiChild as frmDesigner;
            if (frm != null)
                cmd.Enabled = frm.IsDirty;
            else
                cmd.Enabled = false;
        }

        /// <summary>
        /// Does nothing when the dialog is cancelled, because GetSaveAsFilename then returns null
        /// and the form keeps its dirty state.
        /// </summary>
        private void OnFileSaveAs(UICommand cmd)
        {
            frmDesigner frm = this.ActiveMdiChild as frmDesigner;
            if (frm != null)
            {
                string filename = GetSaveAsFilename();
                if (filename != null)
                    frm.SaveAs(filename);
            }
        }

        private void OnUpdateFileSaveAs(UICommand cmd)
        {
            frmDesigner frm = this.ActiveMdiChild as frmDesigner;
            if (frm != null)
                cmd.Enabled = true;
            else
                cmd.Enabled = false;
        }

        /// <summary>
        /// Visits every MDI child and saves only the dirty designers. Each untitled one opens its
        /// own Save dialog, and cancelling one skips it while the loop goes on. The else belongs to
        /// the inner file-name check.
        /// </summary>
        private void OnFileSaveAll(UICommand cmd)
        {
            foreach (Form child in MdiChildren)
            {
                frmDesigner frm = child as frmDesigner;
                if (frm != null && frm.IsDirty)
                    if (frm.Filename != null)
                        frm.Save();
                    else
                    {
                        string filename = GetSaveAsFilename();
                        if (filename != null)
                            frm.SaveAs(filename);
                    }
            }
        }

        /// <summary>
        /// Enabled when at least one designer child is dirty; for example, three open forms with
        /// one unsaved one enable it.
        /// </summary>
        private void OnUpdateFileSaveAll(UICommand cmd)
        {
            bool enable = false;
            foreach (Form child in MdiChildren)
            {
                frmDesigner frm = child as frmDesigner;
                if (frm != null && frm.IsDirty)
                    enable = true;
            }
            cmd.Enabled = enable;
        }

        private void OnFileExit(UICommand cmd)
        {
            this.Close();
        }

        // menu handlers for VIEW commands 
        private void OnViewStatusbar(UICommand cmd)
        {
            m_statubar.Visible = !m_statubar.Visible;
        }

        private void OnUpdateViewStatusbar(UICommand cmd)
        {
            cmd.Checked = m_statubar.Visible;
        }

        private void OnViewToolbar(UICommand cmd)
        {
            m_toolbar.Visible = !m_toolbar.Visible;
        }

        private void OnUpdateViewToolbar(UICommand cmd)
        {
            cmd.Checked = m_toolbar.Visible;
        }

        /// <summary>
        /// Setting the checkbox also fires its CheckedChanged handler, which makes the panel
        /// visible as well. Both the panel and the preference flag therefore end up shown.
        /// </summary>
        private void OnViewPropertiesWindow(UICommand cmd)
        {
            m_PropertyWindowBg.Visible = true;
            m_chkPropertyWindow.Checked = true;
        }

        /// <summary>
        /// Disabled in Run mode, since the panels are hidden there; with no designer open the
        /// command stays available.
        /// </summary>
        private void OnUpdateViewPropertiesWindow(UICommand cmd)
        {
            if (ActiveFormDesigner != null)
                cmd.Enabled = (ActiveFormDesigner.Mode == ModeOption.Design);
            else
                cmd.Enabled = true;
        }

        private void OnViewToolbox(UICommand cmd)
        {
            m_toolBoxBg.Visible = true;
            m_chkToolbox.Checked = true;
        }

        private void OnUpdateViewToolbox(UICommand cmd)
        {
            if (ActiveFormDesigner != null)
                cmd.Enabled = (ActiveFormDesigner.Mode == ModeOption.Design);
            else
                cmd.Enabled = true;
        }

        /// <summary>
        /// Assumes an active designer, which OnUpdateModeDesign reflects by setting Enabled false
        /// when there is none. Panels are restored from the header checkboxes rather than forced
        /// visible.
        /// </summary>
        private void OnModeDesign(UICommand cmd)
        {
            ActiveFormDesigner.Mode = ModeOption.Design;

            m_toolBoxBg.Visible = m_chkToolbox.Checked;
            m_PropertyWindowBg.Visible = m_chkPropertyWindow.Checked;
        }

        private void OnUpdateModeDesign(UICommand cmd)
        {
            if (ActiveFormDesigner != null)
            {
                cmd.Enabled = true;
                cmd.Checked = (ActiveFormDesigner.Mode == ModeOption.Design);
            }
            else
            {
                cmd.Enabled = false;
                cmd.Checked = false;
            }
        }

        /// <summary>
        /// Hides both panels without touching the checkboxes, so OnModeDesign can later restore the
        /// user's previous choice.
        /// </summary>
        private void OnModeRun(UICommand cmd)
        {
            ActiveFormDesigner.Mode = ModeOption.Run;

            m_toolBoxBg.Visible = false;
            m_PropertyWindowBg.Visible = false;
        }

        /// <summary>
        /// The Checked value mirrors the active designer's mode, so the Run and Design toggles
        /// behave as a radio pair per child.
        /// </summary>
        private void OnUpdateModeRun(UICommand cmd)
        {
            if (ActiveFormDesigner != null)
            {
                cmd.Enabled = true;
                cmd.Checked = (ActiveFormDesigner.Mode == ModeOption.Run);
            }
            else
            {
                cmd.Enabled = false;
                cmd.Checked = false;
            }
        }

        /// <summary>
        /// Acts only on the active designer child and calls its SetToolTip.
        /// </summary>
        private void OnHelpAbout(UICommand cmd)
        {
            frmDesigner frm = this.ActiveMdiChild as frmDesigner;
            if (frm != null)
                frm.SetToolTip();
        }

        private void OnUpdateHelpAbout(UICommand cmd)
        {
            cmd.Enabled = (ActiveFormDesigner != null);
        }

        /// <summary>
        /// Null when no MDI child is active or the active child is not a frmDesigner. Update
        /// handlers use it to disable commands.
        /// </summary>
        private FormDesigner ActiveFormDesigner
        {
            get
            {
                frmDesigner frm = this.ActiveMdiChild as frmDesigner;
                if (frm != null)
                    return frm.Designer;
                return null;
            }
        }
        #endregion

        #region Save File Support

        /// <summary>
        /// Shared by Save As and Save All. It returns the chosen path, or null when the dialog is
        /// not confirmed with OK.
        /// </summary>
        public string GetSaveAsFilename()
        {
            m_dlgSaveFile.Filter = "Layout Files (*.xml)|*.xml|All files (*.*)|*.*";
            m_dlgSaveFile.FilterIndex = 1;
            DialogResult result = m_dlgSaveFile.ShowDialog(this);
            if (result == DialogResult.OK)
                return m_dlgSaveFile.FileName;

            return null;
        }
        #endregion

        #region Edit Menu handlers

        /// <summary>
        /// Runs each time the message loop goes idle, so command states are recomputed often;
        /// update handlers should stay cheap. Entries whose value is not a UICommand are skipped.
        /// </summary>
        private void OnIdle(object sender, EventArgs args)
        {
            System.Collections.IEnumerator iterator = m_uiCommands.GetEnumerator();
            while (iterator.MoveNext())
            {
                System.Collections.DictionaryEntry entry = (DictionaryEntry)iterator.Current;
                UICommand uiCommand = entry.Value as UICommand;
                if (uiCommand != null)
                    uiCommand.ProcessUpdates();
            }
        }

        /// <summary>
        /// Exposes the shared property grid so code outside this form can point it at a selected
        /// object.
        /// </summary>
        public PropertyGrid PropertyGrid
        {
            get
            {
                return m_propertyGrid;
            }
        }

        /// <summary>
        /// Reads and writes the text of the property panel's header checkbox.
        /// </summary>
        public string PropertyGridCaption
        {
            get
            {
                return m_chkPropertyWindow.Text;
            }
            set
            {
                m_chkPropertyWindow.Text = value;
            }
        }
        #endregion

        #region Toolbox Section

        /// <summary>
        /// A type without a ToolboxBitmapAttribute gets no image added, so later images still line
        /// up with the Images count. For example, if CButton has one, it gets image index 0.
        /// </summary>
        private void PopupateToolbox()
        {
            foreach (Type type in m_toolTypes)
            {
                Bitmap bitmap = null;

                ListViewItem listItem = new ListViewItem();

                m_toolBox.SmallImageList = m_toolboxIcons;
                if (type != null)
                {
                    ToolboxBitmapAttribute attr =
                        TypeDescriptor.GetAttributes(type)[typeof(ToolboxBitmapAttribute)] as ToolboxBitmapAttribute;
                
                    if (attr != null)
                    {
                        // GetImage can return null (Mono does for every framework type); a
                        // blank image keeps the item's index in step.
                        bitmap = (Bitmap)attr.GetImage(type) ?? new Bitmap(16, 16);
                        
                        m_toolboxIcons.Images.Add(bitmap);
                        // The index is taken right after Add, so it is the position of this type's
                        // bitmap in the list.
                        listItem.ImageIndex = m_toolboxIcons.Images.Count - 1;
                    }
                    listItem.Text = type.Name;
                    listItem.Tag = type;
                }
                else
                {
                    // The null entry is the selection tool; its null Tag later clears the
                    // designer's current tool type.
                    listItem.Text = "Pointer";
                    listItem.Tag = null;
                }

                m_toolBox.Items.Add(listItem);
            }
        }

        /// <summary>
        /// MultiSelect is false, so SelectedItems[0] is the only selection. No selection, or the
        /// Pointer item, sets the tool type to null.
        /// </summary>
        private void UpdateCurrentTool(FormDesigner designer)
        {
            if (m_toolBox.SelectedItems.Count > 0)
            {
                ListViewItem listItem = m_toolBox.SelectedItems[0];
                if (listItem.Tag != null)
                    designer.CurrentToolType = listItem.Tag as Type;
                else
                    designer.CurrentToolType = null;
            }
            else
                designer.CurrentToolType = null;
        }

        /// <summary>
        /// Selects item 0, the Pointer entry, which exists because m_toolTypes starts with null.
        /// </summary>
        public void ClearToolboxSelection()
        {
            m_toolBox.Items[0].Selected = true;
        }

        /// <summary>
        /// The header checkbox is the only direct way to hide a panel; the View commands only show
        /// it.
        /// </summary>
        private void m_chkToolbox_CheckedChanged(object sender, EventArgs e)
        {
            m_toolBoxBg.Visible = m_chkToolbox.Checked;
        }

        private void m_chkPropertyWindow_CheckedChanged(object sender, EventArgs e)
        {
            m_PropertyWindowBg.Visible = m_chkPropertyWindow.Checked;
        }

        /// <summary>
        /// Applies the choice only to the active designer; other open designers keep the tool they
        /// last received.
        /// </summary>
        private void m_toolBox_Click(object sender, EventArgs e)
        {
            if (ActiveFormDesigner != null)
                UpdateCurrentTool(ActiveFormDesigner);
        }
#endregion

        /// <summary>
        /// A panel shows only when its checkbox is checked and the newly active child is designing.
        /// Activation of a non-designer child leaves the panels unchanged.
        /// </summary>
        private void frmMDI_MdiChildActivate(object sender, EventArgs e)
        {
            frmDesigner frm = this.ActiveMdiChild as frmDesigner;
            if (frm != null)
            {
                m_toolBoxBg.Visible = m_chkToolbox.Checked && frm.Designing;
                m_PropertyWindowBg.Visible = m_chkPropertyWindow.Checked && frm.Designing;
            }
        }

        /// <summary>
        /// Creates Hi.vbs in the startup folder only when it does not exist, so an existing copy is
        /// left as is. The one-line script is written as ASCII bytes.
        /// </summary>
        private void frmMDI_Load(object sender, EventArgs e)
        {
            if (!File.Exists(Application.StartupPath + "\\Hi.vbs"))
            {
                // File.Create opens the file for writing; the stream is closed after the single
                // write.
                FileStream stream = File.Create(Application.StartupPath + @"\Hi.vbs");

                string script = "MsgBox \"Hi!\"";
                Byte[] bytes = Encoding.ASCII.GetBytes(script);
                stream.Write(bytes, 0, bytes.Length);
                stream.Close();
                stream = null;
            }
        }
    }
}
