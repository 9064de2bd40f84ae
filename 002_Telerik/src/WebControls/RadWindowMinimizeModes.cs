namespace Telerik.WebControls
{
	/// <summary>
	/// Where a minimized window goes: the bar along the page's bottom, or the minimize zone element.
	/// </summary>
	public enum RadWindowMinimizeModes
	{
		ToTaskbar = 0,
		ToTaskbarMinimizeZone = 1
	}
}
