// Stand-in for the COM Script Control (MSScriptControl) that the scripting demo drives. It keeps
// the code added and runs one Sub of it by name; the only statement it knows is
// MsgBox "text", which shows a message box with that text.
using System;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace MSScriptControl
{
	public interface ScriptControl
	{
		string Language { get; set; }
		void Reset();
		void AddCode(string code);
		object Run(string procedureName);
	}

	public class ScriptControlClass : ScriptControl
	{
		private string m_language = "";
		private StringBuilder m_code = new StringBuilder();

		public string Language
		{
			get { return m_language; }
			set
			{
				if (!string.Equals(value, "vbscript", StringComparison.OrdinalIgnoreCase))
					throw new NotSupportedException("The script language " + value + " is not supported.");
				m_language = value;
			}
		}

		public void Reset()
		{
			m_code.Length = 0;
		}

		public void AddCode(string code)
		{
			m_code.AppendLine(code);
		}

		/// <summary>
		/// Runs the statements between "Sub name()" and "End Sub", the name matched case-insensitively.
		/// </summary>
		public object Run(string procedureName)
		{
			string[] lines = m_code.ToString().Split(new string[] { "\r\n", "\n" }, StringSplitOptions.None);
			Regex header = new Regex(@"^Sub\s+" + Regex.Escape(procedureName) + @"\s*(\(\s*\))?$", RegexOptions.IgnoreCase);
			Regex msgBox = new Regex("^MsgBox\\s+\"(.*)\"$", RegexOptions.IgnoreCase);
			int line = 0;
			while (line < lines.Length && !header.IsMatch(lines[line].Trim()))
				line++;
			if (line == lines.Length)
				throw new MissingMethodException("The script has no Sub " + procedureName + ".");
			for (line++; line < lines.Length; line++)
			{
				string statement = lines[line].Trim();
				if (Regex.IsMatch(statement, @"^End\s+Sub$", RegexOptions.IgnoreCase))
					return null;
				Match match = msgBox.Match(statement);
				if (match.Success)
					MessageBox.Show(match.Groups[1].Value.Replace("\"\"", "\""));
				else if (statement.Length > 0)
					throw new NotSupportedException("Statement not supported in Sub " + procedureName + ": " + statement);
			}
			throw new InvalidOperationException("Sub " + procedureName + " has no End Sub.");
		}
	}
}
