/*
 * CheckBox that keeps VBScript click-handler code in its Script property. The property grid edits
 * it through ScriptEditor, and it starts as an empty string.
 */
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Design;

namespace Fenveza.Win.Demo.Scripting.Controls
{
	public class CCheckBox : CheckBox, IScriptable
	{
		public CCheckBox()
		{
		}

		private string m_script="";

		[
		DescriptionAttribute("Click handler VBScript code for this control"),
		Editor(typeof(ScriptEditor), typeof(UITypeEditor))
		] 
		public string Script
		{
			get { return m_script;}
			set { m_script = value;}
		}
	}
}
