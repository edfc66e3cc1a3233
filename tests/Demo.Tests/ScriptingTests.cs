/*
 * Drives the scripting demo through its menus, windows and property grid. Each test opens a fresh
 * main window and disposes it through using. The tests place scriptable controls, save and reopen
 * layouts, and edit scripts through the grid's Script row. They run those scripts in run mode,
 * where a MsgBox statement shows its text and a missing Sub ends in an error message. Within a
 * test the steps depend on earlier ones, so their order matters.
 */
using System;
using System.ComponentModel;
using System.Reflection;
using System.IO;
using System.Windows.Forms;
using Fenveza.Win.Demo.Scripting;
using Fenveza.Win.Demo.Scripting.Controls;
using Fenveza.Win.Designer;
using Xunit;

namespace Demo.Tests
{
	/// <summary>
	/// What the scripting demo does, through its own menus, windows and property grid.
	/// </summary>
	public class ScriptingTests
	{
		private static frmDesigner Active(frmMDI mdi)
		{
			// Gives null when no child window is active.
			return (frmDesigner)mdi.ActiveMdiChild;
		}

		/// <summary>
		/// Selects the control, then its Script row in the grid, and clicks the row's "..." button.
		/// </summary>
		private static string EditScript(frmMDI mdi, Control control, Func<Form, string> read)
		{
			PropertyGrid grid = mdi.PropertyGrid;
			// Selecting the control makes the grid show its properties.
			Ui.MouseDownAt(control, 1, 1);
			// Walks up from the selected row to the grid's root, whose children are the category
			// rows.
			GridItem root = grid.SelectedGridItem;
			while (root.Parent != null)
				root = root.Parent;
			// If no row is labelled Script, the selected row stays as it was. If several are, the
			// last one wins.
			foreach (GridItem category in root.GridItems)
				foreach (GridItem item in category.GridItems)
					if (item.Label == "Script")
						grid.SelectedGridItem = item;
			// The grid's view sits inside its border control.
			foreach (Control border in grid.Controls)
				foreach (Control view in border.Controls)
					if (view.GetType().Name == "PropertyGridView")
						return Ui.Answer(DialogResult.OK, () => view.GetType().GetMethod("DialogButtonClicked", BindingFlags.NonPublic | BindingFlags.Instance)
							.Invoke(view, new object[] { null, EventArgs.Empty }), read);
			// Null when no PropertyGridView is found one level inside the grid's child controls.
			return null;
		}

		[Fact]
		public void FileCommandsSaveOpenAndPromptOnClose()
		{
			using (frmMDI mdi = Ui.Start<frmMDI>())
			{
				frmDesigner frm = Active(mdi);
				Ui.Place(mdi, "CButton", 40, 30);
				string path = Ui.TempFile();
				Ui.Field<SaveFileDialog>(mdi, "m_dlgSaveFile").FileName = path;
				// This window has no file yet, so Save shows the save dialog.
				Ui.Answer(DialogResult.OK, () => Ui.Click(mdi, "mnuFileSave"));
				Assert.Equal("Form Designer - " + Path.GetFileName(path), frm.Text);
				Ui.Place(mdi, "CTextBox", 40, 90);
				// The caption ends in " * " once the window has unsaved changes.
				Assert.EndsWith(" * ", frm.Text);
				// Save All also saves this window, which clears its dirty state.
				Ui.Click(mdi, "mnuFileSaveAll");
				Assert.False(frm.IsDirty);
				Ui.Click(mdi, "mnuFileClose");
				Assert.True(frm.IsDisposed);
				Ui.Field<OpenFileDialog>(mdi, "m_dlgOpenFile").FileName = path;
				Ui.Answer(DialogResult.OK, () => Ui.Click(mdi, "mnuFileOpen"));
				Assert.Equal(2, Ui.Designer(mdi).Controls.Count);
				Ui.Place(mdi, "CCheckBox", 200, 30);
				// Cancel at the close prompt keeps the reopened window open and active.
				Assert.Equal(Path.GetFileName(path) + " has been modified, save?", Ui.Answer(DialogResult.Cancel, () => Ui.Click(mdi, "mnuFileClose")));
				frmDesigner opened = Active(mdi);
				Ui.Click(mdi, "mnuFileNew");
				// The new window is saved once and then changed, so it is dirty with its own file.
				Active(mdi).SaveAs(Ui.TempFile());
				Ui.Place(mdi, "CButton", 40, 30);
				// Yes saves the window being closed, also when another one is active (as on exit).
				Ui.Answer(DialogResult.Yes, () => opened.Close());
				Assert.True(opened.IsDisposed);
				// Yes wrote the check box into the first file.
				Assert.Contains("name=\"cCheckBox1\"", File.ReadAllText(path));
				Ui.Click(mdi, "mnuFileNew");
				Ui.Place(mdi, "CButton", 40, 30);
				// Cancel at a prompt on exit keeps the program and every window open; no other window is asked.
				Assert.Single(Ui.Answers(() => Ui.Click(mdi, "mnuFileExit"), null, DialogResult.Cancel, DialogResult.No));
				Assert.True(mdi.Visible);
				Assert.Equal(2, mdi.MdiChildren.Length);
				Assert.All(mdi.MdiChildren, child => Assert.True(((frmDesigner)child).IsDirty));
				// With No to both dirty windows, each is asked once and the program closes without
				// saving.
				Assert.Equal(2, Ui.Answers(() => Ui.Click(mdi, "mnuFileExit"), null, DialogResult.No, DialogResult.No).Length);
				Assert.True(mdi.IsDisposed || !mdi.Visible);
			}
		}

