// Stand-in for the form-designer control library: the FormDesigner control, written from what
// the three demos call. Placed controls are children of the surface; other components are kept
// in Container and drawn as named boxes in a strip along the bottom. Undo steps are layout
// snapshots taken before each change. A click in design mode, and each Edit and Format command,
// focuses the surface (a toolbar click may have taken the focus), so the window that holds it
// stays the active control of its frame.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;

namespace Fenveza.Win.Designer
{
	public class FormDesigner : Panel
	{
		private const int GridStep = 8;

		private DesignContainer m_container;
		private ModeOption m_mode = ModeOption.Design;
		private Type m_currentToolType;
		private List<IComponent> m_selection = new List<IComponent>();
		private IComponent m_primary;
		private PropertyGrid m_propertyGrid;
		private bool m_allowRenaming;
		private bool m_dirty;
		private bool m_loading;
		private Stack<string> m_undo = new Stack<string>();
		private Stack<string> m_redo = new Stack<string>();
		private int m_stepDepth;
		private bool m_autoStep;
		private bool m_stepChanged;
		private string m_stepSnapshot;
		private List<Control> m_ancestors = new List<Control>();

		public event ComponentEventHandler ComponentAdded;
		public event ComponentEventHandler ComponentRemoved;
		public event ComponentChangedEventHandler ComponentChanged;
		public event SelectionEventHandler SelectionChanging;
		public event SelectionEventHandler SelectionChanged;
		public event SerializeComponentEventHandler SerializeForm;
		public event SerializeComponentEventHandler SerializeComponent;
		public event DeserializeComponentEventHandler DeserializeForm;
		public event DeserializeComponentEventHandler DeserializeComponent;

		static FormDesigner()
		{
			Application.AddMessageFilter(new DesignClickFilter());
		}

		public FormDesigner()
		{
			m_container = new DesignContainer(this);
			SetStyle(ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
		}

		/// <summary>
		/// The placed components go with the surface, non-visual ones (a running Timer) included.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
				m_container.Dispose();
			base.Dispose(disposing);
		}

		#region Properties

		public new IContainer Container
		{
			get { return m_container; }
		}

		public ModeOption Mode
		{
			get { return m_mode; }
			set
			{
				if (m_mode == ModeOption.Design && value != ModeOption.Design)
					SetSelection(new IComponent[0], null);
				m_mode = value;
				Enabled = true;
				Invalidate();
			}
		}

		public Type CurrentToolType
		{
			get { return m_currentToolType; }
			set { m_currentToolType = value; }
		}

		public int SelectionCount
		{
			get { return m_selection.Count; }
		}

		public IComponent PrimarySelection
		{
			get { return m_primary; }
		}

		public PropertyGrid PropertyGrid
		{
			get { return m_propertyGrid; }
			set
			{
				m_propertyGrid = value;
				ShowSelectionInGrid();
			}
		}

		public bool AllowRenaming
		{
			get { return m_allowRenaming; }
			set
			{
				m_allowRenaming = value;
				ShowSelectionInGrid();
			}
		}

		public bool Dirty
		{
			get { return m_dirty; }
			set { m_dirty = value; }
		}

		public bool EnableCut { get { return m_selection.Count > 0; } }
		public bool EnableCopy { get { return m_selection.Count > 0; } }
		public bool EnableDelete { get { return m_selection.Count > 0; } }
		public bool EnablePaste { get { return ClipboardLayout() != null; } }
		public bool EnableSelectAll { get { return m_container.Components.Count > 0; } }
		public bool EnableEditTabOrder { get { return Controls.Count > 1; } }
		public bool EnableUndo { get { return m_undo.Count > 0; } }
		public bool EnableRedo { get { return m_redo.Count > 0; } }

		#endregion

		#region Components and names

