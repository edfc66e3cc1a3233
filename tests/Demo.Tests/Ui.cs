using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Fenveza.Win.Designer;

namespace Demo.Tests
{
	/// <summary>
	/// Drives the programs' own windows as a user does: idle passes, clicks, and answers to the
	/// modal windows (message boxes, file dialogs) that a command opens.
	/// </summary>
	static class Ui
	{
		public static T Field<T>(object target, string name)
		{
			return (T)target.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(target);
		}

		/// <summary>
		/// Shows a demo's main window and opens a new designer window in it (File New).
		/// </summary>
		public static T Start<T>() where T : Form, new()
		{
			T mdi = new T();
			mdi.Show();
			Click(mdi, "mnuFileNew");
			return mdi;
		}

		public static void Click(object mdi, string menuItem)
		{
			Field<MenuItem>(mdi, menuItem).PerformClick();
			Idle();
		}

		/// <summary>
		/// An idle pass of the message loop: every command's update handler runs.
		/// </summary>
		public static void Idle()
		{
			Application.DoEvents();
			Application.RaiseIdle(EventArgs.Empty);
		}

		public static void Raise(object target, string method, EventArgs e)
		{
			target.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance, null, new Type[] { e.GetType() }, null)
				.Invoke(target, new object[] { e });
		}

		public static void MouseDownAt(Control target, int x, int y)
		{
			Raise(target, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, x, y, 0));
		}

		public static FormDesigner Designer(Form mdi)
		{
			return (FormDesigner)mdi.ActiveMdiChild.GetType().GetProperty("Designer").GetValue(mdi.ActiveMdiChild, null);
		}

		/// <summary>
		/// Picks a toolbox entry by name and clicks the active designer's surface at x, y.
		/// </summary>
		public static IComponent Place(Form mdi, string tool, int x, int y)
		{
			ListView toolBox = Field<ListView>(mdi, "m_toolBox");
			foreach (ListViewItem item in toolBox.Items)
				item.Selected = (item.Text == tool);
			Raise(toolBox, "OnClick", EventArgs.Empty);
			MouseDownAt(Designer(mdi), x, y);
			Idle();
			return Designer(mdi).PrimarySelection;
		}

		/// <summary>
		/// Runs action and answers the modal window it opens with result; returns the message shown.
		/// </summary>
		public static string Answer(DialogResult result, Action action)
		{
			return Answer(result, action, null);
		}

		/// <summary>
		/// As Answer, with read giving what the modal window shows (and may change it first).
		/// </summary>
		public static string Answer(DialogResult result, Action action, Func<Form, string> read)
		{
			string[] shown = Answers(action, read, result);
			return shown.Length > 0 ? shown[0] : null;
		}

		/// <summary>
		/// Runs action and answers the modal windows it opens, one after another, with results;
		/// returns what each showed.
		/// </summary>
		public static string[] Answers(Action action, Func<Form, string> read, params DialogResult[] results)
		{
			List<string> shown = new List<string>();
			Form answered = null;
			Timer timer = new Timer();
			timer.Interval = 50;
			timer.Tick += delegate
			{
				foreach (Form form in Application.OpenForms)
					if (form.Modal && form != answered)
					{
						answered = form;
						if (shown.Count + 1 == results.Length)
							timer.Stop();
						FieldInfo text = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
						shown.Add(read != null ? read(form) : text == null ? form.Text : (string)text.GetValue(form));
						if (text == null && form.AcceptButton != null)
							((Button)form.AcceptButton).PerformClick(); // a file dialog takes its name only from its own OK button
						else
							form.DialogResult = results[shown.Count - 1];
						break;
					}
			};
			timer.Start();
			action();
			timer.Stop();
			timer.Dispose();
			return shown.ToArray();
		}

		/// <summary>
		/// What action writes to the console.
		/// </summary>
		public static string ConsoleOutput(Action action)
		{
			TextWriter console = Console.Out;
			StringWriter output = new StringWriter();
			Console.SetOut(output);
			try
			{
				action();
			}
			finally
			{
				Console.SetOut(console);
			}
			return output.ToString();
		}

		public static string TempFile()
		{
			return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xml");
		}
	}
}
