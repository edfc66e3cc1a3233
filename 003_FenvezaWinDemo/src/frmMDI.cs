/*
 * Runs the form-designer demo as an MDI frame: Main starts it, and the constructor builds the
 * menus, the docked toolbox and property panels, a table of UICommand objects and the toolbox
 * list. Each UICommand binds a menu item to an execute handler and, for some, an update handler
 * that sets its Enabled and Checked state from the active designer window. On every
 * Application.Idle the frame asks each command to process its updates, so menu state follows
 * whichever child is active. Designer children come from File New and Open, the toolbox hands its
 * selected Type to the active child's designer, and the Mode commands and child activation decide
 * whether the side panels show.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using Fenveza.Win.Designer;
using FormDesignerVBDemo;

namespace Fenveza.Win.Demo
{
	/// <summary>
	/// MDI frame that hosts the form designer windows: toolbox, property panel and the File,
	/// Process, Window and Help menus.
	/// </summary>
	public class frmMDI : System.Windows.Forms.Form
	{
		private System.Windows.Forms.MainMenu m_mainMenu;
		private System.Windows.Forms.MenuItem mnuFile;
		private System.Windows.Forms.MenuItem mnuFileNew;
		private System.Windows.Forms.MenuItem mnuFileOpen;
		private System.Windows.Forms.MenuItem mnuFileClose;
		private System.Windows.Forms.MenuItem menuItem1;
		private System.Windows.Forms.MenuItem mnuFileSave;
		private System.Windows.Forms.MenuItem mnuFileSaveAs;
		private System.Windows.Forms.MenuItem menuItem2;
		private System.Windows.Forms.MenuItem mnuFileExit;
		private System.Windows.Forms.MenuItem mnuProcess;
		private System.Windows.Forms.MenuItem mnuMode;
		private System.Windows.Forms.MenuItem mnuModeDesigner;
		private System.Windows.Forms.MenuItem mnuModePreview;
		private System.Windows.Forms.MenuItem mnuWindow;
		private System.Windows.Forms.MenuItem mnuHelp;
		private System.Windows.Forms.MenuItem mnuHelpAbout;
		private System.Windows.Forms.OpenFileDialog m_dlgOpenFile;
		private System.Windows.Forms.SaveFileDialog m_dlgSaveFile;
		private System.Windows.Forms.Panel m_toolBoxBg;
		private System.Windows.Forms.ListView m_toolBox;
		private System.Windows.Forms.Label m_lblToolbox;
		private System.Windows.Forms.Splitter m_toolBoxSplitter;
		private System.Windows.Forms.Panel m_PropertyWindowBg;
		private System.Windows.Forms.Label m_lblPropertyWindow;
		private System.Windows.Forms.PropertyGrid m_propertyGrid;
		private System.Windows.Forms.Splitter m_propWindowSplitter;
		/// <summary>
		/// Keyed by each command's CommandKey string; Hashtable.Add throws on a repeated key, so
		/// every key registered below must differ.
		/// </summary>
		private Hashtable m_uiCommands;
		/// <summary>
		/// Handed to New and then incremented, so the first new window gets 1 and the next 2;
		/// closing windows never lowers it.
		/// </summary>
		private int m_newFormCounter = 1;

		/// <summary>
		/// Index 0 is the "Pointer" entry; the others are the VB demo's toolbox types, in its order.
		/// </summary>
		private Type[] m_toolTypes = new Type[] { null, typeof(Label), typeof(LinkLabel), typeof(Button), typeof(TextBox), typeof(CheckBox), typeof(RadioButton), typeof(GroupBox), typeof(PictureBox), typeof(Panel), typeof(DataGrid), typeof(ListBox), typeof(CheckedListBox), typeof(ComboBox), typeof(ListView), typeof(TreeView), typeof(TabControl), typeof(DateTimePicker), typeof(MonthCalendar), typeof(HScrollBar), typeof(VScrollBar), typeof(Timer), typeof(Splitter), typeof(DomainUpDown), typeof(NumericUpDown), typeof(TrackBar), typeof(ProgressBar), typeof(RichTextBox), typeof(ImageList), typeof(HelpProvider), typeof(ToolTip), typeof(ToolBar), typeof(StatusBar), typeof(UserControl), typeof(NotifyIcon), typeof(OpenFileDialog), typeof(SaveFileDialog), typeof(FontDialog), typeof(ColorDialog), typeof(PrintDialog), typeof(PrintPreviewDialog), typeof(PrintPreviewControl), typeof(ErrorProvider), typeof(System.Drawing.Printing.PrintDocument), typeof(PageSetupDialog) };

		public frmMDI()
		{
			// Must run first: the command registrations take menu items, and PopulateToolbox fills
			// the list view, all of which InitializeComponent creates.
			InitializeComponent();
			InitializeUICommandManager();
			PopulateToolbox();
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.m_mainMenu = new System.Windows.Forms.MainMenu();
			this.mnuFile = new System.Windows.Forms.MenuItem();
			this.mnuFileNew = new System.Windows.Forms.MenuItem();
			this.mnuFileOpen = new System.Windows.Forms.MenuItem();
			this.mnuFileClose = new System.Windows.Forms.MenuItem();
			this.menuItem1 = new System.Windows.Forms.MenuItem();
			this.mnuFileSave = new System.Windows.Forms.MenuItem();
			this.mnuFileSaveAs = new System.Windows.Forms.MenuItem();
			this.menuItem2 = new System.Windows.Forms.MenuItem();
			this.mnuFileExit = new System.Windows.Forms.MenuItem();
			this.mnuProcess = new System.Windows.Forms.MenuItem();
			this.mnuMode = new System.Windows.Forms.MenuItem();
			this.mnuModeDesigner = new System.Windows.Forms.MenuItem();
			this.mnuModePreview = new System.Windows.Forms.MenuItem();
			this.mnuWindow = new System.Windows.Forms.MenuItem();
			this.mnuHelp = new System.Windows.Forms.MenuItem();
			this.mnuHelpAbout = new System.Windows.Forms.MenuItem();
			this.m_dlgOpenFile = new System.Windows.Forms.OpenFileDialog();
			this.m_dlgSaveFile = new System.Windows.Forms.SaveFileDialog();
			this.m_toolBoxBg = new System.Windows.Forms.Panel();
			this.m_toolBox = new System.Windows.Forms.ListView();
			this.m_lblToolbox = new System.Windows.Forms.Label();
			this.m_toolBoxSplitter = new System.Windows.Forms.Splitter();
			this.m_PropertyWindowBg = new System.Windows.Forms.Panel();
			this.m_propertyGrid = new System.Windows.Forms.PropertyGrid();
			this.m_lblPropertyWindow = new System.Windows.Forms.Label();
			this.m_propWindowSplitter = new System.Windows.Forms.Splitter();
			this.m_toolBoxBg.SuspendLayout();
			this.m_PropertyWindowBg.SuspendLayout();
			this.SuspendLayout();
			// 
			// m_mainMenu
			// 
			this.m_mainMenu.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					   this.mnuFile,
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
																					this.menuItem1,
																					this.mnuFileSave,
																					this.mnuFileSaveAs,
																					this.menuItem2,
																					this.mnuFileExit});
			this.mnuFile.Text = "&File";
			this.mnuFileNew.Index = 0;
			this.mnuFileNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN;
			this.mnuFileNew.Text = "&New";
			this.mnuFileOpen.Index = 1;
			this.mnuFileOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO;
			this.mnuFileOpen.Text = "&Open...";
			this.mnuFileClose.Index = 2;
			this.mnuFileClose.Text = "&Close";
			this.menuItem1.Index = 3;
			this.menuItem1.Text = "-";
			this.mnuFileSave.Index = 4;
			this.mnuFileSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS;
			this.mnuFileSave.Text = "&Save";
			this.mnuFileSaveAs.Index = 5;
			this.mnuFileSaveAs.Text = "Save &As...";
			this.menuItem2.Index = 6;
			this.menuItem2.Text = "-";
			this.mnuFileExit.Index = 7;
			this.mnuFileExit.Text = "E&xit";
			// 
			// mnuProcess
			// 
			this.mnuProcess.Index = 1;
			this.mnuProcess.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					   this.mnuMode});
			this.mnuProcess.Text = "&Process";
			this.mnuMode.Index = 0;
			this.mnuMode.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					this.mnuModeDesigner,
																					this.mnuModePreview});
			this.mnuMode.Text = "&Mode";
			this.mnuModeDesigner.Index = 0;
			this.mnuModeDesigner.RadioCheck = true;
			this.mnuModeDesigner.Text = "&Designer";
			this.mnuModePreview.Index = 1;
			this.mnuModePreview.RadioCheck = true;
			this.mnuModePreview.Text = "&Preview";
			// 
			// mnuWindow
			// 
			this.mnuWindow.Index = 2;
			this.mnuWindow.MdiList = true;
			this.mnuWindow.Text = "&Window";
			// 
			// mnuHelp
			// 
			this.mnuHelp.Index = 3;
			this.mnuHelp.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					this.mnuHelpAbout});
			this.mnuHelp.Text = "&Help";
			this.mnuHelpAbout.Index = 0;
			this.mnuHelpAbout.Text = "&About";
			// 
			// m_toolBoxBg
			// 
			this.m_toolBoxBg.Controls.AddRange(new System.Windows.Forms.Control[] {
																					  this.m_toolBox,
																					  this.m_lblToolbox});
			this.m_toolBoxBg.Dock = System.Windows.Forms.DockStyle.Left;
			this.m_toolBoxBg.Name = "m_toolBoxBg";
			this.m_toolBoxBg.Size = new System.Drawing.Size(136, 426);
			this.m_toolBoxBg.TabIndex = 0;
			this.m_toolBox.BackColor = System.Drawing.SystemColors.Control;
			this.m_toolBox.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.m_toolBox.Dock = System.Windows.Forms.DockStyle.Fill;
			this.m_toolBox.FullRowSelect = true;
			this.m_toolBox.HideSelection = false;
			this.m_toolBox.MultiSelect = false;
			this.m_toolBox.Name = "m_toolBox";
			this.m_toolBox.TabIndex = 1;
			this.m_toolBox.View = System.Windows.Forms.View.List;
			this.m_toolBox.Click += new System.EventHandler(this.m_toolBox_Click);
			this.m_lblToolbox.BackColor = System.Drawing.SystemColors.ActiveCaption;
			this.m_lblToolbox.Dock = System.Windows.Forms.DockStyle.Top;
			this.m_lblToolbox.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.m_lblToolbox.Name = "m_lblToolbox";
			this.m_lblToolbox.Size = new System.Drawing.Size(136, 16);
			this.m_lblToolbox.Text = "Toolbox";
			this.m_lblToolbox.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// m_toolBoxSplitter
			// 
			this.m_toolBoxSplitter.Name = "m_toolBoxSplitter";
			this.m_toolBoxSplitter.Size = new System.Drawing.Size(5, 426);
			this.m_toolBoxSplitter.TabStop = false;
			// 
			// m_PropertyWindowBg
			// 
			this.m_PropertyWindowBg.Controls.AddRange(new System.Windows.Forms.Control[] {
																							 this.m_propertyGrid,
																							 this.m_lblPropertyWindow});
			this.m_PropertyWindowBg.Dock = System.Windows.Forms.DockStyle.Right;
			this.m_PropertyWindowBg.Name = "m_PropertyWindowBg";
			this.m_PropertyWindowBg.Size = new System.Drawing.Size(200, 426);
			this.m_PropertyWindowBg.TabIndex = 2;
			this.m_propertyGrid.Dock = System.Windows.Forms.DockStyle.Fill;
			this.m_propertyGrid.Name = "m_propertyGrid";
			this.m_propertyGrid.TabIndex = 1;
			this.m_lblPropertyWindow.BackColor = System.Drawing.SystemColors.ActiveCaption;
			this.m_lblPropertyWindow.Dock = System.Windows.Forms.DockStyle.Top;
			this.m_lblPropertyWindow.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.m_lblPropertyWindow.Name = "m_lblPropertyWindow";
			this.m_lblPropertyWindow.Size = new System.Drawing.Size(200, 16);
			this.m_lblPropertyWindow.Text = "Property Window";
			this.m_lblPropertyWindow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// m_propWindowSplitter
			// 
			this.m_propWindowSplitter.Dock = System.Windows.Forms.DockStyle.Right;
			this.m_propWindowSplitter.Name = "m_propWindowSplitter";
			this.m_propWindowSplitter.Size = new System.Drawing.Size(5, 426);
			this.m_propWindowSplitter.TabStop = false;
			// 
			// frmMDI
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(744, 465);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.m_toolBoxSplitter,
																		  this.m_toolBoxBg,
																		  this.m_propWindowSplitter,
																		  this.m_PropertyWindowBg});
			this.IsMdiContainer = true;
			this.Menu = this.m_mainMenu;
			this.Name = "frmMDI";
			this.Text = "Form Designer CSharp Demo Application";
			this.MdiChildActivate += new System.EventHandler(this.frmMDI_MdiChildActivate);
			this.m_toolBoxBg.ResumeLayout(false);
			this.m_PropertyWindowBg.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion

		/// <summary>
		/// Windows Forms and its common dialogs need a single-threaded apartment on the UI thread.
		/// </summary>
		[STAThread]
		static void Main()
		{
			Application.Run(new frmMDI());
		}

		private void InitializeUICommandManager()
		{
			m_uiCommands = new Hashtable();
			UICommand uiCommand;

			uiCommand = new UICommand("FILE_NEW", mnuFileNew, null, new UICommand.ExecuteHandler(OnFileNew), null);
			m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

			uiCommand = new UICommand("FILE_OPEN", mnuFileOpen, null, new UICommand.ExecuteHandler(OnFileOpen), null);
			m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

			uiCommand = new UICommand("FILE_CLOSE", mnuFileClose, null, new UICommand.ExecuteHandler(OnFileClose),
				new UICommand.UpdateHandler(OnUpdateActiveDesigner));
			m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

			uiCommand = new UICommand("FILE_SAVE", mnuFileSave, null, new UICommand.ExecuteHandler(OnFileSave),
				new UICommand.UpdateHandler(OnUpdateFileSave));
			m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

			uiCommand = new UICommand("FILE_SAVEAS", mnuFileSaveAs, null, new UICommand.ExecuteHandler(OnFileSaveAs),
				new UICommand.UpdateHandler(OnUpdateActiveDesigner));
			m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

			uiCommand = new UICommand("FILE_EXIT", mnuFileExit, null, new UICommand.ExecuteHandler(OnFileExit), null);
			m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

			uiCommand = new UICommand("MODE_DESIGNER", mnuModeDesigner, null, new UICommand.ExecuteHandler(OnModeDesigner),
				new UICommand.UpdateHandler(OnUpdateModeDesigner));
			m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

			uiCommand = new UICommand("MODE_PREVIEW", mnuModePreview, null, new UICommand.ExecuteHandler(OnModePreview),
				new UICommand.UpdateHandler(OnUpdateModePreview));
			m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

			// The update handler disables this item while no designer window is active, since
			// OnHelpAbout calls into ActiveDesignerForm without a null check.
			uiCommand = new UICommand("HELP_ABOUT", mnuHelpAbout, null, new UICommand.ExecuteHandler(OnHelpAbout),
				new UICommand.UpdateHandler(OnUpdateActiveDesigner));
			m_uiCommands.Add(uiCommand.CommandKey, uiCommand);

			// Idle is raised each time the message queue empties, so menu state is refreshed often
			// without wiring every event that could change it.
			Application.Idle += new EventHandler(OnIdle);
		}

		#region Menu handlers

		private void OnFileNew(UICommand cmd)
		{
			frmDesigner frm = new frmDesigner();
			frm.MdiParent = this;
			// Post-increment passes the current count, then raises it for the next window.
			frm.New(m_newFormCounter++);
			// Passes the toolbox's current choice to the new window's designer, so a tool picked
			// before File New applies at once.
			UpdateCurrentTool(frm.Designer);
		}

		private void OnFileOpen(UICommand cmd)
		{
			m_dlgOpenFile.Filter = "Layout Files (*.xml)|*.xml|All files (*.*)|*.*";
			// FilterIndex counts from 1, so 1 selects the Layout Files entry.
			m_dlgOpenFile.FilterIndex = 1;
			if (m_dlgOpenFile.ShowDialog(this) == DialogResult.OK)
			{
				frmDesigner frm = new frmDesigner();
				frm.MdiParent = this;
				frm.LoadLayout(m_dlgOpenFile.FileName, true);
			}
		}

		private void OnFileClose(UICommand cmd)
		{
			// The as cast gives null when no child is active or the active one is not a designer
			// window; then nothing is closed.
			frmDesigner frm = this.ActiveMdiChild as frmDesigner;
			if (frm != null)
				frm.Close();
		}

		/// <summary>
		/// Returns false when the user cancels, or when a requested save leaves the form dirty.
		/// </summary>
		public bool CanCloseForm(frmDesigner frm)
		{
			// A form with no unsaved changes closes without a prompt.
			if (frm.IsDirty)
			{
				DialogResult result = MessageBox.Show(this, frm.FileTitle + " has been modified, save?", "Form Designer",
					MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
				if (result == DialogResult.Cancel)
					return false;
				if (result == DialogResult.Yes)
				{
					// OnFileSave works on the active window, so frm is activated first.
					frm.Activate();
					OnFileSave(null);
					// If the Save As dialog was cancelled nothing was saved, so checking IsDirty
					// again, rather than the dialog result, refuses the close in that case too.
					if (frm.IsDirty)
						return false;
				}
			}
			return true;
		}

		private void OnFileSave(UICommand cmd)
		{
			frmDesigner frm = this.ActiveMdiChild as frmDesigner;
			if (frm != null)
			{
				// A null Filename means the form has never been saved, so the user is asked for a
				// path through Save As.
				if (frm.Filename != null)
					frm.Save();
				else
					OnFileSaveAs(cmd);
			}
		}

		private void OnUpdateFileSave(UICommand cmd)
		{
			frmDesigner frm = this.ActiveMdiChild as frmDesigner;
			// Save is enabled only while the active window is a designer with unsaved changes.
			cmd.Enabled = (frm != null && frm.IsDirty);
		}

		private void OnFileSaveAs(UICommand cmd)
		{
			frmDesigner frm = this.ActiveMdiChild as frmDesigner;
			if (frm != null)
			{
				m_dlgSaveFile.Filter = "Layout Files (*.xml)|*.xml|All files (*.*)|*.*";
				m_dlgSaveFile.FilterIndex = 1;
				// SaveAs runs only on OK; a cancelled dialog leaves the form and its Filename
				// unchanged.
				if (m_dlgSaveFile.ShowDialog(this) == DialogResult.OK)
					frm.SaveAs(m_dlgSaveFile.FileName);
			}
		}

		private void OnFileExit(UICommand cmd)
		{
			this.Close();
		}

		private void OnModeDesigner(UICommand cmd)
		{
			// Design mode shows both side panels and preview hides them, the same rule
			// frmMDI_MdiChildActivate applies when another window becomes active.
			ActiveDesignerForm.Designing = true;
			m_toolBoxBg.Visible = true;
			m_PropertyWindowBg.Visible = true;
		}

		private void OnUpdateModeDesigner(UICommand cmd)
		{
			cmd.Enabled = (ActiveDesignerForm != null);
			// Designer and Preview test Designing and its negation, so at most one shows the radio
			// mark, and neither does while no designer window is active.
			cmd.Checked = (ActiveDesignerForm != null && ActiveDesignerForm.Designing);
		}

		private void OnModePreview(UICommand cmd)
		{
			ActiveDesignerForm.Designing = false;
			m_toolBoxBg.Visible = false;
			m_PropertyWindowBg.Visible = false;
		}

		private void OnUpdateModePreview(UICommand cmd)
		{
			cmd.Enabled = (ActiveDesignerForm != null);
			cmd.Checked = (ActiveDesignerForm != null && !ActiveDesignerForm.Designing);
		}

		private void OnHelpAbout(UICommand cmd)
		{
			ActiveDesignerForm.SetToolTip();
		}

		private void OnUpdateActiveDesigner(UICommand cmd)
		{
			cmd.Enabled = (ActiveDesignerForm != null);
		}

		private frmDesigner ActiveDesignerForm
		{
			get { return this.ActiveMdiChild as frmDesigner; }
		}

		/// <summary>
		/// Each update handler stands alone, since a Hashtable has no fixed order.
		/// </summary>
		private void OnIdle(object sender, EventArgs args)
		{
			foreach (DictionaryEntry entry in m_uiCommands)
				((UICommand)entry.Value).ProcessUpdates();
		}
		#endregion

		public PropertyGrid PropertyGrid
		{
			get { return m_propertyGrid; }
		}

		public string PropertyGridCaption
		{
			get { return m_lblPropertyWindow.Text; }
			set { m_lblPropertyWindow.Text = value; }
		}

		#region Toolbox Section

		private void PopulateToolbox()
		{
			foreach (Type type in m_toolTypes)
			{
				// The null entry at index 0 becomes the Pointer item; each Tag holds its Type, and
				// null for Pointer.
				ListViewItem listItem = new ListViewItem(type != null ? type.Name : "Pointer");
				listItem.Tag = type;
				m_toolBox.Items.Add(listItem);
			}
		}

		private void UpdateCurrentTool(FormDesigner designer)
		{
			// MultiSelect is off, so at most one item is selected; the as cast turns the Pointer's
			// null Tag into a null tool, the same as having no selection.
			if (m_toolBox.SelectedItems.Count > 0)
				designer.CurrentToolType = m_toolBox.SelectedItems[0].Tag as Type;
			else
				designer.CurrentToolType = null;
		}

		/// <summary>
		/// Selects the Pointer entry, item 0.
		/// </summary>
		public void ClearToolboxSelection()
		{
			// Item 0 is Pointer because PopulateToolbox adds items in m_toolTypes order; setting
			// Selected does not raise Click, so no designer's tool changes here.
			m_toolBox.Items[0].Selected = true;
		}

		private void m_toolBox_Click(object sender, EventArgs e)
		{
			// With no active designer the click only changes the list selection, which OnFileNew
			// later hands to the next new window.
			if (ActiveDesignerForm != null)
				UpdateCurrentTool(ActiveDesignerForm.Designer);
		}
		#endregion

		/// <summary>
		/// The panels show only while the newly active window is designing.
		/// </summary>
		private void frmMDI_MdiChildActivate(object sender, EventArgs e)
		{
			// When no child is active, or the active one is not a designer window, the panels keep
			// their current visibility.
			if (ActiveDesignerForm != null)
			{
				m_toolBoxBg.Visible = ActiveDesignerForm.Designing;
				m_PropertyWindowBg.Visible = ActiveDesignerForm.Designing;
			}
		}
	}
}
