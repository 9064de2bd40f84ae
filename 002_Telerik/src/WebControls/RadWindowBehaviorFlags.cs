namespace Telerik.WebControls
{
	using System;

	/// <summary>
	/// The states a window can start in (None, Minimize, Maximize, Pin) and the titlebar commands
	/// it offers.
	/// </summary>
	[Flags]
	public enum RadWindowBehaviorFlags
	{
		None = 0,
		Minimize = 1,
		Close = 2,
		Pin = 4,
		Maximize = 8,
		Reload = 16,
		Default = Minimize | Close | Pin | Maximize | Reload
	}
}
