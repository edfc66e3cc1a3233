/*
 * Tests that each demo's main window, once shown, builds its toolbox, menus and designer windows,
 * and that the scripting demo's View menu hides and shows its bars and panels. The Ui helpers
 * reach private controls by field name, and each menu click is followed by an idle pass so update
 * handlers have run before the asserts.
 */
using System.IO;
using System.Windows.Forms;
using Xunit;
using Scripting = Fenveza.Win.Demo.Scripting;
using Plain = Fenveza.Win.Demo;

namespace Demo.Tests
{
	public class StartTests
	{
		[Fact]
		public void ScriptingDemoStartsWithScriptableToolboxAndWritesHiVbs()
		{
			string hi = Path.Combine(Application.StartupPath, "Hi.vbs");
			// The script file is removed first, so the later read shows that opening the scripting
			// main window writes it again.
			File.Delete(hi);
			using (Scripting.frmMDI mdi = new Scripting.frmMDI())
			{
				mdi.Show();
				ListView toolBox = Ui.Field<ListView>(mdi, "m_toolBox");
				Assert.Equal(new[] { "Pointer", "CButton", "CCheckBox", "CTextBox" }, new[] { toolBox.Items[0].Text, toolBox.Items[1].Text, toolBox.Items[2].Text, toolBox.Items[3].Text });
				Assert.Equal(5, mdi.Menu.MenuItems.Count);
				Assert.Equal("MsgBox \"Hi!\"", File.ReadAllText(hi));
				Ui.Click(mdi, "mnuFileNew");
				Assert.Equal("Form Designer - <untitled 1>", mdi.ActiveMdiChild.Text);
			}
		}

		[Fact]
		public void PlainDemoStartsWithToolboxPropertyPanelAndMenus()
		{
			using (Plain.frmMDI mdi = new Plain.frmMDI())
			{
				mdi.Show();
				ListView toolBox = Ui.Field<ListView>(mdi, "m_toolBox");
				Assert.Equal(45, toolBox.Items.Count);
				Assert.Equal("Pointer", toolBox.Items[0].Text);
				Assert.Equal("Property Window", mdi.PropertyGridCaption);
				Assert.Equal(new[] { "&File", "&Process", "&Window", "&Help" }, new[] { mdi.Menu.MenuItems[0].Text, mdi.Menu.MenuItems[1].Text, mdi.Menu.MenuItems[2].Text, mdi.Menu.MenuItems[3].Text });
				Ui.Click(mdi, "mnuFileNew");
				// Each File New opens another designer, and the number in the child's title counts
				// up, so after two clicks it reads 2.
				Ui.Click(mdi, "mnuFileNew");
				Assert.Equal("Form Designer - <untitled 2>", mdi.ActiveMdiChild.Text);
			}
		}

		[Fact]
		public void ScriptingViewMenuTogglesBarsAndShowsPanels()
		{
			using (Scripting.frmMDI mdi = new Scripting.frmMDI())
			{
				mdi.Show();
				Ui.Click(mdi, "mnuViewStatubar");
				Assert.False(Ui.Field<StatusBar>(mdi, "m_statubar").Visible);
				CheckBox toolbox = Ui.Field<CheckBox>(mdi, "m_chkToolbox");
				CheckBox properties = Ui.Field<CheckBox>(mdi, "m_chkPropertyWindow");
				properties.Checked = false;
				Ui.Click(mdi, "mnuViewToolbar");
				// One assert covers both effects: after the toggle the toolbar must be hidden and
				// its menu item unchecked.
				Assert.False(Ui.Field<ToolBar>(mdi, "m_toolbar").Visible || Ui.Field<MenuItem>(mdi, "mnuViewToolbar").Checked);
				Ui.Click(mdi, "mnuViewPropertiesWindow");
				Assert.True(Ui.Field<Panel>(mdi, "m_PropertyWindowBg").Visible);
				// As with the property panel, the toolbox check box is cleared before its menu
				// item is clicked.
				toolbox.Checked = false;
				Ui.Click(mdi, "mnuViewToolbox");
				Assert.True(Ui.Field<Panel>(mdi, "m_toolBoxBg").Visible);
			}
		}
	}
}
