/*
 * Drives the plain demo through its own menus, dialogs and panels. Each test opens a fresh main
 * window and disposes it through using, so the tests share no state. Within a test the steps run
 * in order, because each assertion depends on the windows, selections and files that the earlier
 * steps left behind.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Fenveza.Win.Demo;
using Fenveza.Win.Designer;
using Xunit;

namespace Demo.Tests
{
	/// <summary>
	/// What the plain C# demo does, through its own menus and windows.
	/// </summary>
	public class PlainTests
	{
		[Fact]
		public void FileCommandsSaveOpenAndPromptOnClose()
		{
			using (frmMDI mdi = Ui.Start<frmMDI>())
			{
				// Kept before any other window opens, so the caption and dirty checks still refer
				// to this window.
				frmDesigner frm = (frmDesigner)mdi.ActiveMdiChild;
				Ui.Place(mdi, "Button", 40, 30);
				Assert.True(Ui.Field<MenuItem>(mdi, "mnuFileSave").Enabled);
				string path = Ui.TempFile();
				// The save dialog's file name is preset, so OK writes the layout to a temporary
				// file.
				Ui.Field<SaveFileDialog>(mdi, "m_dlgSaveFile").FileName = path;
				Ui.Answer(DialogResult.OK, () => Ui.Click(mdi, "mnuFileSaveAs"));
				Assert.Equal("Form Designer - " + Path.GetFileName(path), frm.Text);
				Ui.Place(mdi, "Label", 40, 90);
				// The second save goes to the path already chosen, so no dialog answer is given
				// here.
				Ui.Click(mdi, "mnuFileSave");
				Assert.False(frm.IsDirty);
				// A window with nothing unsaved closes without a prompt.
				Ui.Click(mdi, "mnuFileClose");
				Assert.True(frm.IsDisposed);
				Ui.Field<OpenFileDialog>(mdi, "m_dlgOpenFile").FileName = path;
				Ui.Answer(DialogResult.OK, () => Ui.Click(mdi, "mnuFileOpen"));
				// The reopened layout holds the Button and the Label saved before.
				Assert.Equal(2, Ui.Designer(mdi).Controls.Count);
				// The Timer makes the reopened window dirty, and its name must later turn up in
				// the saved file.
				Ui.Place(mdi, "Timer", 200, 30);
				// Kept before New, because New changes which child is active.
				Form opened = mdi.ActiveMdiChild;
				Ui.Click(mdi, "mnuFileNew");
				((frmDesigner)mdi.ActiveMdiChild).SaveAs(Ui.TempFile());
				// The new window is saved once and then changed, so it is dirty but has its own
				// file.
				Ui.Place(mdi, "Button", 40, 30);
				// Yes saves the window being closed, also when another one is active (as on exit).
				Assert.Equal(Path.GetFileName(path) + " has been modified, save?", Ui.Answer(DialogResult.Yes, () => opened.Close()));
				Assert.True(opened.IsDisposed);
				// Answering Yes wrote the Timer into the first file.
				Assert.Contains("name=\"timer1\"", File.ReadAllText(path));
				Ui.Click(mdi, "mnuFileNew");
				// This leaves two dirty windows: the one saved once and a new one.
				Ui.Place(mdi, "Button", 40, 30);
				// Cancel at a prompt on exit keeps the program and every window open; no other window is asked.
				Assert.Single(Ui.Answers(() => Ui.Click(mdi, "mnuFileExit"), null, DialogResult.Cancel, DialogResult.No));
				Assert.True(mdi.Visible);
				Assert.Equal(2, mdi.MdiChildren.Length);
				Assert.All(mdi.MdiChildren, child => Assert.True(((frmDesigner)child).IsDirty));
				// With No at both prompts, each dirty window is asked once, nothing is saved, and
				// the program closes.
				Assert.Equal(2, Ui.Answers(() => Ui.Click(mdi, "mnuFileExit"), null, DialogResult.No, DialogResult.No).Length);
				Assert.True(mdi.IsDisposed || !mdi.Visible);
			}
		}

		[Fact]
		public void PlacedControlsAreSelectedAndNamedInThePanelCaption()
		{
			using (frmMDI mdi = Ui.Start<frmMDI>())
			{
				Control button = (Control)Ui.Place(mdi, "Button", 40, 30);
				Assert.Equal("Properties - button1", mdi.PropertyGridCaption);
				Assert.Same(button, mdi.PropertyGrid.SelectedObject);
				Ui.Place(mdi, "CheckBox", 40, 90);
				// With more than one control selected, the caption names no single control.
				Ui.Designer(mdi).SelectAllComponents();
				Assert.Equal("Property Window", mdi.PropertyGridCaption);
				// A point at 300,5 lies clear of both controls placed at x 40, so the surface
				// itself gets selected.
				Ui.MouseDownAt(Ui.Designer(mdi), 300, 5);
				Assert.Equal("Properties - FormDesigner", mdi.PropertyGridCaption);
			}
		}

		[Fact]
		public void TreeAndXmlTabsShowTheLayout()
		{
			using (frmMDI mdi = Ui.Start<frmMDI>())
			{
				Ui.Place(mdi, "Button", 40, 30);
				frmDesigner frm = (frmDesigner)mdi.ActiveMdiChild;
				TabControl tabs = Ui.Field<TabControl>(frm, "designerTab");
				tabs.SelectedTab = Ui.Field<TabPage>(frm, "treePage");
				// Each tab is selected before its contents are read.
				TreeNode root = Ui.Field<TreeView>(frm, "xmlTree").Nodes[0];
				Assert.Equal("Component: m_FormDesigner {" + typeof(FormDesigner).AssemblyQualifiedName + "}", root.Text);
				// button1 is the first node under the root's second child.
				Assert.Equal("Component: button1 {" + typeof(Button).AssemblyQualifiedName + "}", root.Nodes[1].Nodes[0].Text);
				tabs.SelectedTab = Ui.Field<TabPage>(frm, "xmlPage");
				Assert.Contains("name=\"button1\"", Ui.Field<TextBox>(frm, "txtLayoutXml").Text);
			}
		}

		[Fact]
		public void PreviewModeReportsClicksAndDesignerModeSelects()
		{
			using (frmMDI mdi = Ui.Start<frmMDI>())
			{
				Control button = (Control)Ui.Place(mdi, "Button", 40, 30);
				Ui.Click(mdi, "mnuModePreview");
				Assert.True(Ui.Field<MenuItem>(mdi, "mnuModePreview").Checked);
				// Preview mode leaves nothing selected.
				Assert.Equal(0, Ui.Designer(mdi).SelectionCount);
				Assert.Equal("Click event listener : " + button, Ui.Answer(DialogResult.OK, () => Ui.Raise(button, "OnClick", EventArgs.Empty)));
				Ui.Click(mdi, "mnuModeDesigner");
				// Back in designer mode, a mouse-down on the button selects it instead of running
				// it.
				Ui.MouseDownAt(button, 1, 1);
				Assert.Same(button, Ui.Designer(mdi).PrimarySelection);
			}
		}

		[Fact]
		public void CustomPropertiesAreWrittenAndReadBack()
		{
			using (frmMDI mdi = Ui.Start<frmMDI>())
			{
				frmDesigner frm = (frmDesigner)mdi.ActiveMdiChild;
				Ui.Place(mdi, "Button", 40, 30);
				string path = Ui.TempFile();
				frm.SaveAs(path);
				// Reloading prints the component's line before the form's.
				Assert.Equal(">>>>>>>> Component custom property restored." + Environment.NewLine + ">>>>>>>> Form custom property restored." + Environment.NewLine,
					Ui.ConsoleOutput(() => frm.LoadLayout(path, false)));
			}
		}

		[Fact]
		public void HelpAboutSetsTheToolTip()
		{
			using (frmMDI mdi = Ui.Start<frmMDI>())
			{
				// An empty window, and a ToolTip with no control: nothing happens.
				Ui.Click(mdi, "mnuHelpAbout");
				// A ToolTip alone has no control to attach a tip to.
				ToolTip tip = (ToolTip)Ui.Place(mdi, "ToolTip", 200, 30);
				Ui.Click(mdi, "mnuHelpAbout");
				Control button = (Control)Ui.Place(mdi, "Button", 40, 30);
				// Once a Button exists, About sets the ToolTip's text for it.
				Ui.Click(mdi, "mnuHelpAbout");
				Assert.Equal("gold digger", tip.GetToolTip(button));
			}
		}
	}
}