		private IComponent AddComponent(IComponent component, string name)
		{
			if (name == null || name.Length == 0 || m_container.Components[name] != null)
				name = UniqueName(component.GetType());
			m_container.Add(component, name);
			Control control = component as Control;
			if (control != null && !(control is Form))
			{
				control.Name = name;
				Controls.Add(control);
				HookMouseDown(control);
			}
			if (ComponentAdded != null)
				ComponentAdded(this, new ComponentEventArgs(component));
			Invalidate();
			return component;
		}

		private void RemoveComponent(IComponent component)
		{
			m_container.Remove(component);
			Control control = component as Control;
			if (control != null)
				Controls.Remove(control);
			if (ComponentRemoved != null)
				ComponentRemoved(this, new ComponentEventArgs(component));
			component.Dispose();
			Invalidate();
		}

		/// <summary>
		/// The type name with a lower-case first letter and the first free number: button1, label2.
		/// </summary>
		private string UniqueName(Type type)
		{
			string stem = char.ToLower(type.Name[0]) + type.Name.Substring(1);
			int i = 1;
			while (m_container.Components[stem + i] != null)
				i++;
			return stem + i;
		}

		internal void Rename(IComponent component, string name)
		{
			if (name == null || name.Trim().Length == 0)
				throw new ArgumentException("A component name cannot be empty.");
			IComponent other = m_container.Components[name];
			if (other != null && other != component)
				throw new ArgumentException("The name " + name + " is already used by another component.");
			DesignSite site = (DesignSite)component.Site;
			string oldName = site.Name;
			if (oldName == name)
				return;
			OnComponentChanging();
			site.SetName(name);
			Control control = component as Control;
			if (control != null)
				control.Name = name;
			OnComponentChanged(component, new NamePropertyDescriptor(site), oldName, name);
		}

		private bool OnSurface(IComponent component)
		{
			return component is Control && ((Control)component).Parent == this;
		}

		/// <summary>
		/// A copy of Container's components, in the order placed.
		/// </summary>
		private List<IComponent> AllComponents()
		{
			List<IComponent> all = new List<IComponent>();
			foreach (IComponent component in m_container.Components)
				all.Add(component);
			return all;
		}

		private List<IComponent> TrayComponents()
		{
			List<IComponent> tray = new List<IComponent>();
			foreach (IComponent component in m_container.Components)
				if (!OnSurface(component))
					tray.Add(component);
			return tray;
		}

		private Rectangle TrayRectangle(int index)
		{
			return new Rectangle(4 + index * 108, ClientSize.Height - 26, 104, 22);
		}

