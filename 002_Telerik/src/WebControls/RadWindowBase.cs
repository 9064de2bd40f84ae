/*
 * Holds the window settings that RadWindowManager and RadWindow share as ViewState entries, each
 * read back through GetValueFromViewState with a default when unset. The key names matter beyond
 * storage: RadWindow.Render walks ViewState.Keys and writes each key as a client setting name, so
 * only settings actually assigned reach the client and the rest fall back to the manager's.
 * Derived controls override the virtual members InitScript, JavaScriptFiles, CssFileName and
 * ControlCssFiles, then call the Render helpers that write version, script and css tags.
 * CheckWorkingConditions reports whether the control may render and what message to show.
 */
namespace Telerik.WebControls
{
	using System;
	using System.ComponentModel;
	using System.IO;
	using System.Web;
	using System.Web.UI;
	using System.Web.UI.WebControls;
	using Telerik.RadWindowUtils;

	/// <summary>
	/// The base of RadWindowManager and RadWindow: the settings of a client window, the trial check
	/// and the rendering of the script and skin includes.
	/// </summary>
	public abstract class RadWindowBase : RadControl
	{
		/// <summary>
		/// Written into the HTML comment by RenderVersionStamp, which gives &lt;!-- RadWindow v1.8
		/// --&gt;.
		/// </summary>
		internal const string VERSION = "1.8";
		internal const string WINDOW_MANAGER_RESOURCE_NAME = "RadWindowManager.html";
		internal const string WINDOW_MANAGER_INITIALIZE_RESOURCE_NAME = "RadWindowManagerInit.js";
		internal const string CLIENT_SCRIPT_FILE = "RadWindowClient.js";

