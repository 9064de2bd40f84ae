namespace Telerik.WebControls
{
	using System;
	using System.Web;
	using System.Web.UI;
	using System.Web.UI.WebControls;
	using System.Web.UI.HtmlControls;
	using System.IO;
	using System.Xml;
	using Telerik.RadWindowUtils;
	using System.Text;
	using System.ComponentModel;
	using System.Collections;
	using System.Resources;
	using System.Reflection;
    using System.Drawing;
	/// <summary>
	///   RadWindowManager.cs
	///   Defines the RadWindowManager server-control class - 
	///	  SWF(Single Window Framework) object, specifically designed to work with the RadWindow and to incorporate some familiar to the
	///   end-users behavior. Manages the RadWindows on a Web application.
	///
	///   Version: 1.8
	///   Date: 2007-05-15
	/// </summary>	
	[
	ToolboxData("<{0}:RadWindowManager runat=\"server\"></{0}:RadWindowManager>"),
	Designer(typeof(Telerik.WebControls.Design.WindowManagerDesigner)),
	PersistChildren(false),
	ParseChildren(true),
	ToolboxBitmap(typeof(RadWindowManager), "Resources.RadWindow.bmp")
	]	
	public class RadWindowManager : RadWindowBase, INamingContainer 
	{		
		ITemplate _AlertTemplate;
		ITemplate _ConfirmTemplate;
		ITemplate _MinimizeTemplate;
		ITemplate _PromptTemplate;
		ITemplate _SplashTemplate;

		WindowCollection _Windows = null;		
		WindowShortcutCollection _Shortcuts = new WindowShortcutCollection();

        /// <summary>
        /// The constructor seeds three default shortcuts, so Shortcuts is never empty unless a
        /// caller removes them; their order is the order they are serialized to the client.
        /// </summary>
        public RadWindowManager()
            : base()
        {
            Shortcuts.Add(new WindowShortcut("FocusNextWindow", "CTRL+TAB"));
            Shortcuts.Add(new WindowShortcut("MinimizeAll", "CTRL+F2"));
            Shortcuts.Add(new WindowShortcut("EscapeActiveWindow", "ESC"));
        }

		[ 
		DescriptionAttribute("The alert template of RadWindow."),
		PersistenceMode(PersistenceMode.InnerProperty),
		Browsable(false),
		NotifyParentProperty(true)
		]
		public ITemplate AlertTemplate 
		{
			get 
			{
				return _AlertTemplate;
			}
			set 
			{
				_AlertTemplate = value;
			}
		}
		/// <summary>
		/// The confirm template of RadWindow.
		/// </summary>
		[ 
		DescriptionAttribute("The footer template of RadWindow."),
		PersistenceMode(PersistenceMode.InnerProperty),
		Browsable(false),
		NotifyParentProperty(true)
		]
		public ITemplate ConfirmTemplate 
		{
			get 
			{
				return _ConfirmTemplate;
			}
			set 
			{
				_ConfirmTemplate = value;
			}
		}
		/// <summary>
		/// The prompt template of RadWindow.
		/// </summary>
		[ 
		DescriptionAttribute("The prompt template of RadWindow."),
		PersistenceMode(PersistenceMode.InnerProperty),
		Browsable(false),
		NotifyParentProperty(true)
		]
		public ITemplate PromptTemplate 
		{
			get 
			{
				return _PromptTemplate;
			}
			set 
			{
				_PromptTemplate = value;
			}
		}
		/// <summary>
		/// The minimize template of RadWindow.
		/// </summary>
		[ 
		DescriptionAttribute("The minimize template of RadWindow."),
		PersistenceMode(PersistenceMode.InnerProperty),
		Browsable(false),
		NotifyParentProperty(true)
		]
		public ITemplate MinimizeTemplate 
		{
			get 
			{
				return _MinimizeTemplate;
			}
			set 
			{
				_MinimizeTemplate = value;
			}
		}
		/// <summary>
		/// The splash template of RadWindow.
		/// </summary>
		[ 
		DescriptionAttribute("The minimize template of RadWindow."),
		PersistenceMode(PersistenceMode.InnerProperty),
		Browsable(false),
		NotifyParentProperty(true)
		]
		public ITemplate SplashTemplate
		{
			get 
			{
				return _SplashTemplate;
			}
			set 
			{
				_SplashTemplate = value;
			}
		}
		/// <summary>
		/// Gets or sets a value indicating whether window  objects' state (size, location, behavior) will be persisted in a client cookie to restore state over page postbacks.
		/// </summary>
		[
		DescriptionAttribute("Gets or sets a value indicating whether window  objects' state (size, location, behavior) will be persisted in a client cookie to restore state over page postbacks."),
		Bindable(true),
		Browsable(true),
		Category("Behavior"),
		DefaultValue(false)
		]
		public bool PreserveClientState
		{
			get 
			{
				// Stored in ViewState so a value set in code survives postbacks; unset keys fall
				// back to the default given here, which matches the DefaultValue attribute.
				return 	(bool)GetValueFromViewState ("PreserveClientState", false);			
			}
			set 
			{				
				ViewState["PreserveClientState"] = value; 
			}
		}
		/// <summary>
		/// Gets or sets a value indicating whether RadWindow versions of the standard the browser popups (alert, prompt and confirm) will be sent to the client (optimizes rendering size if they will not be used).
		/// </summary>
		[
		DescriptionAttribute("Gets or sets a value indicating whether RadWindow versions of the standard the browser popups (alert, prompt and confirm) will be sent to the client (optimizes rendering size if they will not be used)."),
		Bindable(true),
		Browsable(true),
		Category("Behavior"),
		DefaultValue(true)
		]
		public bool EnableStandardPopups
		{
			get 
			{
				return 	(bool)GetValueFromViewState ("EnableStandardPopups", true);			
			}
			set 
			{				
				ViewState["EnableStandardPopups"] = value; 
			}
		}
		/// <summary>
		/// Gets or sets a value indicating whether on IE a transparent IFrame will be set behind each client window, so as to avoid dropdowns and list elements on the page to 'show through' the window's titlebar.
		/// </summary>
		[
		DescriptionAttribute("Gets or sets a value indicating whether on IE a transparent IFrame will be set behind each client window, so as to avoid dropdowns and list elements on the page to 'show through' the window's titlebar."),
		Bindable(true),
		Browsable(true),
		Category("Appearance"),
		DefaultValue(true)
		]		
		public bool Overlay
		{
			get 
			{
				return 	(bool)GetValueFromViewState ("Overlay", true);			
			}
			set 
			{				
				ViewState["Overlay"] = value; 
			}
		}
		/// <summary>
		/// Property is used to access the Window collection.
		/// </summary>
		[
		DescriptionAttribute("Property is used to access the Window collection."),
		Category("Data"),
		PersistenceMode(PersistenceMode.InnerProperty),
		DefaultValue(null)	
		]		
		public virtual WindowCollection Windows 
		{
			get 
			{		
				// Created lazily on first access; the collection keeps a reference to this manager
				// so that adds and removes also change its Controls.
				if (_Windows == null) 
					_Windows = new WindowCollection(this);

				return _Windows;		
			} 
		}
		/// <summary>
		/// Property is used to allow associating keyboard shortcuts with RadWindowManager client commands.
		/// </summary>
		[
		DescriptionAttribute("Property is used to allow associating keyboard shortcuts with RadWindowManager client commands."),
		Category("Behavior"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		DefaultValue(null),
		Browsable(false),
		Bindable(false)
		]
		public WindowShortcutCollection Shortcuts 
		{
			get 
			{		
				return _Shortcuts;		
			} 
		}
		/// <summary>
		/// Specifies whether default browser windows should be 
		/// used, instead of the RadWindow object on the client
		/// </summary>
		[
		DescriptionAttribute("Specifies whether default browser windows should be used, instead of the RadWindow object on the client"),
		Category("Appearance"),
		DefaultValue(false),
		Browsable(true),
		Bindable(true)		
		]
		public bool UseClassicWindows
		{
			get 
			{		
				return 	(bool)GetValueFromViewState ("UseClassicWindows", false);			
			}
			set 
			{				
				ViewState["UseClassicWindows"] = value; 
			}
		}
		/// <summary>
		/// Specifies the localization (language) to be used for a RadWindow
		/// </summary>
		[
		DescriptionAttribute("Specifies the localization (language) to be used for a RadWindow"),
		Category("Appearance"),
		DefaultValue("en-US"),
		Browsable(true),
		Bindable(true)		
		]
		public string Language
		{
			get 
			{		
				// The default "en-US" is later turned into "en_US" for the client script, so
				// values are expected to use a hyphen rather than an underscore.
				return (string)GetValueFromViewState ("Language", "en-US");			
			}
			set 
			{				
				ViewState["Language"] = value; 
			}
		}
		/// <summary>
		/// Specifies the RadWindow skin used.
		/// </summary>
		[
		DescriptionAttribute("Specifies the RadWindow skin used."),
		Category("Appearance"),
		Browsable(true),
		DefaultValue("Default"),
		Bindable(true)
		]
		public override string Skin
		{
			get 
			{		
				return (string)GetValueFromViewState ("Skin", "Default");			
			}
			set 
			{				
				ViewState["Skin"] = value; 
			}
		}
		/// <summary>
		/// If true, the window manager will allow only a single active non-minimized window. All other windows are automatically minimized.
		/// </summary>
		[
		DescriptionAttribute("If true, the window manager will allow only a single active non-minimized window. All other windows are automatically minimized."),
		Category("Behavior"),
		DefaultValue(false),
		Bindable(false)
		]
		public bool SingleNonMinimizedWindow
		{
			get 
			{		
				return (bool)GetValueFromViewState ("SingleNonMinimizedWindow", false);			
			}
			set 
			{				
				ViewState["SingleNonMinimizedWindow"] = value; 
			}
		}
		/// <summary>
		/// Creates a render context for showing RadWindow.
		/// </summary>
		/// <param name="buffer"></param>
		/// <returns>RadWindow render context</returns>
		private HtmlTextWriter CreateRenderContext(StringBuilder buffer)
		{			
			// The writer appends into the caller's StringBuilder, so the caller reads the rendered
			// markup from its own builder afterwards.
			return new HtmlTextWriter(new StringWriter(buffer));
		}
		/// <summary>
		/// Gets the basic path to the RadWindow related skins.
		/// </summary>
		/// <returns>The the basic path.</returns>
		protected internal string GetBaseSkin()
		{
			// Both parts get a trailing slash, so the result ends in "/" and callers can append a
			// file name directly, e.g. "CoreTemplates.xml" or "Window.css".
			return ResolveAbsoluteUrl(RadControl.EndWithSlash(SkinsPath) + 
				RadControl.EndWithSlash(this.Skin));	
		}
			
		/// <summary>
		/// Encodes/decodes the template content.
		/// </summary>
		/// <param name="content">Content to be encoded/decoded</param>
		/// <param name="Encode">If <b>true</b> the content is encoded otherwise 
		/// it is decoded</param>
		/// <returns>Encoded/decoded template content</returns>
		private string FormatContent(string content, bool Encode)
		{
			// Each character is written as "%" plus its lowercase hex ASCII code, e.g. '<' becomes
			// "%3c" and '%' becomes "%25".
			char[] specialChars = {
					'%','<','>','!',
					'"','#','$','&',
					'\'','(',')',',',
					':',';','=','?',
					'[','\\',']','^',
					'`','{','|','}',
					'~','+'};

			// The bytes line up index for index with specialChars; all of them are ASCII, so each
			// character maps to exactly one byte.
			byte[] specialCharsASCII = System.Text.Encoding.ASCII.GetBytes(specialChars);

			if(Encode)
			{
				// '%' comes first so it is encoded before the other replacements add new '%'
				// signs; moving it later would encode those signs a second time.
				for(int index = 0; index < specialCharsASCII.Length; index ++)
					content = content.Replace(specialChars[index].ToString(), 
						"%" + specialCharsASCII[index].ToString("x"));
			}
			else
			{
				// Decoding runs in reverse so "%25" is turned back into '%' last and cannot form
				// new escape sequences in the middle of the loop.
				for(int index = specialCharsASCII.Length-1; index >= 0 ; index --)
					content = content.Replace("%"+specialCharsASCII[index].ToString("x"), 
						specialChars[index].ToString());				
			}

			return content;
		}
		/// <summary>
		/// Builds the templates for the RadWindow manager.
		/// </summary>
		/// <returns>Html-encoded templates</returns> 		
		private string BuildTemplates()
		{
			// The splash template is only sent when at least one window asks for it, which keeps
			// the output smaller otherwise.
			bool splashNeeded = false;

			foreach (RadWindow window in Windows)
			{
				if (window.Splash)
				{
					splashNeeded = true;
					break;
				}
			}

			// Both arrays have to keep the same order, because an index in one refers to the same
			// entry in the other; the splash slot is null in both when no window uses it.
			ITemplate[] templates = 
				{
					splashNeeded? this.SplashTemplate: null,
					this.MinimizeTemplate,
					this.AlertTemplate,
					this.ConfirmTemplate,
					this.PromptTemplate
				};

			string[] templateFileNames = 
				{
					splashNeeded? "SplashTemplate": null,
					"MinimizeTemplate",
					"AlertTemplate",
					"ConfirmTemplate",
					"PromptTemplate"
				};

			StringBuilder sb = new StringBuilder();
			System.Xml.XmlDocument xd = null;

			for(int index = 0; index < templates.Length; index++)
			{				
				string container = "";

				if(templates[index] != null)
				{
					// The RepeaterItem only serves as a throwaway container to instantiate and
					// render the template into.
					Control templateContainer = 
						new RepeaterItem(0, ListItemType.Header);

					templates[index].InstantiateIn(templateContainer);
					StringBuilder windowBuilder = new StringBuilder(string.Empty);
					templateContainer.RenderControl(CreateRenderContext(windowBuilder));
					// If the template renders to nothing, container stays empty, the
					// CoreTemplates.xml fallback is not used, and no hidden field is written.
					if(windowBuilder.Length > 0)
					{
						container = windowBuilder.ToString();
					}
				}
				else if (this.EnableStandardPopups || templateFileNames[index] == 
					"MinimizeTemplate" || 
					templateFileNames[index] == "SplashTemplate")
				{
					if(templateFileNames[index] != null)
					{
						// The skin file is loaded once, at the first template that needs it, and
						// reused for the rest of the loop.
						if (xd == null)
						{
							try
							{
								string mapFilePath = System.Web.HttpContext.Current.Request.MapPath(this.GetBaseSkin()+ "CoreTemplates.xml");

								xd = new System.Xml.XmlDocument();
								xd.Load(mapFilePath);
							}
							catch(Exception)
							{
								// Any failure while mapping or loading the file, including invalid
								// XML, is reported as this one missing-file message.
								throw new Exception("Cannot find file " + this.GetBaseSkin()+ "CoreTemplates.xml." + 
									"Please make sure it is there, or provide HTML code for the window templates using " +
									"the MinimizeTemplate, AlertTemplate, ConfirmTemplate, PromptTemplate properties of RadWindowManager");
							}
						}
						foreach(System.Xml.XmlNode xn in xd.DocumentElement.ChildNodes)
						{
							// Names are matched without regard to case; if several nodes match,
							// the last one wins, and if none matches, nothing is emitted.
							if(xn.Name.ToLower() == templateFileNames[index].ToLower())
							{
								container = xn.InnerText;
							}
						}	
					}
				}
				if (container != "")
				{
					// The content is encoded so quotes and angle brackets cannot end the value
					// attribute early; the client reads it back by the id "RadWindowManager" plus
					// the template name.
					sb.AppendFormat(@"<input type=""hidden"" id=""RadWindowManager{0}"" value=""{1}"" />", 
						templateFileNames[index], FormatContent(container, true));					
				}
			}
			return sb.ToString();
		}
		/// <summary>
		/// Returns the runtime initialization script for the manager.
		/// </summary>	
		protected internal override string InitScript
		{
			get
			{
				// The localization script comes first and the formatted manager script is appended
				// after it.
				string localizationScripts = new LocalizationBuilder(Language, Utility.FixPath(Utility.VerifyTrailingSlash(RadControlsDir)) + "Window").ToString();	
				StreamReader reader = new StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(this.GetResourcePath(WINDOW_MANAGER_INITIALIZE_RESOURCE_NAME)));					
				// The resource holds a composite format string; the order of these arguments must
				// match its {n} placeholders, so inserting or removing one shifts every
				// placeholder after it. Booleans are lowercased so they read as JavaScript
				// literals.
				localizationScripts +=  			    	
					String.Format(reader.ReadToEnd(), this.ClientID, 
					this.ApplicationPath, 	
					this.GetBaseSkin(), 					
					this.Language.Replace("-", "_"), 
					this.UseClassicWindows.ToString().ToLower(), 					
					this.ClientCallBackFunction,
					this.SingleNonMinimizedWindow.ToString().ToLower(),
					this.PreserveClientState.ToString().ToLower(),
					this.Shortcuts.ToString(),
					this.OnClientShow,
					this.OnClientClose,
					this.OnClientPageLoad,
					this.GetIconUrl(),
					this.GetMinimizeIconUrl(),
					this.Width.ToString(),
					this.Height.ToString(),
					this.Left.ToString(),
					this.Top.ToString(),
					this.Title,					
					this.MinimizeZoneId,
					(int)this.InitialBehavior,
					(int)this.Behavior,
					(int)this.MinimizeMode,
					this.Modal.ToString().ToLower(),
					this.VisibleStatusbar.ToString().ToLower(),
					this.VisibleTitlebar.ToString().ToLower(),
					this.VisibleOnPageLoad.ToString().ToLower(),
					this.OffsetElementId,
					this.OpenerElementId,
					this.DestroyOnClose.ToString().ToLower(),
					this.Overlay.ToString().ToLower(),
					this.EnableStandardPopups.ToString().ToLower(),
					this.ReloadOnShow.ToString().ToLower(),
					this.ShowContentDuringLoad.ToString().ToLower()
					);
				reader.Close();	
				return localizationScripts;
			}
		}

		/// <summary>
		/// Gets an array with all the file names needed to be included 
		/// </summary>
		protected internal override string[] JavaScriptFiles
		{
			get
			{
				return new string[] { CLIENT_SCRIPT_FILE };
			}
		}
		/// <summary>
		/// Returns the name of the css for this manager
		/// </summary>
		internal override string CssFileName
		{
			get
			{
				return "Window.css";
			}
		}
        
		/// <summary>
		/// Gets an array with all the file names of the css files needed to be included.
		/// </summary>
		protected override string[] ControlCssFiles
		{ 
			get
			{ 
				return new string[] { this.GetBaseSkin() + this.CssFileName };
			}				
		}
		/// <summary>
		/// Control rendering. Renders the skin file, which is included via script manager.
		/// Renders the RadWindowManager html content yielding it to the possible legacy browsers.
		/// Delayed registration of the runtime initalization code.
		/// </summary>
		/// <param name="writer">Html writer</param>
		protected override void Render(HtmlTextWriter writer)
		{					
			string errorMessage = String.Empty;
			// Any message is written even when rendering goes on, so a non-fatal notice can appear
			// above the control.
			bool isLicenseValid = CheckWorkingConditions(out errorMessage);			

			if (errorMessage != String.Empty)			
				writer.Write(errorMessage);

			if (!isLicenseValid)
				return;

			writer.AddAttribute(HtmlTextWriterAttribute.Id, this.ClientID + "_wrapper" );   
			writer.AddAttribute(HtmlTextWriterAttribute.Style, "position:absolute"); 		    
			writer.RenderBeginTag( HtmlTextWriterTag.Div );

			RenderVersionStamp(writer);				
			RenderScriptFiles(writer);

			Label templates = new Label();
			// The label is added at index 0 so the templates and scripts render ahead of the
			// windows that base.Render outputs.
			this.Controls.AddAt(0, templates);
			templates.Text = this.BuildTemplates();	
										   
			//put the runtime initialization in a <script> tag and put it in the content	
			RenderRuntimeSkin(writer);

			string resourcePath = this.GetResourcePath(WINDOW_MANAGER_RESOURCE_NAME);
			StreamReader reader = new StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(resourcePath));
			// The static manager markup from the resource is placed after the template hidden
			// fields and before the init script.
			templates.Text += reader.ReadToEnd();
			reader.Close();
			templates.Text += "<script type='text/javascript'>/*<![CDATA[*/\r\n" + this.InitScript + "\r\n/*]]>*/</script>";			  
			// Every window gets the manager's script folder before it renders.
			foreach (RadWindow window in this.Windows)
			{
				window.RadControlsDir = this.RadControlsDir;
			}
			// The manager takes up no space in the layout; the wrapper div is absolutely
			// positioned.
			this.Style["width"] = "0px";
			this.Style["height"] = "0px";
									
			base.Render(writer);						
			writer.RenderEndTag();
		}	
	}

	/// <summary>
	/// Used in RadWindowManager for associating window keyboard shortcuts
	/// with client window commands.
	/// Key supported constants (with non-case-sensitive aliases in parentheses):
	/// <sl>
	/// <li> ENTER (CR, RETURN) -  Enter key.</li>
	/// <li> TAB - TAB key</li>	
	/// <li> ESC (ESCAPE) - ESC key.</li>
	/// <li> BACKSPACE (BS,BKSP,BKSPACE) - BACKSPACE key</li>
	/// <li> HOME - HOME key</li>
	/// <li> END - END key</li>
	/// <li> DEL (DELETE) - DELETE key</li>
	/// <li> INS (INSERT) - INS key.</li>
	/// <li> SPECIAL1 SPECIAL2 SPECIAL3 - not directly usable</li>
	/// <li> F1 - F16 - function keys.</li>
	/// </sl>
	/// </summary>
	[Serializable]
	public class WindowShortcutCollection : CollectionBase 
	{
		public WindowShortcutCollection() 
		{
		}
		public WindowShortcutCollection(WindowShortcutCollection coll) 
		{
			// Makes a shallow copy: the shortcut objects themselves are shared with the source
			// collection.
			InnerList.AddRange(coll);
		}
		public WindowShortcut this[int index] 
		{
			get 
			{ 
				return (WindowShortcut)List[index]; 
			}
			set 
			{ 
				List[index] = value; 
			}
		}
		public virtual void Add(WindowShortcut windowShortcut) 
		{
			List.Add(windowShortcut);
		}
		public virtual void Remove(WindowShortcut windowShortcut) 
		{
			List.Remove(windowShortcut);
		}
		public bool Contains(WindowShortcut windowShortcut) 
		{
			return List.Contains(windowShortcut);
		}
		public int  IndexOf(WindowShortcut windowShortcut) 
		{
			return List.IndexOf(windowShortcut);
		}
		protected override void OnValidate(Object value) 
		{
			base.OnValidate(value);
			// This keeps the collection typed even when items are added through the IList
			// interface.
			if (!(value is WindowShortcut)) 
			{
				throw new ArgumentException("Collection only supports WindowShortcut objects.");                
			}
		}
		internal void WriteTo(XmlWriter writer) 
		{
			for (int i=0; i < Count; i++)
				this[i].WriteTo(writer);
		}
		public override string ToString() 
		{
			StringBuilder result = new StringBuilder();
			result.Append("[");
			// The flag puts commas between items, e.g. "[a,b]". An empty collection gives "[]".
			bool itemWritten = false;
			for (int i=0; i < Count; i++) 
			{
				if (itemWritten) result.Append(",");
				result.Append(this[i].ToString());
				itemWritten = true;
			}
			result.Append("]");
			return result.ToString();
		}		
	}
}