		internal static Type FindType(string name)
		{
			Type type = Type.GetType(name, false);
			if (type != null)
				return type;
			string fullName = name.Split(',')[0].Trim();
			foreach (Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
			{
				type = assembly.GetType(fullName, false);
				if (type != null)
					return type;
			}
			throw new TypeLoadException("The type " + name + " is not in any loaded assembly.");
		}

		#endregion

		#region Changes and undo

		internal void OnComponentChanging()
		{
			if (m_loading || m_stepDepth > 0)
				return;
			BeginStep();
			m_autoStep = true;
		}

		internal void OnComponentChanged(object component, MemberDescriptor member, object oldValue, object newValue)
		{
			if (m_loading)
				return;
			m_stepChanged = true;
			m_dirty = true;
			if (ComponentChanged != null)
				ComponentChanged(this, new ComponentChangedEventArgs(component, member, oldValue, newValue));
			if (m_autoStep)
			{
				m_autoStep = false;
				EndStep();
			}
			Invalidate();
		}

		/// <summary>
		/// Adding, removing and reordering change the surface's Controls.
		/// </summary>
		private void SurfaceChanged()
		{
			OnComponentChanged(this, TypeDescriptor.GetProperties(this)["Controls"], null, null);
		}

		private void SetProperty(IComponent component, string name, object value)
		{
			PropertyDescriptor property = TypeDescriptor.GetProperties(component)[name];
			if (!Equals(property.GetValue(component), value))
				property.SetValue(component, value);
		}

		private void BeginStep()
		{
			if (m_stepDepth++ == 0)
			{
				m_stepSnapshot = SaveLayout().OuterXml;
				m_stepChanged = false;
			}
		}

		private void EndStep()
		{
			if (--m_stepDepth == 0 && m_stepChanged)
			{
				m_undo.Push(m_stepSnapshot);
				m_redo.Clear();
			}
		}

		public void Undo()
		{
			Focus();
			Restore(m_undo, m_redo);
		}

		public void Redo()
		{
			Focus();
			Restore(m_redo, m_undo);
		}

		private void Restore(Stack<string> from, Stack<string> to)
		{
			if (from.Count == 0)
				return;
			to.Push(SaveLayout().OuterXml);
			XmlDocument layout = new XmlDocument();
			layout.LoadXml(from.Pop());
			LoadDocument(layout);
			SurfaceChanged();
		}

		#endregion

		#region Selection

		private void SetSelection(ICollection<IComponent> components, IComponent primary)
		{
			if (m_mode != ModeOption.Design)
				return;
			if (SelectionChanging != null)
				SelectionChanging(this, new SelectionEventArgs());
			m_selection = new List<IComponent>(components);
			m_primary = primary;
			if (m_primary == null && m_selection.Count > 0)
				m_primary = m_selection[m_selection.Count - 1];
			ShowSelectionInGrid();
			if (SelectionChanged != null)
				SelectionChanged(this, new SelectionEventArgs());
			Invalidate();
		}

		/// <summary>
		/// A plain click selects one component, or makes an already selected one the primary;
		/// Ctrl-click adds or removes it.
		/// </summary>
		private void SelectByClick(IComponent component)
		{
			List<IComponent> selection = new List<IComponent>(m_selection);
			if ((ModifierKeys & Keys.Control) != 0)
			{
				if (selection.Remove(component))
				{
					SetSelection(selection, null);
					return;
				}
				selection.Add(component);
			}
			else if (!selection.Contains(component))
				selection = new List<IComponent>(new IComponent[] { component });
			SetSelection(selection, component);
		}

		private void ShowSelectionInGrid()
		{
			if (m_propertyGrid == null)
				return;
			if (m_selection.Count > 0)
				m_propertyGrid.SelectedObjects = m_selection.ToArray();
			else
				m_propertyGrid.SelectedObject = this;
		}

		public void SelectAllComponents()
		{
			Focus();
			List<IComponent> all = AllComponents();
			SetSelection(all, all.Count > 0 ? all[0] : null);
		}

		private List<Control> SelectedControls()
		{
			List<Control> controls = new List<Control>();
			foreach (IComponent component in m_selection)
				if (OnSurface(component))
					controls.Add((Control)component);
			return controls;
		}

		private Control Reference(List<Control> controls)
		{
			return controls.Contains(m_primary as Control) ? (Control)m_primary : controls[0];
		}

		#endregion

		/// <summary>
		/// Placed controls keep their layout coordinates when the host window scales itself.
		/// </summary>
		protected override void ScaleCore(float dx, float dy)
		{
			Rectangle[] bounds = new Rectangle[Controls.Count];
			for (int i = 0; i < bounds.Length; i++)
				bounds[i] = Controls[i].Bounds;
			base.ScaleCore(dx, dy);
			for (int i = 0; i < bounds.Length; i++)
				Controls[i].Bounds = bounds[i];
		}

		#region Mouse, painting and parent

		private void HookMouseDown(Control control)
		{
			control.MouseDown += new MouseEventHandler(OnPlacedMouseDown);
			foreach (Control child in control.Controls)
				HookMouseDown(child);
		}

		/// <summary>
		/// In design mode a mouse button on a placed control selects it and goes no further, so
		/// the control does not act (a check box does not toggle). While a menu is open Mono hands
		/// the button-down to the control itself, past this filter, and the control takes the
		/// capture: its other mouse-button messages then reach it moved off the control, so that it
		/// lets go of the mouse without acting.
		/// </summary>
		private class DesignClickFilter : IMessageFilter
		{
			private const int WM_LBUTTONDOWN = 0x201;
			private const int WM_MBUTTONDBLCLK = 0x209;

			public bool PreFilterMessage(ref Message m)
			{
				if (m.Msg < WM_LBUTTONDOWN || m.Msg > WM_MBUTTONDBLCLK)
					return false;
				Control target = Control.FromChildHandle(m.HWnd);
				for (Control control = target; control != null; control = control.Parent)
				{
					FormDesigner designer = control.Parent as FormDesigner;
					if (designer != null && designer.m_mode == ModeOption.Design)
					{
						if (m.Msg == WM_LBUTTONDOWN)
							designer.OnPlacedMouseDown(control, null);
						else if (target.Capture)
						{
							Message moved = Message.Create(m.HWnd, m.Msg, m.WParam, new IntPtr(-1));
							target.WindowTarget.OnMessage(ref moved);
						}
						return true;
					}
				}
				return false;
			}
		}

		private void OnPlacedMouseDown(object sender, MouseEventArgs e)
		{
			if (m_mode != ModeOption.Design)
				return;
			Focus();
			Control control = (Control)sender;
			while (control.Parent != null && control.Parent != this)
				control = control.Parent;
			SelectByClick(control);
		}

		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);
			if (m_mode != ModeOption.Design || e.Button != MouseButtons.Left)
				return;
			Focus();
			List<IComponent> tray = TrayComponents();
			for (int i = 0; i < tray.Count; i++)
				if (TrayRectangle(i).Contains(e.Location))
				{
					SelectByClick(tray[i]);
					return;
				}
			if (m_currentToolType == null)
			{
				SetSelection(new IComponent[0], null);
				return;
			}
			BeginStep();
			IComponent component = (IComponent)Activator.CreateInstance(m_currentToolType);
			if (component is Control)
				((Control)component).Location = e.Location;
			AddComponent(component, null);
			m_currentToolType = null;
			SurfaceChanged();
			EndStep();
			SetSelection(new IComponent[] { component }, component);
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			if (m_mode != ModeOption.Design)
				return;
			List<IComponent> tray = TrayComponents();
			for (int i = 0; i < tray.Count; i++)
			{
				Rectangle box = TrayRectangle(i);
				e.Graphics.FillRectangle(SystemBrushes.Info, box);
				e.Graphics.DrawRectangle(m_selection.Contains(tray[i]) ? Pens.Blue : Pens.Gray, box);
				e.Graphics.DrawString(tray[i].Site.Name, Font, SystemBrushes.InfoText, box.X + 4, box.Y + 4);
			}
			foreach (Control control in SelectedControls())
			{
				Rectangle frame = control.Bounds;
				frame.Inflate(3, 3);
				using (Pen pen = new Pen(control == m_primary ? Color.Blue : Color.Gray, 2))
					e.Graphics.DrawRectangle(pen, frame);
			}
		}

