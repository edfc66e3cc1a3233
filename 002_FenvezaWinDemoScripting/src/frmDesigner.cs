/*
 * Hosts a FormDesigner in an MDI child window and ties it to the MDI parent's property grid,
 * toolbox and close check. Layouts are created, loaded and saved through the designer, and the
 * window caption tracks the file name and dirty state. Each control dropped on the surface gets a
 * Click handler. In run mode that handler loads the control's Script into the VBScript
 * ScriptControl and calls its <Name>_Click Sub. Renaming a control rewrites the Sub name inside
 * its script.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Reflection;
using System.IO;
using System.Text.RegularExpressions;
using Fenveza.Win.Demo.Scripting.Controls;
using Fenveza.Win.Designer;
using MSScriptControl;

namespace Fenveza.Win.Demo.Scripting
{
	public class frmDesigner : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.ImageList treeIconList;
		private string m_filename;
		private System.Windows.Forms.TabPage designerPage;
		private FormDesigner m_FormDesigner;
		private System.Windows.Forms.TabControl designerTab;
		/// <summary>
		/// Number shown in the '&lt;untitled N&gt;' title until the layout has a file name; New
		/// sets it.
		/// </summary>
		private int m_newIndex;

		public frmDesigner()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// Allows the Name property to be edited, which drives the script rewriting in
			// m_FormDesigner_ComponentChanged.
			m_FormDesigner.AllowRenaming = true;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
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
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(frmDesigner));
			this.treeIconList = new System.Windows.Forms.ImageList(this.components);
			this.designerPage = new System.Windows.Forms.TabPage();
			this.m_FormDesigner = new Fenveza.Win.Designer.FormDesigner();
			this.designerTab = new System.Windows.Forms.TabControl();
			this.designerPage.SuspendLayout();
			this.designerTab.SuspendLayout();
			this.SuspendLayout();
			// 
			// treeIconList
			// 
			this.treeIconList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
			this.treeIconList.ImageSize = new System.Drawing.Size(16, 16);
			this.treeIconList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("treeIconList.ImageStream")));
			this.treeIconList.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// designerPage
			// 
			this.designerPage.BackColor = System.Drawing.SystemColors.Control;
			this.designerPage.Controls.AddRange(new System.Windows.Forms.Control[] {
																					   this.m_FormDesigner});
			this.designerPage.Location = new System.Drawing.Point(4, 22);
			this.designerPage.Name = "designerPage";
			this.designerPage.Size = new System.Drawing.Size(376, 307);
			this.designerPage.TabIndex = 0;
			this.designerPage.Text = "Designer";
			// 
			// m_FormDesigner
			// 
			this.m_FormDesigner.Dock = System.Windows.Forms.DockStyle.Fill;
			this.m_FormDesigner.Name = "m_FormDesigner";
			this.m_FormDesigner.Size = new System.Drawing.Size(376, 307);
			this.m_FormDesigner.TabIndex = 0;
			this.m_FormDesigner.ComponentAdded += new ComponentEventHandler(this.m_FormDesigner_ComponentAdded);
			this.m_FormDesigner.ParentChanged += new System.EventHandler(this.m_FormDesigner_ParentChanged);
			this.m_FormDesigner.DeserializeForm += new DeserializeComponentEventHandler(this.m_FormDesigner_DeserializeForm);
			this.m_FormDesigner.ComponentChanged += new ComponentChangedEventHandler(this.m_FormDesigner_ComponentChanged);
			this.m_FormDesigner.SelectionChanging += new Fenveza.Win.Designer.SelectionEventHandler(this.m_FormDesigner_SelectionChanging);
			this.m_FormDesigner.SerializeForm += new SerializeComponentEventHandler(this.m_FormDesigner_SerializeForm);
			this.m_FormDesigner.SerializeComponent += new SerializeComponentEventHandler(this.m_FormDesigner_SerializeComponent);
			this.m_FormDesigner.ComponentRemoved += new ComponentEventHandler(this.m_FormDesigner_ComponentRemoved);
			this.m_FormDesigner.SelectionChanged += new Fenveza.Win.Designer.SelectionEventHandler(this.m_FormDesigner_SelectionChanged);
			this.m_FormDesigner.DeserializeComponent += new Fenveza.Win.Designer.DeserializeComponentEventHandler(this.m_FormDesigner_DeserializeComponent);
			// 
			// designerTab
			// 
			this.designerTab.Controls.AddRange(new System.Windows.Forms.Control[] {
																					   this.designerPage});
			this.designerTab.Dock = System.Windows.Forms.DockStyle.Fill;
			this.designerTab.HotTrack = true;
			this.designerTab.ItemSize = new System.Drawing.Size(54, 18);
			this.designerTab.Name = "designerTab";
			this.designerTab.SelectedIndex = 0;
			this.designerTab.Size = new System.Drawing.Size(384, 333);
			this.designerTab.TabIndex = 0;
			this.designerTab.SelectedIndexChanged += new EventHandler(this.designerTab_SelectedIndexChanged);
			// 
			// frmDesigner
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(384, 333);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.designerTab});
			this.Name = "frmDesigner";
			this.Text = "Form Designer <untitled>";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.frmDesigner_Closing);
			this.designerPage.ResumeLayout(false);
			this.designerTab.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Starts an unsaved layout in design mode. m_filename stays null, so captions use the
		/// untitled index.
		/// </summary>
		public void New(int newIndex)
		{
			m_FormDesigner.Mode = ModeOption.Design;
			m_newIndex = newIndex;
			UpdateCaption();
			Show();
		}

		/// <summary>
		/// m_filename is assigned before loading, so it keeps the new name even if LoadLayout
		/// throws. Errors only show a message box, and the form is shown only when bShow is true
		/// and loading did not throw.
		/// </summary>
		public void LoadLayout(string filename, bool bShow)
		{
			try 
			{
				m_filename = filename;
				m_FormDesigner.LoadLayout(filename);
				UpdateCaption();
				if (bShow) Show();

			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message);
			}		
		}

		/// <summary>
		/// Writes to the current m_filename and clears the dirty flag only when SaveLayout does not
		/// throw.
		/// </summary>
		public void Save()
		{
			try 
			{
				m_FormDesigner.SaveLayout(m_filename);
				m_FormDesigner.Dirty = false;
				UpdateCaption();

			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message);
			}		
		}

		public string Filename
		{
			get { return m_filename; }
		}

		/// <summary>
		/// Gives the bare file name, e.g. 'layout.xml' for a full path, or '&lt;untitled 3&gt;'
		/// when no file is set and m_newIndex is 3.
		/// </summary>
		public string FileTitle
		{
			get 
			{
				if (m_filename != null) 
				{				
					FileInfo fileInfo = new FileInfo(m_filename);
					return fileInfo.Name;
				}
				return "<untitled " + m_newIndex.ToString() + ">";
			}
		}

		/// <summary>
		/// m_filename changes only after SaveLayout succeeds, so a failed save keeps the previous
		/// name.
		/// </summary>
		public void SaveAs(string filename)
		{
			try 
			{
				m_FormDesigner.SaveLayout(filename);
				m_filename = filename;
				m_FormDesigner.Dirty = false;
				UpdateCaption();
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message);
			}		
		}


		private void designerTab_SelectedIndexChanged(object sender, System.EventArgs e)
		{

		}		

		/// <summary>
		/// The caption shows the component name only for a single selection; zero and several
		/// selections get fixed texts. Requires an frmMDI parent.
		/// </summary>
		private void m_FormDesigner_SelectionChanged(object sender, SelectionEventArgs e)
		{
			System.Diagnostics.Debug.WriteLine("m_FormDesigner_SelectionChanged ");
			System.Diagnostics.Debug.Assert(m_FormDesigner.Mode == ModeOption.Design);
			
			// give the propertygrid some context...
			frmMDI parent = this.MdiParent as frmMDI;
			PropertyGrid grid = parent.PropertyGrid;

			if (m_FormDesigner.SelectionCount == 0)
				parent.PropertyGridCaption = "Properties - FormDesigner";
			else if (m_FormDesigner.SelectionCount == 1)
				parent.PropertyGridCaption = "Properties - " + m_FormDesigner.PrimarySelection.Site.Name;
			else
				parent.PropertyGridCaption = "Property Window";
		}

		/// <summary>
		/// Refreshes the caption for the dirty mark, then on a Name change rewrites the Sub name in
		/// the control's script.
		/// </summary>
		private void m_FormDesigner_ComponentChanged(object sender, ComponentChangedEventArgs e)
		{
			UpdateCaption();

			if (e.Member.Name == "Name") 
			{
				IScriptable control = e.Component as IScriptable;
				if (control != null) 
				{
					string oldName = e.OldValue.ToString();
					string newName = e.NewValue.ToString();

					string script = control.Script;
					// Covers scripts whose template was built while the control had an empty name,
					// e.g. 'Sub _Click()' becomes 'Sub okButton_Click()' after a rename to
					// okButton.
					script = script.Replace(" _Click()", " " + newName + "_Click()");
					// Same case, for when '_Click()' starts a line instead of following a space.
					script = script.Replace(
						Environment.NewLine + "_Click()", 
						Environment.NewLine + newName + "_Click()");
					// Only the old name's whole "<name>_Click" identifier is replaced, so "button10",
					// other Subs and string literals keep their text.
					if (oldName != null && oldName.Length > 0)
						script = Regex.Replace(script, @"\b" + Regex.Escape(oldName) + @"_Click\b", newName + "_Click");
					// Example: renaming button1 to okButton turns 'Sub button1_Click()' into 'Sub
					// okButton_Click()', which is the name OnControlClick will call.
					control.Script = script;
				}
			}
		}

		public FormDesigner Designer
		{
			get { return m_FormDesigner; }
		}

		/// <summary>
		/// Reads the MDI parent's grid; m_FormDesigner_ParentChanged uses it only after checking
		/// that the parent is an frmMDI.
		/// </summary>
		public PropertyGrid PropertyGrid
		{
			get
			{
				frmMDI parent = this.MdiParent as frmMDI;
				return parent.PropertyGrid;  
			}
		}

		public bool IsDirty
		{
			get { return m_FormDesigner.Dirty; }
		}

		/// <summary>
		/// Setting false puts the designer in Run mode, where OnControlClick executes scripts;
		/// setting true returns it to Design mode.
		/// </summary>
		public bool Designing
		{
			get { return m_FormDesigner.Mode == ModeOption.Design; }
			set
			{
				if (value) m_FormDesigner.Mode = ModeOption.Design;
				else m_FormDesigner.Mode = ModeOption.Run;
			}
		}

		/// <summary>
		/// Uses the same title rule as FileTitle, e.g. 'Form Designer - layout.xml * ' when there
		/// are unsaved changes.
		/// </summary>
		private void UpdateCaption()
		{
			string fileTitle = "<untitled " + m_newIndex.ToString() + ">";
			if (m_filename != null) 
			{				
				FileInfo fileInfo = new FileInfo(m_filename);
				fileTitle = fileInfo.Name;
			}

			Text = "Form Designer - " + fileTitle;
			if (IsDirty) Text += " * ";
		}


		/// <summary>
		/// Hooking Click here means every control dropped on the surface, scriptable or not,
		/// reaches OnControlClick.
		/// </summary>
		private void m_FormDesigner_ComponentAdded(object sender, ComponentEventArgs e)
		{
			// after you drop a control, the toolbox control will auto deselect.
			frmMDI parent = this.MdiParent as frmMDI;
			if (parent != null)
				parent.ClearToolboxSelection();

			Control c = e.Component as Control;
			if (c != null) 
			{
				c.Click += new EventHandler(this.OnControlClick);
			}
		}

		private void m_FormDesigner_ComponentRemoved(object sender, ComponentEventArgs e)
		{
			Control c = e.Component as Control;
			if (c != null) 
			{
				// Unhooking with a new delegate works because delegates with the same target and
				// method compare equal.
				c.Click -= new EventHandler(this.OnControlClick);
			}
		}

		/// <summary>
		/// Asks the parent only when no earlier handler has already cancelled the close.
		/// </summary>
		private void frmDesigner_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			frmMDI parent = this.MdiParent as frmMDI;
			if (parent != null && !e.Cancel)
				e.Cancel = !parent.CanCloseForm(this);
		}



		/// <summary>
		/// Writes a form-level custom property into the saved layout;
		/// m_FormDesigner_DeserializeForm reads it back.
		/// </summary>
		private void m_FormDesigner_SerializeForm(object sender, Fenveza.Win.Designer.SerializeComponentEventArgs e)
		{
			e.WriteProperty("FormLevelCustomProperty",  new Hashtable(), null);
		}

		/// <summary>
		/// Every component gets the same custom value; m_FormDesigner_DeserializeComponent reads it
		/// back.
		/// </summary>
		private void m_FormDesigner_SerializeComponent(object sender, Fenveza.Win.Designer.SerializeComponentEventArgs e)
		{
			e.WriteProperty("ComponentLevelCustomProperty",  "test", null);
		}

		private void m_FormDesigner_DeserializeComponent(object sender, DeserializeComponentEventArgs e)
		{
			// Null here means the loaded layout did not contain the property.
			object customProperty = e.ReadProperty("ComponentLevelCustomProperty", null);

			if (customProperty != null) System.Console.WriteLine(">>>>>>>> Component custom property restored.");
		}

		private void m_FormDesigner_DeserializeForm(object sender, DeserializeComponentEventArgs e)
		{
			object customProperty = e.ReadProperty("FormLevelCustomProperty", null);
			
			if (customProperty != null)  System.Console.WriteLine (">>>>>>>> Form custom property restored.");
		}	
	
		/// <summary>
		/// Acts only when the container's first component is a ToolTip and the designer has at
		/// least one control. The tip is set on the first control.
		/// </summary>
		public void SetToolTip()
		{
			// use the first component of the container as tooltip extender
			ToolTip tooltip = m_FormDesigner.Container.Components.Count > 0 ? m_FormDesigner.Container.Components[0] as ToolTip : null;
			if (tooltip != null)
			{
				Control control = m_FormDesigner.Controls.Count > 0 ? m_FormDesigner.Controls[0] : null;
				if (control != null)
				{
					// invoke the method using reflection just to demonstrate how we
					// avoid having a design time dependancy on this
					IExtenderProvider extender = tooltip;
					Type type = extender.GetType();
					MethodInfo method = type.GetMethod("SetToolTip");
					try 
					{
						object val = "gold digger";
						method.Invoke(extender, new object[]{control, val});
					}
					catch (Exception ex)
					{
						// should be no exception...
						System.Diagnostics.Debug.WriteLine(ex.Message);
					}
				}
			}
		}	

		private void m_FormDesigner_ParentChanged(object sender, EventArgs e)
		{
			// Binds the designer to the parent's grid only under an frmMDI parent, and detaches it
			// otherwise.
			if (MdiParent is frmMDI )
				m_FormDesigner.PropertyGrid = PropertyGrid;	
			else
				m_FormDesigner.PropertyGrid = null;
		}
		
		private void OnControlClick(object sender, EventArgs e)
		{
			// we also get the control click when we select the control in the designer, so don't run the
			// event in the designer...
			if (!Designing) 
			{
				Control control = (Control) sender;
				// For a control named button1 this is 'button1_Click', the Sub name that the
				// ScriptEditor template and the rename logic produce.
				string functionName = control.Name + "_Click";

				IScriptable scriptable = (IScriptable) sender;
				string script = scriptable.Script;

				if (script != null && script.Length > 0)
				{
					try 
					{
						// A fresh engine is created for each click, so code from earlier clicks or
						// from other controls is not loaded.
						ScriptControl vbs = new ScriptControlClass();
						vbs.Language = "vbscript";
						vbs.Reset();
						// The code is added before Run is invoked by name. A missing Sub or a
						// script error throws and is shown in the message box below.
						vbs.AddCode(script);
						// eval the function, if it exists
						vbs.GetType().InvokeMember("Run", 
							BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase, 
							null, vbs, new object[] { functionName });  
					}
					catch (Exception ex)
					{
						MessageBox.Show ("An error occured in executing '" + functionName + "'. " + Environment.NewLine + ex.Message);
					}
				}											  
			}
		}

		private void m_FormDesigner_SelectionChanging(object sender, Fenveza.Win.Designer.SelectionEventArgs e)
		{
			System.Diagnostics.Debug.WriteLine("m_FormDesigner_SelectionChanging ");
		}
	}
}
