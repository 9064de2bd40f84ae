namespace Telerik.WebControls
{
	using System;
	using System.ComponentModel;
	using System.Text;
	using System.Web;
	using System.Web.UI;
	using System.Web.UI.WebControls;

	/// <summary>
	/// A window declared in the Windows of a RadWindowManager. It renders a script that hands the
	/// window, by its ID, and the settings set on it to the manager's client object; the settings
	/// left unset take the manager's.
	/// </summary>
	[
	ToolboxData("<{0}:RadWindow runat=\"server\"></{0}:RadWindow>"),
	PersistChildren(false),
	ParseChildren(true)
	]
	public class RadWindow : RadWindowBase
	{
		[
		DescriptionAttribute("Whether the splash template shows while the window loads."),
		Category("Appearance"),
		DefaultValue(false)
		]
		public bool Splash
		{
			get 
			{
				return (bool)GetValueFromViewState ("Splash", false);
			}
			set 
			{
				ViewState["Splash"] = value; 
			}
		}
		[
		DescriptionAttribute("The url of the page the window shows."),
		Category("Behavior"),
		DefaultValue("")
		]
		public string NavigateUrl
		{
			get 
			{
				return (string)GetValueFromViewState ("NavigateUrl", "");
			}
			set 
			{
				ViewState["NavigateUrl"] = value; 
			}
		}

		private static string ToClientValue(object value)
		{
			if (value is bool)
				return value.ToString().ToLower();
			if (value is Enum)
				return ((int)value).ToString();
			return HttpUtility.JavaScriptStringEncode(value.ToString(), true);
		}

		protected override void Render(HtmlTextWriter writer)
		{
			StringBuilder settings = new StringBuilder("{Name:" + ToClientValue(this.ID));
			foreach (string key in ViewState.Keys)
			{
				object value = ViewState[key];
				if (value is string)
					value = ResolveAbsoluteUrl((string)value);
				settings.Append("," + key + ":" + ToClientValue(value));
			}
			if (!Width.IsEmpty)
				settings.Append(",Width:" + ToClientValue(Width));
			if (!Height.IsEmpty)
				settings.Append(",Height:" + ToClientValue(Height));
			writer.Write("<script type=\"text/javascript\">window[\"" + NamingContainer.ClientID + "\"].Declare(" + settings + "});</script>");
		}
	}
}
