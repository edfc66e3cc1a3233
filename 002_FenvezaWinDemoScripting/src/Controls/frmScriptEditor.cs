/*
 * Script text lives only in the text box, so Script reads and writes it directly; with
 * AcceptsReturn on, Enter adds a line instead of pressing OK, which closes the window with
 * DialogResult.OK.
 */
using System.Windows.Forms;

namespace Fenveza.Win.Demo.Scripting.Controls
{
	/// <summary>
	/// Dialog opened by ScriptEditor to edit a control's click script.
	/// </summary>
	public class frmScriptEditor : System.Windows.Forms.Form
	{
		private System.Windows.Forms.TextBox txtScript;
		private System.Windows.Forms.Button btnOK;

		public frmScriptEditor()
		{
			InitializeComponent();
		}

		public string Script
		{
			get { return txtScript.Text; }
			set { txtScript.Text = value; }
		}

		private void InitializeComponent()
		{
			this.txtScript = new System.Windows.Forms.TextBox();
			this.btnOK = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// txtScript
			// 
			this.txtScript.AcceptsReturn = true;
			this.txtScript.AcceptsTab = true;
			this.txtScript.Dock = System.Windows.Forms.DockStyle.Fill;
			this.txtScript.Font = new System.Drawing.Font("Courier New", 9F);
			this.txtScript.Multiline = true;
			this.txtScript.Name = "txtScript";
			this.txtScript.ScrollBars = System.Windows.Forms.ScrollBars.Both;
			this.txtScript.TabIndex = 0;
			// 
			// btnOK
			// 
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.btnOK.Name = "btnOK";
			this.btnOK.TabIndex = 1;
			this.btnOK.Text = "OK";
			// 
			// frmScriptEditor
			// 
			this.AcceptButton = this.btnOK;
			this.ClientSize = new System.Drawing.Size(400, 240);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.txtScript,
																		  this.btnOK});
			this.Name = "frmScriptEditor";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Script Editor";
			this.ResumeLayout(false);
		}
	}
}