		/// <summary>
		/// Also raised when an ancestor, such as the window that holds the designer, gets a new
		/// parent.
		/// </summary>
		protected override void OnParentChanged(EventArgs e)
		{
			foreach (Control ancestor in m_ancestors)
				ancestor.ParentChanged -= new EventHandler(OnAncestorParentChanged);
			m_ancestors.Clear();
			for (Control ancestor = Parent; ancestor != null; ancestor = ancestor.Parent)
			{
				ancestor.ParentChanged += new EventHandler(OnAncestorParentChanged);
				m_ancestors.Add(ancestor);
			}
			base.OnParentChanged(e);
		}

		private void OnAncestorParentChanged(object sender, EventArgs e)
		{
			OnParentChanged(e);
		}

		#endregion

		#region Layout

		public XmlDocument SaveLayout()
		{
			return BuildLayout(AllComponents());
		}

		public void SaveLayout(string filename)
		{
			SaveLayout().Save(filename);
			m_dirty = false;
		}

		public void LoadLayout(string filename)
		{
			XmlDocument layout = new XmlDocument();
			layout.Load(filename);
			LoadDocument(layout);
			m_dirty = false;
			m_undo.Clear();
			m_redo.Clear();
		}

		/// <summary>
		/// The surface element holds the non-visual components in the order placed, then its
		/// Controls property with the controls in z-order.
		/// </summary>
		private XmlDocument BuildLayout(List<IComponent> components)
		{
			XmlDocument layout = new XmlDocument();
			XmlElement root = layout.CreateElement("Object");
			root.SetAttribute("type", GetType().AssemblyQualifiedName);
			root.SetAttribute("name", Name);
			layout.AppendChild(root);
			foreach (IComponent component in components)
				if (!OnSurface(component))
					root.AppendChild(WriteComponent(layout, component));
			XmlElement controls = layout.CreateElement("Property");
			controls.SetAttribute("name", "Controls");
			root.AppendChild(controls);
			foreach (Control control in Controls)
				if (components.Contains(control))
					controls.AppendChild(WriteComponent(layout, control));
			if (SerializeForm != null)
				SerializeForm(this, new SerializeComponentEventArgs(root));
			return layout;
		}

