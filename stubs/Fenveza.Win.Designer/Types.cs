// Stand-in for the form-designer control library (namespace Fenveza.Win.Designer) that the
// three demos are written against and that is not to be had: only the types and members the
// demos call, written from their callers.
using System;
using System.Collections;
using System.ComponentModel;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using System.Xml;

namespace Fenveza.Win.Designer
{
	/// <summary>
	/// The demos name the same two modes differently: Designer is Design, View and Preview are Run.
	/// </summary>
	public enum ModeOption { Design = 0, Run = 1, View = 1, Designer = 0, Preview = 1 }

	public enum SpacingCommand { Concatenate, Increase, Decrease, MakeEqual, VertConcatenate, VertIncrease, VertDecrease, VertMakeEqual }

	public enum SizingCommand { Both, Width, Height, Grid }

	public enum AlignCommand { Left, Top, Right, Bottom, HorzCenters, VertCenters, CenterHorz, CenterVert, Grid }

	public delegate void SelectionEventHandler(object sender, SelectionEventArgs e);
	public delegate void SerializeComponentEventHandler(object sender, SerializeComponentEventArgs e);
	public delegate void DeserializeComponentEventHandler(object sender, DeserializeComponentEventArgs e);

	public class SelectionEventArgs : EventArgs
	{
	}

	/// <summary>
	/// Lets a host write extra values onto the layout element of the surface or of one component.
	/// </summary>
	public class SerializeComponentEventArgs : EventArgs
	{
		private XmlElement m_element;

		internal SerializeComponentEventArgs(XmlElement element)
		{
			m_element = element;
		}

		public void WriteProperty(string name, object value, object defaultValue)
		{
			if (Equals(value, defaultValue))
				return;
			XmlElement prop = m_element.OwnerDocument.CreateElement("Property");
			prop.SetAttribute("name", name);
			prop.SetAttribute("custom", value.GetType().AssemblyQualifiedName);
			TypeConverter converter = TypeDescriptor.GetConverter(value);
			if (converter.CanConvertTo(typeof(string)) && converter.CanConvertFrom(typeof(string)))
				prop.InnerText = converter.ConvertToInvariantString(value);
			else
			{
				// Values without a string form are kept whole, so reading gives an equal object.
				MemoryStream stream = new MemoryStream();
				new BinaryFormatter().Serialize(stream, value);
				prop.SetAttribute("binary", "true");
				prop.InnerText = Convert.ToBase64String(stream.ToArray());
			}
			m_element.InsertBefore(prop, m_element.FirstChild);
		}
	}

	/// <summary>
	/// Reads back what SerializeComponentEventArgs.WriteProperty wrote for the same element.
	/// </summary>
	public class DeserializeComponentEventArgs : EventArgs
	{
		private XmlElement m_element;

		internal DeserializeComponentEventArgs(XmlElement element)
		{
			m_element = element;
		}

		public object ReadProperty(string name, object defaultValue)
		{
			foreach (XmlNode node in m_element.ChildNodes)
			{
				XmlElement prop = node as XmlElement;
				if (prop == null || prop.Name != "Property" || prop.GetAttribute("name") != name || !prop.HasAttribute("custom"))
					continue;
				if (prop.GetAttribute("binary") == "true")
					return new BinaryFormatter().Deserialize(new MemoryStream(Convert.FromBase64String(prop.InnerText)));
				Type type = FormDesigner.FindType(prop.GetAttribute("custom"));
				return TypeDescriptor.GetConverter(type).ConvertFromInvariantString(prop.InnerText);
			}
			return defaultValue;
		}
	}
}