		[Fact]
		public void ScriptableControlsArePlacedAndEditedInTheGridNameIncluded()
		{
			using (frmMDI mdi = Ui.Start<frmMDI>())
			{
				CButton button = (CButton)Ui.Place(mdi, "CButton", 40, 30);
				Assert.IsType<CCheckBox>(Ui.Place(mdi, "CCheckBox", 40, 90));
				Assert.IsType<CTextBox>(Ui.Place(mdi, "CTextBox", 40, 150));
				Ui.MouseDownAt(button, 1, 1);
				Assert.Equal("Properties - cButton1", mdi.PropertyGridCaption);
				// Name must be browsable, and both Name and Text must take new values through
				// their descriptors, as the grid sets them.
				PropertyDescriptor name = TypeDescriptor.GetProperties(button)["Name"];
				Assert.True(name.IsBrowsable);
				name.SetValue(button, "okButton");
				TypeDescriptor.GetProperties(button)["Text"].SetValue(button, "OK");
				Assert.Equal("okButton", button.Name);
				Assert.Equal("OK", button.Text);
			}
		}

		[Fact]
		public void ScriptEditorIsSeededWithTheClickSubAndKeepsTheEditedText()
		{
			using (frmMDI mdi = Ui.Start<frmMDI>())
			{
				CButton button = (CButton)Ui.Place(mdi, "CButton", 40, 30);
				// The editor opens seeded with a Click Sub named after the control. Its lines are
				// joined by Environment.NewLine, and the MsgBox line is indented three spaces. The
				// text is changed before OK, and the button must keep that changed text.
				string seeded = EditScript(mdi, button, form =>
				{
					frmScriptEditor editor = (frmScriptEditor)form;
					string shown = editor.Script;
					editor.Script = shown.Replace("clicked.", "pressed.");
					return shown;
				});
				Assert.Equal("Sub cButton1_Click()" + Environment.NewLine + "   MsgBox \"cButton1 clicked.\"" + Environment.NewLine + "End Sub", seeded);
				Assert.Contains("MsgBox \"cButton1 pressed.\"", button.Script);
			}
		}