		private XmlElement WriteComponent(XmlDocument layout, IComponent component)
		{
			XmlElement element = layout.CreateElement("Object");
			element.SetAttribute("type", component.GetType().AssemblyQualifiedName);
			element.SetAttribute("name", component.Site.Name);
			foreach (PropertyDescriptor property in TypeDescriptor.GetProperties(component))
			{
				// Name is the element's own; Visible reads False whenever the designer page is hidden.
				if (!property.IsBrowsable || property.IsReadOnly || property.Name == "Name" || property.Name == "Visible"
					|| property.SerializationVisibility == DesignerSerializationVisibility.Hidden)
					continue;
				TypeConverter converter = property.Converter;
				if (!converter.CanConvertTo(typeof(string)) || !converter.CanConvertFrom(typeof(string)))
					continue;
				try
				{
					if (!property.ShouldSerializeValue(component))
						continue;
					XmlElement value = layout.CreateElement("Property");
					value.SetAttribute("name", property.Name);
					value.InnerText = converter.ConvertToInvariantString(property.GetValue(component));
					element.AppendChild(value);
				}
				catch (Exception)
				{
					// A value that cannot be read or written as text stays out of the layout.
				}
			}
			if (SerializeComponent != null)
				SerializeComponent(this, new SerializeComponentEventArgs(element));
			return element;
		}

		private void LoadDocument(XmlDocument layout)
		{
			SetSelection(new IComponent[0], null);
			m_loading = true;
			try
			{
				foreach (IComponent component in AllComponents())
					RemoveComponent(component);
				LoadComponents(layout.DocumentElement, false);
				if (DeserializeForm != null)
					DeserializeForm(this, new DeserializeComponentEventArgs(layout.DocumentElement));
			}
			finally
			{
				m_loading = false;
			}
			Enabled = true;
		}

		/// <summary>
		/// Each component is added before its saved properties are applied. Pasted copies get new
		/// names.
		/// </summary>
		private List<IComponent> LoadComponents(XmlElement parent, bool newNames)
		{
			List<IComponent> loaded = new List<IComponent>();
			foreach (XmlNode node in parent.ChildNodes)
			{
				XmlElement element = node as XmlElement;
				if (element == null)
					continue;
				if (element.Name == "Property" && element.GetAttribute("name") == "Controls")
					loaded.AddRange(LoadComponents(element, newNames));
				if (element.Name != "Object")
					continue;
				IComponent component = (IComponent)Activator.CreateInstance(FindType(element.GetAttribute("type")));
				AddComponent(component, newNames ? null : element.GetAttribute("name"));
				PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(component);
				foreach (XmlNode child in element.ChildNodes)
				{
					XmlElement value = child as XmlElement;
					if (value == null || value.Name != "Property" || value.HasAttribute("custom"))
						continue;
					PropertyDescriptor property = properties[value.GetAttribute("name")];
					if (property != null)
						property.SetValue(component, property.Converter.ConvertFromInvariantString(value.InnerText));
				}
				if (DeserializeComponent != null)
					DeserializeComponent(this, new DeserializeComponentEventArgs(element));
				loaded.Add(component);
			}
			return loaded;
		}

