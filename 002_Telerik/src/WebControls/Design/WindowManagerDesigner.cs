namespace Telerik.WebControls.Design
{
	using System;
	using System.Web.UI.Design;

	/// <summary>
	/// The designer of RadWindowManager. A visual designer has no request to render the manager
	/// with, so it shows a placeholder.
	/// </summary>
	public class WindowManagerDesigner : ControlDesigner
	{
		public override string GetDesignTimeHtml()
		{
			return CreatePlaceHolderDesignTimeHtml("RadWindowManager: client windows");
		}
	}
}
