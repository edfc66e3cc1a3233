/*
 * Hosts a FormDesigner control in a tabbed Windows Forms child window whose other two tabs show
 * the designer's current layout as a component tree or as indented XML text. Both views are
 * rebuilt from SaveLayout each time the user switches tabs, and only while the designer is in
 * designer mode. Designer events drive the MDI parent's property grid caption and toolbox
 * selection, and they keep the title bar's dirty marker current. The window names itself from a
 * file name once it has one, otherwise from a new-document index. Load, Save and SaveAs hand off
 * to the designer and show any exception in a message box.
 */
namespace Fenveza.Win.Demo
{
	using System;
	using System.Collections;
	using System.ComponentModel;
	using System.ComponentModel.Design;
	using System.Drawing;
	using System.IO;
	using System.Reflection;
	using System.Windows.Forms;
	using System.Xml;
	using Fenveza.Win.Designer;

	public class frmDesigner : System.Windows.Forms.Form
	{
		private Fenveza.Win.Designer.FormDesigner m_FormDesigner;
		private System.ComponentModel.IContainer components;

		public frmDesigner()
		{
			InitializeComponent();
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
			this.designerTab = new System.Windows.Forms.TabControl();
			this.designerPage = new System.Windows.Forms.TabPage();
			this.m_FormDesigner = new Fenveza.Win.Designer.FormDesigner();
			this.treePage = new System.Windows.Forms.TabPage();
			this.xmlTree = new System.Windows.Forms.TreeView();
			this.txtXmlLayout = new System.Windows.Forms.LinkLabel();
			this.xmlPage = new System.Windows.Forms.TabPage();
			this.txtLayoutXml = new System.Windows.Forms.TextBox();
			this.treeIconList = new System.Windows.Forms.ImageList(this.components);
			this.designerTab.SuspendLayout();
			this.designerPage.SuspendLayout();
			this.treePage.SuspendLayout();
			this.xmlPage.SuspendLayout();
			this.SuspendLayout();
			// 
			// designerTab
			// 
			this.designerTab.Controls.AddRange(new System.Windows.Forms.Control[] {
																					  this.designerPage,
																					  this.treePage,
																					  this.xmlPage});
			this.designerTab.Dock = System.Windows.Forms.DockStyle.Fill;
			this.designerTab.HotTrack = true;
			this.designerTab.Name = "designerTab";
			this.designerTab.SelectedIndex = 0;
			this.designerTab.Size = new System.Drawing.Size(292, 273);
			this.designerTab.TabIndex = 0;
			this.designerTab.SelectedIndexChanged += new System.EventHandler(this.designerTab_SelectedIndexChanged);
			// 
			// designerPage
			// 
			this.designerPage.BackColor = System.Drawing.SystemColors.Control;
			this.designerPage.Controls.AddRange(new System.Windows.Forms.Control[] {
																					   this.m_FormDesigner});
			this.designerPage.Location = new System.Drawing.Point(4, 22);
			this.designerPage.Name = "designerPage";
			this.designerPage.Size = new System.Drawing.Size(284, 247);
			this.designerPage.TabIndex = 0;
			this.designerPage.Text = "Designer";
			// 
			// m_FormDesigner
			// 
			this.m_FormDesigner.Dock = System.Windows.Forms.DockStyle.Fill;
			this.m_FormDesigner.Name = "m_FormDesigner";
			this.m_FormDesigner.Size = new System.Drawing.Size(284, 247);
			this.m_FormDesigner.TabIndex = 0;
			this.m_FormDesigner.ComponentAdded += new System.ComponentModel.Design.ComponentEventHandler(this.m_FormDesigner_ComponentAdded);
			this.m_FormDesigner.ParentChanged += new System.EventHandler(this.m_FormDesigner_ParentChanged);
			this.m_FormDesigner.DeserializeForm += new Fenveza.Win.Designer.DeserializeComponentEventHandler(this.m_FormDesigner_DeserializeForm);
			this.m_FormDesigner.ComponentChanged += new System.ComponentModel.Design.ComponentChangedEventHandler(this.m_FormDesigner_ComponentChanged);
			this.m_FormDesigner.SelectionChanging += new Fenveza.Win.Designer.SelectionEventHandler(this.m_FormDesigner_SelectionChanging);
			this.m_FormDesigner.SerializeForm += new Fenveza.Win.Designer.SerializeComponentEventHandler(this.m_FormDesigner_SerializeForm);
			this.m_FormDesigner.SerializeComponent += new Fenveza.Win.Designer.SerializeComponentEventHandler(this.m_FormDesigner_SerializeComponent);
			this.m_FormDesigner.ComponentRemoved += new System.ComponentModel.Design.ComponentEventHandler(this.m_FormDesigner_ComponentRemoved);
			this.m_FormDesigner.SelectionChanged += new Fenveza.Win.Designer.SelectionEventHandler(this.m_FormDesigner_SelectionChanged);
			this.m_FormDesigner.DeserializeComponent += new Fenveza.Win.Designer.DeserializeComponentEventHandler(this.m_FormDesigner_DeserializeComponent);
			// 
			// treePage
			// 
			this.treePage.Controls.AddRange(new System.Windows.Forms.Control[] {
																				   this.xmlTree,
																				   this.txtXmlLayout});
			this.treePage.Location = new System.Drawing.Point(4, 22);
			this.treePage.Name = "treePage";
			this.treePage.Size = new System.Drawing.Size(284, 247);
			this.treePage.TabIndex = 1;
			this.treePage.Text = "Component Tree";
			// 
			// xmlTree
			// 
			this.xmlTree.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.xmlTree.Dock = System.Windows.Forms.DockStyle.Fill;
			this.xmlTree.ImageIndex = -1;
			this.xmlTree.Name = "xmlTree";
			this.xmlTree.SelectedImageIndex = -1;
			this.xmlTree.Size = new System.Drawing.Size(284, 247);
			this.xmlTree.TabIndex = 1;
			// 
			// txtXmlLayout
			// 
			this.txtXmlLayout.Dock = System.Windows.Forms.DockStyle.Fill;
			this.txtXmlLayout.Name = "txtXmlLayout";
			this.txtXmlLayout.Size = new System.Drawing.Size(284, 247);
			this.txtXmlLayout.TabIndex = 0;
			// 
			// xmlPage
			// 
			this.xmlPage.Controls.AddRange(new System.Windows.Forms.Control[] {
																				  this.txtLayoutXml});
			this.xmlPage.Location = new System.Drawing.Point(4, 22);
			this.xmlPage.Name = "xmlPage";
			this.xmlPage.Size = new System.Drawing.Size(284, 247);
			this.xmlPage.TabIndex = 2;
			this.xmlPage.Text = "Layout XML";
			// 
			// txtLayoutXml
			// 
			this.txtLayoutXml.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.txtLayoutXml.Dock = System.Windows.Forms.DockStyle.Fill;
			this.txtLayoutXml.Multiline = true;
			this.txtLayoutXml.Name = "txtLayoutXml";
			this.txtLayoutXml.ReadOnly = true;
			this.txtLayoutXml.ScrollBars = System.Windows.Forms.ScrollBars.Both;
			this.txtLayoutXml.Size = new System.Drawing.Size(284, 247);
			this.txtLayoutXml.TabIndex = 1;
			this.txtLayoutXml.Text = "";
			// 
			// treeIconList
			// 
			this.treeIconList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
			this.treeIconList.ImageSize = new System.Drawing.Size(16, 16);
			this.treeIconList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("treeIconList.ImageStream")));
			this.treeIconList.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// frmDesigner
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(292, 273);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.designerTab});
			this.Name = "frmDesigner";
			this.Text = "Form Designer <untitled>";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.frmDesigner_Closing);
			this.designerTab.ResumeLayout(false);
			this.designerPage.ResumeLayout(false);
			this.treePage.ResumeLayout(false);
			this.xmlPage.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		private void designerTab_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Both views are emptied first, so leaving the design tabs or being in preview mode
			// never leaves an old layout on screen.
			xmlTree.Nodes.Clear();
			txtLayoutXml.Text = "";
			
			// There are no braces here: the else-if belongs to the inner if, so in preview mode
			// neither page is filled.
			if(Designing)
				if(designerTab.SelectedTab == treePage)
				{
					XmlDocument layout = m_FormDesigner.SaveLayout();
					AddTreeNode(null, layout.DocumentElement);
					xmlTree.ExpandAll();
				}
				else if(designerTab.SelectedTab == xmlPage)
				{
					XmlDocument layout = m_FormDesigner.SaveLayout();
					// The XML goes through an indented XmlTextWriter into a StringWriter, so the
					// read-only text page shows one element per line with nesting.
					StringWriter writer = new StringWriter();
					XmlTextWriter xmlwriter = new XmlTextWriter(writer);
					xmlwriter.Formatting = Formatting.Indented;
					layout.WriteTo(xmlwriter);
					
					string xml = writer.ToString();
					writer.Close();
					txtLayoutXml.Text = xml;
				}
		}

		/// <summary>
		/// Builds tree nodes recursively from layout XML. An Object element gives a green
		/// "Component: name {type}" node and its children are added. A Property element gives a
		/// gray node. Any other node gives a blue node named after it and its children are added.
		/// Controls properties recurse, while all other properties show inline, so &lt;Property
		/// name="Text"&gt;Hi&lt;/Property&gt; becomes "Text = Hi".
		/// </summary>
		private void AddTreeNode(TreeNode parent, XmlNode node)
		{
			TreeNode treeNode = null;
			string name = "";
			bool bRecurse = false;
			
			// Text nodes have no Attributes collection, hence the null check before looking up the
			// name.
			if(node.Attributes != null && node.Attributes["name"] != null)
				name = node.Attributes["name"].Value;
				
			if(node.Name.Equals("Object"))
			{
				// Every Object element is expected to carry a type attribute.
				string type = node.Attributes["type"].Value;
				treeNode = new TreeNode("Component: " + name + " {" + type + "}");
				treeNode.ForeColor = Color.Green;
				bRecurse = true;
			}
			else if(node.Name.Equals("Property"))
			{
				string nodeText = null;
				if(name.Equals("Controls"))
				{
					bRecurse = true;
					nodeText = name;
				}
				else
					nodeText = name + " = " + node.InnerXml;

				treeNode = new TreeNode(nodeText);
				treeNode.ForeColor = Color.Gray;
			}
			else
			{
				treeNode = new TreeNode(node.Name);
				treeNode.ForeColor = Color.Blue;
				bRecurse = true;
			}
				
			if(treeNode != null)
			{	
				// Add ourselves
				if(parent == null)
					xmlTree.Nodes.Add(treeNode);
				else
					parent.Nodes.Add(treeNode);
				
				if(bRecurse)
				{
					// String in the children
					foreach( XmlNode child in node.ChildNodes )
						AddTreeNode(treeNode, child);	
				}
			}
		}

		private void m_FormDesigner_SelectionChanged(object sender, SelectionEventArgs e)
		{
			System.Diagnostics.Debug.WriteLine("m_FormDesigner_SelectionChanged ");
			
			System.Diagnostics.Debug.Assert( m_FormDesigner.Mode == ModeOption.Designer );

			frmMDI mdi = this.MdiParent as frmMDI;
			PropertyGrid grid = mdi.PropertyGrid;
			// No selection titles the grid after the designer, one selection uses that component's
			// site name, and several use a generic caption.
			if(m_FormDesigner.SelectionCount == 0)
				mdi.PropertyGridCaption = "Properties - FormDesigner";
			else if(m_FormDesigner.SelectionCount == 1)
				mdi.PropertyGridCaption = "Properties - " + m_FormDesigner.PrimarySelection.Site.Name;
			else
				mdi.PropertyGridCaption = "Property Window";
		}

		private void m_FormDesigner_ComponentChanged(object sender, System.ComponentModel.Design.ComponentChangedEventArgs e)
		{	
			UpdateCaption();
		}
		
		public Fenveza.Win.Designer.FormDesigner Designer
		{
			get { return m_FormDesigner; }
		}
		
		public PropertyGrid PropertyGrid
		{
			get
			{	
				frmMDI mdi = this.MdiParent as frmMDI;
				return mdi.PropertyGrid;
			}
		}
		
		public bool IsDirty { get { return m_FormDesigner.Dirty; } }
		
		/// <summary>
		/// True switches the designer to Designer mode; false switches it to Preview.
		/// </summary>
		public bool Designing 
		{
			get { return ( m_FormDesigner.Mode == ModeOption.Designer ); }
			set 
			{ 
				if(value)
					m_FormDesigner.Mode = ModeOption.Designer;
				else
					m_FormDesigner.Mode = ModeOption.Preview;
			}
		}

		private void UpdateCaption()
		{
			// With no file and index 3 the title is "Form Designer - <untitled 3>". With a file,
			// FileInfo.Name gives only the file name, and " * " is appended while the designer is
			// dirty.
			string caption = "<untitled " + m_newIndex.ToString() + ">";
			if(m_filename != null)
			{
				FileInfo file = new FileInfo(m_filename);
				caption = file.Name;
			}
		
			Text = "Form Designer - " + caption;
			if(IsDirty)
				Text += " * ";
		}
		
		/// <summary>
		/// Each added control gets the Click listener, which only reacts in preview mode. The
		/// toolbox selection is cleared once a component has been placed.
		/// </summary>
		private void m_FormDesigner_ComponentAdded(object sender, System.ComponentModel.Design.ComponentEventArgs e)
		{
			frmMDI mdi = this.MdiParent as frmMDI;
			if(mdi != null)
				mdi.ClearToolboxSelection();
				
			Control ctl = e.Component as Control;
			if(ctl != null)
				ctl.Click += new EventHandler(OnControlClick);
		}

		private void m_FormDesigner_ComponentRemoved(object sender, System.ComponentModel.Design.ComponentEventArgs e)
		{
			Control ctl = e.Component as Control;
			if(ctl != null)
				ctl.Click -= new EventHandler(OnControlClick);
		}

		private void frmDesigner_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{			
			frmMDI mdi = this.MdiParent as frmMDI;
			// Allow the window to close, but, prompt the user to save it first
			if(mdi != null && !e.Cancel)
				e.Cancel = !mdi.CanCloseForm(this);
		}

		private void m_FormDesigner_SerializeForm(object sender, Fenveza.Win.Designer.SerializeComponentEventArgs e)
		{
			// The property name written here must match the one DeserializeForm reads back. The
			// component-level pair below follows the same rule.
			e.WriteProperty("FormLevelCustomProperty", new Hashtable(), null );
		}

		private void m_FormDesigner_SerializeComponent(object sender, Fenveza.Win.Designer.SerializeComponentEventArgs e)
		{
			e.WriteProperty("ComponentLevelCustomProperty", "test", null );
		}

		private void m_FormDesigner_DeserializeComponent(object sender, Fenveza.Win.Designer.DeserializeComponentEventArgs e)
		{
			object prop = e.ReadProperty("ComponentLevelCustomProperty", null );
			if(prop != null)
				Console.WriteLine(">>>>>>>> Component custom property restored.");
		}

		private void m_FormDesigner_DeserializeForm(object sender, Fenveza.Win.Designer.DeserializeComponentEventArgs e)
		{
			object prop = e.ReadProperty("FormLevelCustomProperty", null );
			if(prop != null)
				Console.WriteLine(">>>>>>>> Form custom property restored.");
		}

		/// <summary>
		/// Runs only when the first container component is a ToolTip and the designer holds at
		/// least one control. It then sets fixed tip text on that first control through reflection,
		/// and any failure goes to debug output.
		/// </summary>
		public void SetToolTip()
		{
			if(m_FormDesigner.Container.Components.Count > 0 && m_FormDesigner.Container.Components[0] is ToolTip)
			{
				ToolTip tip = (ToolTip)m_FormDesigner.Container.Components[0];
				Control ctl = m_FormDesigner.Controls.Count > 0 ? m_FormDesigner.Controls[0] : null;
				if(ctl != null)
				{
					System.ComponentModel.IExtenderProvider extender = tip;
					
					MethodInfo method = extender.GetType().GetMethod("SetToolTip");

					try
					{	
						object[] args = new object[2];
						args[0] = ctl;
						args[1] = "gold digger";
					
						method.Invoke(extender, args);
					}
					catch(Exception ex)
					{
						System.Diagnostics.Debug.WriteLine(ex.Message);
					}
				}	
			}
		}

		private void m_FormDesigner_ParentChanged(object sender, EventArgs e)
		{
			// The designer is given a property grid only while hosted by a frmMDI parent.
			if(this.MdiParent is frmMDI)
				m_FormDesigner.PropertyGrid = this.PropertyGrid;
			else
				m_FormDesigner.PropertyGrid = null;
		}

		private void OnControlClick(object sender, System.EventArgs e)
		{
			if(!Designing)
			MessageBox.Show("Click event listener : " + sender.ToString(), "Form Designer");
		}

		private void m_FormDesigner_SelectionChanging(object sender, Fenveza.Win.Designer.SelectionEventArgs e)
		{
			System.Diagnostics.Debug.WriteLine("m_FormDesigner_SelectionChanging ");
		}
				
		/// <summary>
		/// The index is stored before the caption update so the title shows the right untitled
		/// number.
		/// </summary>
		public void New(int newIndex)
		{
			m_FormDesigner.Mode = ModeOption.Designer;
			
			m_newIndex = newIndex;
			UpdateCaption();
		
			this.Show();
		}

		public void LoadLayout(string filename, bool bShow)
		{
			try
			{
				// The file name is stored before loading, so it remains set even if LoadLayout
				// throws. In that case the caption is not refreshed.
				m_filename = filename;
			
				m_FormDesigner.LoadLayout(filename);
		
				UpdateCaption();
		
				if(bShow)
					this.Show();
			}
			catch(Exception e)
			{
				MessageBox.Show(e.Message);
			}
		}
		
		public void Save()
		{
			try
			{
				// Dirty is cleared only after the write succeeds, so a failed save keeps the
				// asterisk.
				m_FormDesigner.SaveLayout(m_filename);
				m_FormDesigner.Dirty = false;
				UpdateCaption();
			}
			catch(Exception e)
			{
				MessageBox.Show(e.Message);
			}
		}
		
		public string Filename { get { return m_filename; } }
		/// <summary>
		/// Uses the same naming rule as UpdateCaption.
		/// </summary>
		public string FileTitle
		{
			get
			{
				if(m_filename != null)
				{
					FileInfo file = new FileInfo(m_filename);
					return file.Name;
				}
				return "<untitled " + m_newIndex.ToString() + ">";
			}
		}
		
		public void SaveAs(string filename)
		{
			try
			{	
				m_FormDesigner.SaveLayout(filename);
				// The new name is adopted only after a successful write, so a failed SaveAs keeps
				// the previous file.
				m_filename = filename;
				m_FormDesigner.Dirty = false;
				
				UpdateCaption();
			}
			catch(Exception e)
			{
				MessageBox.Show(e.Message);
			}
		}

		#region Private Data Members
		
		/// <summary>
		/// Null until a layout has been loaded or saved; m_newIndex names the window until then.
		/// </summary>
		private string m_filename;
		private int m_newIndex;
		#endregion

		private System.Windows.Forms.TabControl designerTab;
		private System.Windows.Forms.TabPage designerPage;
		private System.Windows.Forms.LinkLabel txtXmlLayout;
		private System.Windows.Forms.TreeView xmlTree;
		private System.Windows.Forms.ImageList treeIconList;
		private System.Windows.Forms.TabPage treePage;
		private System.Windows.Forms.TabPage xmlPage;
		private System.Windows.Forms.TextBox txtLayoutXml;
	}
}