		[Fact]
		public void RenamingAControlRenamesItsClickSub()
		{
			using (frmMDI mdi = Ui.Start<frmMDI>())
			{
				CButton button = (CButton)Ui.Place(mdi, "CButton", 40, 30);
				// Opening the editor once seeds the script, so there is a Sub for the rename to
				// change.
				EditScript(mdi, button, form => null);
				TypeDescriptor.GetProperties(button)["Name"].SetValue(button, "okButton");
				Assert.StartsWith("Sub okButton_Click()", button.Script);
				// Only the Sub header follows the new name; the MsgBox text keeps the old one.
				Assert.Contains("MsgBox \"cButton1 clicked.\"", button.Script);
			}
		}

		[Fact]
		public void RunModeRunsTheClickSubOrShowsTheScriptError()
		{
			using (frmMDI mdi = Ui.Start<frmMDI>())
			{
				CButton button = (CButton)Ui.Place(mdi, "CButton", 40, 30);
				CCheckBox check = (CCheckBox)Ui.Place(mdi, "CCheckBox", 40, 90);
				EditScript(mdi, button, form => null);
				// This script has no cCheckBox1_Click Sub, so running it throws
				// MissingMethodException and an error message is shown.
				check.Script = "Sub other_Click()" + Environment.NewLine + "End Sub";
				Ui.Click(mdi, "mnuModeRun");
				Assert.Equal(ModeOption.Run, Ui.Designer(mdi).Mode);
				// The seeded Sub's MsgBox statement shows its text when the button is clicked.
				Assert.Equal("cButton1 clicked.", Ui.Answer(DialogResult.OK, () => Ui.Raise(button, "OnClick", EventArgs.Empty)));
				string error = Ui.Answer(DialogResult.OK, () => Ui.Raise(check, "OnClick", EventArgs.Empty));
				Assert.StartsWith("An error occured in executing 'cCheckBox1_Click'.", error);
			}
		}

		[Fact]
		public void CustomPropertiesAreWrittenAndReadBack()
		{
			using (frmMDI mdi = Ui.Start<frmMDI>())
			{
				frmDesigner frm = Active(mdi);
				Ui.Place(mdi, "CButton", 40, 30);
				string path = Ui.TempFile();
				frm.SaveAs(path);
				string layout = File.ReadAllText(path);
				// The form-level value is a string, which has a string converter, so it is written
				// as plain text rather than base64.
				Assert.Contains("name=\"FormLevelCustomProperty\"", layout);
				Assert.Contains(">test</Property>", layout);
				Assert.Equal(">>>>>>>> Component custom property restored." + Environment.NewLine + ">>>>>>>> Form custom property restored." + Environment.NewLine,
					Ui.ConsoleOutput(() => frm.LoadLayout(path, false)));
			}
		}

		[Fact]
		public void HelpAboutSetsTheToolTipWhenTheFirstComponentIsAToolTip()
		{
			using (frmMDI mdi = Ui.Start<frmMDI>())
			{
				// An empty window, and a ToolTip with no control: nothing happens.
				Ui.Click(mdi, "mnuHelpAbout");
				string path = Ui.TempFile();
				// The ToolTip comes first in the layout and has no control yet, so About changes
				// nothing.
				string toolTip = "<Object type=\"" + typeof(FormDesigner).AssemblyQualifiedName + "\" name=\"m_FormDesigner\">"
					+ "<Object type=\"" + typeof(ToolTip).AssemblyQualifiedName + "\" name=\"toolTip1\" />";
				File.WriteAllText(path, toolTip + "</Object>");
				Active(mdi).LoadLayout(path, true);
				Ui.Click(mdi, "mnuHelpAbout");
				// The second layout adds a CButton under the Controls property, which gives the
				// ToolTip a control to use.
				File.WriteAllText(path, toolTip
					+ "<Property name=\"Controls\"><Object type=\"" + typeof(CButton).AssemblyQualifiedName + "\" name=\"cButton1\" /></Property></Object>");
				Active(mdi).LoadLayout(path, true);
				Ui.Click(mdi, "mnuHelpAbout");
				FormDesigner designer = Ui.Designer(mdi);
				// Index 0 is the ToolTip, because the layout lists it first.
				ToolTip tip = (ToolTip)designer.Container.Components[0];
				Assert.Equal("gold digger", tip.GetToolTip(designer.Controls[0]));
			}
		}
	}
}
