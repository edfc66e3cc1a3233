/*
 * Property-grid editor for Script values that opens frmScriptEditor as a modal dialog and returns
 * the edited text. A blank script is first replaced by a click Sub template named after the
 * control. Without a context instance or an editor service, the value comes back unchanged.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms.Design;

namespace Fenveza.Win.Demo.Scripting.Controls
{
	public class ScriptEditor : UITypeEditor
	{
		private IWindowsFormsEditorService service = null;

		public override UITypeEditorEditStyle GetEditStyle(
			ITypeDescriptorContext context)
		{
			// Modal editing is offered only when an instance is being edited.
			if (context != null && context.Instance != null) 
				return UITypeEditorEditStyle.Modal;
			return base.GetEditStyle(context);
		}
	

		public override object EditValue(ITypeDescriptorContext context, 
			IServiceProvider provider, 
			object value)
		{
			if (context != null && context.Instance != null && provider != null)
			{				
				service = (IWindowsFormsEditorService) provider.GetService(
					typeof(IWindowsFormsEditorService));
				
				if (service != null)
				{
					frmScriptEditor editor = new frmScriptEditor();
					if (value != null)
					{
						string sVal = value.ToString().Trim();
						if (sVal.Length == 0) 
						{
							Control c = (Control)context.Instance;

							// For a control named button1, the template is 'Sub button1_Click()',
							// then a MsgBox line 'button1 clicked.', then 'End Sub'.
							string sub = "Sub " + c.Name + "_Click()"; 
							sVal = sub + 
								Environment.NewLine + 
								"   MsgBox \"" + 
								c.Name + 
								" clicked." + 
								"\"" + 
								Environment.NewLine + 
								"End Sub";
						}
						editor.Script = sVal;
					}
				
					service.ShowDialog(editor);

					// The dialog's text is returned whichever way the dialog was closed.
					string script = editor.Script;
					editor.Dispose();
					return script;
				}
			}
			return value;
		}
	}
}