		[
		DescriptionAttribute("The virtual path of the folder that holds the skins."),
		Category("Appearance"),
		DefaultValue("~/RadControls/Window/Skins")
		]
		public string SkinsPath
		{
			get 
			{
				// The default is built from RadControlsDir on each read. With RadControlsDir
				// "~/RadControls" an unset SkinsPath is "~/RadControls/Window/Skins", and it
				// follows later changes of RadControlsDir until SkinsPath itself is assigned.
				return (string)GetValueFromViewState ("SkinsPath", RadControlsDir + "/Window/Skins");
			}
			set 
			{
				// Each key string here doubles as the client setting name that RadWindow.Render
				// writes, so renaming a key changes the script the client receives.
				ViewState["SkinsPath"] = value; 
			}
		}
		[
		DescriptionAttribute("The name of the client function called with the window and a value when a window is closed with one."),
		Category("Behavior"),
		DefaultValue("")
		]
		public string ClientCallBackFunction
		{
			get 
			{
				return (string)GetValueFromViewState ("ClientCallBackFunction", "");
			}
			set 
			{
				ViewState["ClientCallBackFunction"] = value; 
			}
		}
		[
		DescriptionAttribute("The name of the client function called when a window shows."),
		Category("Behavior"),
		DefaultValue("")
		]
		public string OnClientShow
		{
			get 
			{
				return (string)GetValueFromViewState ("OnClientShow", "");
			}
			set 
			{
				ViewState["OnClientShow"] = value; 
			}
		}
		[
		DescriptionAttribute("The name of the client function called when a window closes."),
		Category("Behavior"),
		DefaultValue("")
		]
		public string OnClientClose
		{
			get 
			{
				return (string)GetValueFromViewState ("OnClientClose", "");
			}
			set 
			{
				ViewState["OnClientClose"] = value; 
			}
		}
		[
		DescriptionAttribute("The name of the client function called when the page of a window has loaded."),
		Category("Behavior"),
		DefaultValue("")
		]
		public string OnClientPageLoad
		{
			get 
			{
				return (string)GetValueFromViewState ("OnClientPageLoad", "");
			}
			set 
			{
				ViewState["OnClientPageLoad"] = value; 
			}
		}
		[
		DescriptionAttribute("The left position of a window, from the offset element when one is set."),
		Category("Layout"),
		DefaultValue(typeof(Unit), "")
		]
		public Unit Left
		{
			get 
			{
				// Left and Top are stored as Unit, and RadWindow.Render passes a Unit through
				// ToClientValue as a quoted string, so Unit.Pixel(100) reaches the client as
				// "100px".
				return (Unit)GetValueFromViewState ("Left", Unit.Empty);
			}
			set 
			{
				ViewState["Left"] = value; 
			}
		}
		[
		DescriptionAttribute("The top position of a window, from the offset element when one is set."),
		Category("Layout"),
		DefaultValue(typeof(Unit), "")
		]
		public Unit Top
		{
			get 
			{
				return (Unit)GetValueFromViewState ("Top", Unit.Empty);
			}
			set 
			{
				ViewState["Top"] = value; 
			}
		}
		[
		DescriptionAttribute("The default title of a window."),
		Category("Appearance"),
		DefaultValue("")
		]
		public string Title
		{
			get 
			{
				return (string)GetValueFromViewState ("Title", "");
			}
			set 
			{
				ViewState["Title"] = value; 
			}
		}
		[
		DescriptionAttribute("The url of the titlebar icon of a window; none when empty."),
		Category("Appearance"),
		DefaultValue("")
		]
		public string IconUrl
		{
			get 
			{
				return (string)GetValueFromViewState ("IconUrl", "");
			}
			set 
			{
				ViewState["IconUrl"] = value; 
			}
		}
		[
		DescriptionAttribute("The url of the icon of a minimized window; none when empty."),
		Category("Appearance"),
		DefaultValue("")
		]
		public string MinimizeIconUrl
		{
			get 
			{
				return (string)GetValueFromViewState ("MinimizeIconUrl", "");
			}
			set 
			{
				ViewState["MinimizeIconUrl"] = value; 
			}
		}
		[
		DescriptionAttribute("The id of the element that minimized windows go to."),
		Category("Behavior"),
		DefaultValue("")
		]
		public string MinimizeZoneId
		{
			get 
			{
				return (string)GetValueFromViewState ("MinimizeZoneId", "");
			}
			set 
			{
				ViewState["MinimizeZoneId"] = value; 
			}
		}
		[
		DescriptionAttribute("The id of the element that Left and Top are measured from."),
		Category("Layout"),
		DefaultValue("")
		]
		public string OffsetElementId
		{
			get 
			{
				return (string)GetValueFromViewState ("OffsetElementId", "");
			}
			set 
			{
				ViewState["OffsetElementId"] = value; 
			}
		}
		[
		DescriptionAttribute("The id of the element that opens a window when clicked."),
		Category("Behavior"),
		DefaultValue("")
		]
		public string OpenerElementId
		{
			get 
			{
				return (string)GetValueFromViewState ("OpenerElementId", "");
			}
			set 
			{
				ViewState["OpenerElementId"] = value; 
			}
		}
		[
		DescriptionAttribute("The state a window starts in."),
		Category("Behavior"),
		DefaultValue(RadWindowBehaviorFlags.None)
		]
		public RadWindowBehaviorFlags InitialBehavior
		{
			get 
			{
				// Stored as the enum; RadWindow.Render writes an enum as its integer, so Minimize
				// | Maximize goes out as 9.
				return (RadWindowBehaviorFlags)GetValueFromViewState ("InitialBehavior", RadWindowBehaviorFlags.None);
			}
			set 
			{
				ViewState["InitialBehavior"] = value; 
			}
		}
		[
		DescriptionAttribute("The titlebar commands a window offers."),
		Category("Behavior"),
		DefaultValue(RadWindowBehaviorFlags.Default)
		]
		public RadWindowBehaviorFlags Behavior
		{
			get 
			{
				// Default combines all five commands, 1 + 2 + 4 + 8 + 16 = 31, and that number is
				// what the client gets when a RadWindow assigns it.
				return (RadWindowBehaviorFlags)GetValueFromViewState ("Behavior", RadWindowBehaviorFlags.Default);
			}
			set 
			{
				ViewState["Behavior"] = value; 
			}
		}
		[
		DescriptionAttribute("Where a minimized window goes."),
		Category("Behavior"),
		DefaultValue(RadWindowMinimizeModes.ToTaskbar)
		]
		public RadWindowMinimizeModes MinimizeMode
		{
			get 
			{
				// An unset MinimizeMode reads as ToTaskbar (0); when a RadWindow sets
				// ToTaskbarMinimizeZone, it is written as 1.
				return (RadWindowMinimizeModes)GetValueFromViewState ("MinimizeMode", RadWindowMinimizeModes.ToTaskbar);
			}
			set 
			{
				ViewState["MinimizeMode"] = value; 
			}
		}
		[
		DescriptionAttribute("Whether a window blocks the page while it is open."),
		Category("Behavior"),
		DefaultValue(false)
		]
		public bool Modal
		{
			get 
			{
				return (bool)GetValueFromViewState ("Modal", false);
			}
			set 
			{
				// A RadWindow sends only the keys set on it, so assigning false here still
				// overrides a manager whose Modal is true, while leaving it unset inherits the
				// manager's value.
				ViewState["Modal"] = value; 
			}
		}
		[
		DescriptionAttribute("Whether a window shows its statusbar."),
		Category("Appearance"),
		DefaultValue(true)
		]
		public bool VisibleStatusbar
		{
			get 
			{
				// Reads as true when unset; RadWindow.Render writes bools lower-cased, as true or
				// false.
				return (bool)GetValueFromViewState ("VisibleStatusbar", true);
			}
			set 
			{
				ViewState["VisibleStatusbar"] = value; 
			}
		}
		[
		DescriptionAttribute("Whether a window shows its titlebar."),
		Category("Appearance"),
		DefaultValue(true)
		]
		public bool VisibleTitlebar
		{
			get 
			{
				return (bool)GetValueFromViewState ("VisibleTitlebar", true);
			}
			set 
			{
				ViewState["VisibleTitlebar"] = value; 
			}
		}
		[
		DescriptionAttribute("Whether the windows open when the page loads."),
		Category("Behavior"),
		DefaultValue(false)
		]
		public bool VisibleOnPageLoad
		{
			get 
			{
				return (bool)GetValueFromViewState ("VisibleOnPageLoad", false);
			}
			set 
			{
				ViewState["VisibleOnPageLoad"] = value; 
			}
		}
		[
		DescriptionAttribute("Whether closing a window removes it rather than hiding it."),
		Category("Behavior"),
		DefaultValue(false)
		]
		public bool DestroyOnClose
		{
			get 
			{
				return (bool)GetValueFromViewState ("DestroyOnClose", false);
			}
			set 
			{
				ViewState["DestroyOnClose"] = value; 
			}
		}
		[
		DescriptionAttribute("Whether a window reloads its url each time it shows."),
		Category("Behavior"),
		DefaultValue(false)
		]
		public bool ReloadOnShow
		{
			get 
			{
				return (bool)GetValueFromViewState ("ReloadOnShow", false);
			}
			set 
			{
				ViewState["ReloadOnShow"] = value; 
			}
		}
		[
		DescriptionAttribute("Whether the content of a window shows while it loads."),
		Category("Behavior"),
		DefaultValue(true)
		]
		public bool ShowContentDuringLoad
		{
			get 
			{
				return (bool)GetValueFromViewState ("ShowContentDuringLoad", true);
			}
			set 
			{
				ViewState["ShowContentDuringLoad"] = value; 
			}
		}
		/// <summary>
		/// Returns the url of the titlebar icon, or "" when none is set.
		/// </summary>
		protected string GetIconUrl()
		{
			// Goes through ResolveAbsoluteUrl so that a "~/" icon path becomes application-rooted
			// before it reaches the client.
			return ResolveAbsoluteUrl(IconUrl);
		}
		/// <summary>
		/// Returns the url of the minimized window's icon, or "" when none is set.
		/// </summary>
		protected string GetMinimizeIconUrl()
		{
			return ResolveAbsoluteUrl(MinimizeIconUrl);
		}
		/// <summary>
		/// Returns the manifest name of an embedded resource of this assembly.
		/// </summary>
		protected string GetResourcePath(string name)
		{
			// Uses RadWindowBase's own namespace rather than the derived type's, so every subclass
			// gets the same prefix. With name RadWindowManager.html the result is
			// Telerik.WebControls.Resources.RadWindowManager.html.
			return typeof(RadWindowBase).Namespace + ".Resources." + name;
		}
		/// <summary>
		/// The runtime initialization script; none unless a control overrides it.
		/// </summary>
		protected internal virtual string InitScript
		{
			get
			{
				// Empty by default, so a control that needs no startup script has none.
				return String.Empty;
			}
		}
		/// <summary>
		/// The client script files from RadControls/Window/Scripts that the control needs.
		/// </summary>
		protected internal virtual string[] JavaScriptFiles
		{
			get
			{
				// An empty array makes RenderScriptFiles write nothing; overrides return bare file
				// names that are appended to ScriptsUrl.
				return new string[0];
			}
		}
		/// <summary>
		/// The name of the skin's css file.
		/// </summary>
		internal virtual string CssFileName
		{
			get
			{
				return String.Empty;
			}
		}
		/// <summary>
		/// The urls of the css files the control needs.
		/// </summary>
		protected virtual string[] ControlCssFiles
		{
			get
			{
				// RenderRuntimeSkin writes these entries into href unchanged, so they must already
				// be resolved urls.
				return new string[0];
			}
		}
		private string ScriptsUrl
		{
			get
			{
				// EndWithSlash before resolving keeps exactly one slash. With RadControlsDir
				// "~/RadControls" in application "/App", the result is
				// "/App/RadControls/Window/Scripts/".
				return ResolveAbsoluteUrl(EndWithSlash(RadControlsDir)) + "Window/Scripts/";
			}
		}
		protected void RenderVersionStamp(HtmlTextWriter writer)
		{
			writer.Write("<!-- RadWindow v" + VERSION + " -->");
		}
		protected void RenderScriptFiles(HtmlTextWriter writer)
		{
			// Each name is concatenated as is, so a name with a folder part resolves below
			// Window/Scripts/.
			foreach (string file in JavaScriptFiles)
				writer.Write("<script type=\"text/javascript\" src=\"" + ScriptsUrl + file + "\"></script>");
		}
		protected void RenderRuntimeSkin(HtmlTextWriter writer)
		{
			foreach (string file in ControlCssFiles)
				writer.Write("<link rel=\"stylesheet\" type=\"text/css\" href=\"" + file + "\" />");
		}
		/// <summary>
		/// The trial check: the control works only when the client script is in RadControlsDir and
		/// the site is reached by the name localhost, where the trial notice is shown.
		/// </summary>
		/// <param name="errorMessage">The message to write above the control, or ""</param>
		/// <returns><b>true</b> when the control may render</returns>
		protected bool CheckWorkingConditions(out string errorMessage)
		{
			// This check comes first, so a missing script file is reported even on a host other
			// than localhost. MapPath turns the resolved virtual path into the disk path that
			// File.Exists needs.
			if (!File.Exists(Context.Server.MapPath(ScriptsUrl + CLIENT_SCRIPT_FILE)))
			{
				// The message template's @1 receives the file name and @2 the expected folder, for
				// example ~/RadControls/Window/Scripts/.
				errorMessage = ExceptionString.MissingRadControlsDir.Replace("@1", CLIENT_SCRIPT_FILE).Replace("@2", RadControlsDir + "/Window/Scripts/");
				return false;
			}
			if (Context.Request.Url.Host != "localhost")
			{
				errorMessage = ExceptionString.LicenseNonValidLicenseMessage;
				return false;
			}
			// Even on success the out value carries the trial notice, so a caller has text to
			// write whenever the method returns true; every path assigns errorMessage, as out
			// requires.
			errorMessage = ExceptionString.LicenseNonFatalErrorMessage;
			return true;
		}
	}
}
