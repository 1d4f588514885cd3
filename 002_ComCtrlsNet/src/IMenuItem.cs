namespace ComCtrlsNet
{
	/// <summary>
	/// A menu command as menus show and run it.
	/// </summary>
	public interface IMenuItem
	{
		string Text { get; set; }
		bool Enabled { get; set; }
		bool Visible { get; set; }
		void PerformClick();
	}
}