		#endregion

		#region Edit commands

		private static XmlDocument ClipboardLayout()
		{
			string text = Clipboard.GetText();
			if (text == null || !text.StartsWith("<Object"))
				return null;
			XmlDocument layout = new XmlDocument();
			try
			{
				layout.LoadXml(text);
			}
			catch (XmlException)
			{
				return null;
			}
			return layout;
		}

		public void CopySelectedComponentsToClipboard()
		{
			Focus();
			if (m_selection.Count > 0)
				Clipboard.SetText(BuildLayout(m_selection).OuterXml);
		}

		public void CutSelectedComponentsToClipboard()
		{
			CopySelectedComponentsToClipboard();
			DeleteSelectedComponents();
		}

		/// <summary>
		/// Copies get new names and move one grid step down and right; they become the selection.
		/// </summary>
		public void PasteComponentsFromClipboard()
		{
			Focus();
			XmlDocument layout = ClipboardLayout();
			if (layout == null)
				throw new InvalidOperationException("The clipboard holds no layout to paste.");
			BeginStep();
			List<IComponent> pasted;
			m_loading = true;
			try
			{
				pasted = LoadComponents(layout.DocumentElement, true);
			}
			finally
			{
				m_loading = false;
			}
			foreach (IComponent component in pasted)
				if (OnSurface(component))
					((Control)component).Location += new Size(GridStep, GridStep);
			SurfaceChanged();
			EndStep();
			SetSelection(pasted, null);
		}

		public void DeleteSelectedComponents()
		{
			Focus();
			if (m_selection.Count == 0)
				return;
			IComponent[] doomed = m_selection.ToArray();
			BeginStep();
			SetSelection(new IComponent[0], null);
			foreach (IComponent component in doomed)
				RemoveComponent(component);
			SurfaceChanged();
			EndStep();
		}

		/// <summary>
		/// TabIndex 0..n-1 in reading order: top to bottom, then left to right.
		/// </summary>
		public void EditTabOrder()
		{
			Focus();
			List<Control> controls = new List<Control>();
			foreach (Control control in Controls)
				controls.Add(control);
			controls.Sort(delegate(Control a, Control b)
			{
				return a.Top != b.Top ? a.Top.CompareTo(b.Top) : a.Left.CompareTo(b.Left);
			});
			BeginStep();
			for (int i = 0; i < controls.Count; i++)
				SetProperty(controls[i], "TabIndex", i);
			EndStep();
		}

		#endregion

		#region Format commands

		private static int Snap(int value)
		{
			return (int)Math.Floor(value / (double)GridStep + 0.5) * GridStep;
		}

		public void AdjustSelectedComponentsAlignment(AlignCommand command)
		{
			Focus();
			List<Control> controls = SelectedControls();
			if (controls.Count == 0)
				return;
			Control reference = Reference(controls);
			Rectangle group = controls[0].Bounds;
			foreach (Control control in controls)
				group = Rectangle.Union(group, control.Bounds);
			BeginStep();
			foreach (Control control in controls)
			{
				Point location = control.Location;
				switch (command)
				{
					case AlignCommand.Left: location.X = reference.Left; break;
					case AlignCommand.Right: location.X = reference.Right - control.Width; break;
					case AlignCommand.Top: location.Y = reference.Top; break;
					case AlignCommand.Bottom: location.Y = reference.Bottom - control.Height; break;
					case AlignCommand.VertCenters: location.X = reference.Left + (reference.Width - control.Width) / 2; break;
					case AlignCommand.HorzCenters: location.Y = reference.Top + (reference.Height - control.Height) / 2; break;
					case AlignCommand.CenterHorz: location.X += (ClientSize.Width - group.Width) / 2 - group.Left; break;
					case AlignCommand.CenterVert: location.Y += (ClientSize.Height - group.Height) / 2 - group.Top; break;
					case AlignCommand.Grid: location = new Point(Snap(location.X), Snap(location.Y)); break;
				}
				SetProperty(control, "Location", location);
			}
			EndStep();
		}

