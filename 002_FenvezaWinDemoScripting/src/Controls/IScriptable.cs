namespace Fenveza.Win.Demo.Scripting.Controls
{
	/// <summary>
	/// A control that carries the VBScript code run when it is clicked in run mode.
	/// </summary>
	public interface IScriptable
	{
		string Script { get; set; }
	}
}
