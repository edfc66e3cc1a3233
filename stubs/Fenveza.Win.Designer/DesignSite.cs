// Stand-in for the form-designer control library: the container and sites of the placed
// components. Property changes made through a property descriptor (the grid, the designer's
// commands) reach the designer through IComponentChangeService; ITypeDescriptorFilterService
// adds the Name row while renaming is allowed.
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace Fenveza.Win.Designer
{
	internal class DesignContainer : Container
	{
		private FormDesigner m_designer;

		public DesignContainer(FormDesigner designer)
		{
			m_designer = designer;
		}

		protected override ISite CreateSite(IComponent component, string name)
		{
			return new DesignSite(m_designer, this, component, name);
		}
	}

	internal class DesignSite : ISite, IComponentChangeService, ITypeDescriptorFilterService
	{
		private FormDesigner m_designer;
		private IContainer m_container;
		private IComponent m_component;
		private string m_name;

		public DesignSite(FormDesigner designer, IContainer container, IComponent component, string name)
		{
			m_designer = designer;
			m_container = container;
			m_component = component;
			m_name = name;
		}

		public IComponent Component { get { return m_component; } }
		public IContainer Container { get { return m_container; } }
		public bool DesignMode { get { return m_designer.Mode == ModeOption.Design; } }

		public string Name
		{
			get { return m_name; }
			set { m_designer.Rename(m_component, value); }
		}

		internal void SetName(string name)
		{
			m_name = name;
		}

		public object GetService(Type serviceType)
		{
			if (serviceType == typeof(IComponentChangeService) || serviceType == typeof(ITypeDescriptorFilterService))
				return this;
			return null;
		}

		public void OnComponentChanging(object component, MemberDescriptor member)
		{
			m_designer.OnComponentChanging();
		}

		public void OnComponentChanged(object component, MemberDescriptor member, object oldValue, object newValue)
		{
			m_designer.OnComponentChanged(component, member, oldValue, newValue);
		}

		// Raised by the designer itself; nothing listens here.
		public event ComponentEventHandler ComponentAdded { add { } remove { } }
		public event ComponentEventHandler ComponentAdding { add { } remove { } }
		public event ComponentChangedEventHandler ComponentChanged { add { } remove { } }
		public event ComponentChangingEventHandler ComponentChanging { add { } remove { } }
		public event ComponentEventHandler ComponentRemoved { add { } remove { } }
		public event ComponentEventHandler ComponentRemoving { add { } remove { } }
		public event ComponentRenameEventHandler ComponentRename { add { } remove { } }

		public bool FilterAttributes(IComponent component, IDictionary attributes)
		{
			return true;
		}

		public bool FilterEvents(IComponent component, IDictionary events)
		{
			return true;
		}

		public bool FilterProperties(IComponent component, IDictionary properties)
		{
			if (m_designer.AllowRenaming)
				properties["Name"] = new NamePropertyDescriptor(this);
			// Not cached, since AllowRenaming can change.
			return false;
		}
	}

	/// <summary>
	/// The Name row of the grid: setting it renames the component through its site.
	/// </summary>
	internal class NamePropertyDescriptor : PropertyDescriptor
	{
		private DesignSite m_site;

		public NamePropertyDescriptor(DesignSite site)
			: base("Name", new Attribute[] { new ParenthesizePropertyNameAttribute(true), new CategoryAttribute("Design") })
		{
			m_site = site;
		}

		public override Type ComponentType { get { return m_site.Component.GetType(); } }
		public override bool IsReadOnly { get { return false; } }
		public override Type PropertyType { get { return typeof(string); } }
		public override bool CanResetValue(object component) { return false; }
		public override void ResetValue(object component) { }
		public override bool ShouldSerializeValue(object component) { return false; }

		public override object GetValue(object component)
		{
			return m_site.Name;
		}

		public override void SetValue(object component, object value)
		{
			m_site.Name = (string)value;
		}
	}
}