		public void AdjustSelectedComponentsSize(SizingCommand command)
		{
			Focus();
			List<Control> controls = SelectedControls();
			if (controls.Count == 0)
				return;
			Control reference = Reference(controls);
			BeginStep();
			foreach (Control control in controls)
			{
				Size size = control.Size;
				switch (command)
				{
					case SizingCommand.Width: size.Width = reference.Width; break;
					case SizingCommand.Height: size.Height = reference.Height; break;
					case SizingCommand.Both: size = reference.Size; break;
					case SizingCommand.Grid: size = new Size(Math.Max(GridStep, Snap(size.Width)), Math.Max(GridStep, Snap(size.Height))); break;
				}
				SetProperty(control, "Size", size);
			}
			EndStep();
		}

		/// <summary>
		/// Works on the controls in left-to-right order (top-to-bottom for the Vert commands); the
		/// first control stays, and MakeEqual keeps the last one too.
		/// </summary>
		public void AdjustSelectedComponentsSpacing(SpacingCommand command)
		{
			Focus();
			bool vertical = command >= SpacingCommand.VertConcatenate;
			SpacingCommand kind = vertical ? (SpacingCommand)(command - SpacingCommand.VertConcatenate) : command;
			List<Control> controls = SelectedControls();
			if (controls.Count < 2)
				return;
			controls.Sort(delegate(Control a, Control b)
			{
				return vertical ? a.Top.CompareTo(b.Top) : a.Left.CompareTo(b.Left);
			});
			int n = controls.Count;
			int[] start = new int[n];
			int[] length = new int[n];
			for (int i = 0; i < n; i++)
			{
				start[i] = vertical ? controls[i].Top : controls[i].Left;
				length[i] = vertical ? controls[i].Height : controls[i].Width;
			}
			int free = start[n - 1] - start[0];
			for (int i = 0; i < n - 1; i++)
				free -= length[i];
			int[] moved = new int[n];
			moved[0] = start[0];
			for (int i = 1; i < n; i++)
			{
				int gap = start[i] - start[i - 1] - length[i - 1];
				switch (kind)
				{
					case SpacingCommand.Concatenate: gap = 0; break;
					case SpacingCommand.Increase: gap += GridStep; break;
					case SpacingCommand.Decrease: gap = Math.Max(0, gap - GridStep); break;
					case SpacingCommand.MakeEqual: gap = free / (n - 1); break;
				}
				moved[i] = moved[i - 1] + length[i - 1] + gap;
			}
			if (kind == SpacingCommand.MakeEqual)
				moved[n - 1] = start[n - 1];
			BeginStep();
			for (int i = 0; i < n; i++)
			{
				Point location = controls[i].Location;
				if (vertical)
					location.Y = moved[i];
				else
					location.X = moved[i];
				SetProperty(controls[i], "Location", location);
			}
			EndStep();
		}

		public void BringSelectedComponentsToFront()
		{
			Reorder(true);
		}

		public void SendSelectedComponentsToBack()
		{
			Reorder(false);
		}

		private void Reorder(bool toFront)
		{
			Focus();
			List<Control> controls = SelectedControls();
			if (controls.Count == 0)
				return;
			BeginStep();
			foreach (Control control in controls)
			{
				if (toFront)
					control.BringToFront();
				else
					control.SendToBack();
			}
			SurfaceChanged();
			EndStep();
		}

		#endregion
	}
}
