namespace Telerik.WebControls
{
	using System;
	using System.ComponentModel;
	using System.Web.UI.WebControls;
	using Telerik.RadWindowUtils;

	/// <summary>
	/// The base WebControl of the Rad controls: ViewState-backed settings and the paths of the
	/// RadControls folder.
	/// </summary>
	public abstract class RadControl : WebControl
	{
		/// <summary>
		/// Returns the path with exactly one "/" appended when it does not already end with one.
		/// </summary>
		public static string EndWithSlash(string path)
		{
			return Utility.VerifyTrailingSlash(path);
		}
		/// <summary>
		/// Returns the ViewState value of the key, or the default when the key has not been set.
		/// </summary>
		protected object GetValueFromViewState(string key, object defaultValue)
		{
			object value = ViewState[key];
			return value == null ? defaultValue : value;
		}
		/// <summary>
		/// Specifies the skin used.
		/// </summary>
		[
		DescriptionAttribute("Specifies the skin used."),
		Category("Appearance"),
		DefaultValue("")
		]
		public virtual string Skin
		{
			get 
			{		
				return (string)GetValueFromViewState ("Skin", "");			
			}
			set 
			{				
				ViewState["Skin"] = value; 
			}
		}
		/// <summary>
		/// The virtual path of the RadControls folder, without a trailing slash.
		/// </summary>
		[
		DescriptionAttribute("The virtual path of the RadControls folder."),
		Category("Behavior"),
		DefaultValue("~/RadControls")
		]
		public string RadControlsDir
		{
			get 
			{		
				return (string)GetValueFromViewState ("RadControlsDir", "~/RadControls");			
			}
			set 
			{				
				ViewState["RadControlsDir"] = value; 
			}
		}
		/// <summary>
		/// The path of the current application, ending with "/".
		/// </summary>
		protected string ApplicationPath
		{
			get
			{
				return EndWithSlash(Context.Request.ApplicationPath);
			}
		}
		/// <summary>
		/// Turns a "~/" url into one that starts with the application's path.
		/// </summary>
		protected string ResolveAbsoluteUrl(string url)
		{
			return Utility.FixPath(url);
		}
	}
}
