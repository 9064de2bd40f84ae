/* RadWindowClient.js: the client side of RadWindowManager. The manager's init script makes one
   RadWindowManager per manager (window[ClientID]); each declared RadWindow hands its own settings
   to it with Declare. Behavior flags: Minimize 1, Close 2, Pin 4, Maximize 8, Reload 16. */
var RadWindowStyle = "position:absolute;display:flex;flex-direction:column;box-sizing:border-box";
var RadWindowKeys = { ENTER: 13, CR: 13, RETURN: 13, TAB: 9, ESC: 27, ESCAPE: 27, BACKSPACE: 8, BS: 8, BKSP: 8, BKSPACE: 8,
	HOME: 36, END: 35, DEL: 46, DELETE: 46, INS: 45, INSERT: 45 };

function RadWindowManager(id, strings, settings)
{
	var m = this, el = document.getElementById(id);
	m.Id = id; m.Strings = strings; m.Settings = settings; m.Windows = []; m.Declared = {}; m.Templates = {};
	m.Taskbar = el.querySelector(".RadWTaskbar"); m.Cover = el.querySelector(".RadWModalCover");
	m.Taskbar.style.cssText = "display:none;position:fixed;left:0;right:0;bottom:0;z-index:9000;padding:2px";
	m.Cover.style.cssText = "display:none;position:fixed;left:0;top:0;right:0;bottom:0;z-index:5000";
	document.body.appendChild(m.Taskbar); document.body.appendChild(m.Cover);
	["Alert", "Confirm", "Prompt", "Minimize", "Splash"].forEach(function (name)
	{
		var input = document.getElementById("RadWindowManager" + name + "Template");
		if (input) m.Templates[name] = input.value.replace(/%([0-9a-f]{2})/g, function (s, hex) { return String.fromCharCode(parseInt(hex, 16)); });
	});
	m.Shortcuts = settings.Shortcuts.map(function (s) { return { Command: s[0], Key: RadWindowParseShortcut(s[1]) }; });
	m.KeyHandler = function (e) { m.OnKey(e); };
	document.addEventListener("keydown", m.KeyHandler);
	document.addEventListener("DOMContentLoaded", function ()
	{
		var state = m.Settings.PreserveClientState ? m.LoadState() : {};
		for (var name in m.Declared)
		{
			var s = Object.assign({}, m.Settings, m.Declared[name]);
			if (s.OpenerElementId && document.getElementById(s.OpenerElementId))
				document.getElementById(s.OpenerElementId).addEventListener("click", m.Open.bind(m, null, name));
			if (s.VisibleOnPageLoad && !state[name]) m.Open(null, name);
		}
		for (name in state) m.Open(state[name].Url, name).SetState(state[name]);
	});
	if (settings.PreserveClientState) window.addEventListener("beforeunload", function () { m.SaveState(); });
}

RadWindowManager.prototype = {
	Declare: function (s) { this.Declared[s.Name] = s; },
	// Opens the url in the window of that name: a declared name brings its own settings.
	Open: function (url, name)
	{
		var w = name && this.GetWindowByName(name);
		var s = Object.assign({}, this.Settings, this.Declared[name] || {}, { Name: name || "" });
		if (url) s.NavigateUrl = url;
		if (this.Settings.UseClassicWindows)
			return window.open(s.NavigateUrl, s.Name, "width=" + RadWindowSize(s.Width, 400) + ",height=" + RadWindowSize(s.Height, 300) + ",resizable=yes");
		if (!w) this.Windows.push(w = new RadWindow(this, s));
		else if (url) w.Settings.NavigateUrl = url;
		w.Show();
		return w;
	},
	GetWindowByName: function (name) { return this.Windows.filter(function (w) { return w.Name == name; })[0]; },
	Visible: function () { return this.Windows.filter(function (w) { return w.IsVisible(); }); },
	Call: function (name, w, value)
	{
		if (name && typeof window[name] == "function") window[name](w, value);
	},
	UpdateCover: function ()
	{
		var modal = this.Visible().filter(function (w) { return w.Settings.Modal && !w.Minimized; });
		this.Cover.style.display = modal.length ? "block" : "none";
		// The cover goes over every window but the last modal one.
		if (modal.length)
		{
			this.Cover.style.zIndex = RadWindowManager.Z++;
			modal[modal.length - 1].Element.style.zIndex = RadWindowManager.Z++;
		}
	},
	Activate: function (w)
	{
		if (this.Active) this.Active.Element.classList.remove("RadWActive");
		this.Active = w;
		if (w) { w.Element.classList.add("RadWActive"); w.Element.style.zIndex = RadWindowManager.Z++; }
	},
	Dialog: function (name, text, callback, value, fallback)
	{
		var m = this, template = m.Templates[name];
		if (!m.Settings.EnableStandardPopups || !template) return fallback();
		var w = new RadWindow(m, Object.assign({}, m.Settings, { Name: "", Modal: true, Behavior: 2, InitialBehavior: 0, VisibleStatusbar: false,
			Width: "320px", Height: "", Left: "", Top: "", OffsetElementId: "", DestroyOnClose: true, Title: document.title, NavigateUrl: "" }));
		var html = template.replace(/\{(Text|Value|OK|Cancel)\}/g, function (s, key)
		{
			return RadWindowEncode(key == "Text" ? text : key == "Value" ? value || "" : m.Strings[key]);
		});
		w.Content.innerHTML = html;
		var input = w.Content.querySelector(".RadWInput"), ok = w.Content.querySelector(".RadWOk"), cancel = w.Content.querySelector(".RadWCancel");
		w.OnDialogClose = function (accepted)
		{
			if (callback) callback(name == "Prompt" ? (accepted ? input.value : null) : accepted);
		};
		ok.onclick = function () { w.Close(undefined, true); };
		if (cancel) cancel.onclick = function () { w.Close(); };
		m.Windows.push(w);
		w.Show();
		(input || ok).focus();
		return w;
	},
	Alert: function (text) { return this.Dialog("Alert", text, null, null, function () { alert(text); }); },
	Confirm: function (text, callback) { return this.Dialog("Confirm", text, callback, null, function () { callback(confirm(text)); }); },
	Prompt: function (text, callback, value) { return this.Dialog("Prompt", text, callback, value, function () { callback(prompt(text, value || "")); }); },
	OnKey: function (e)
	{
		for (var i = 0; i < this.Shortcuts.length; i++)
		{
			var k = this.Shortcuts[i].Key;
			if (k && e.keyCode == k.Code && e.ctrlKey == k.Ctrl && e.altKey == k.Alt && e.shiftKey == k.Shift)
			{
				e.preventDefault();
				this.Command(this.Shortcuts[i].Command);
				return;
			}
		}
	},
	// Runs a shortcut's command on the windows.
	Command: function (command)
	{
		var visible = this.Visible(), active = this.Active && this.Active.IsVisible() ? this.Active : null;
		switch (command)
		{
			case "FocusNextWindow":
				var open = visible.filter(function (w) { return !w.Minimized; });
				if (open.length) this.Activate(open[(open.indexOf(active) + 1) % open.length]);
				break;
			case "MinimizeAll": visible.forEach(function (w) { w.Minimize(); }); break;
			case "RestoreAll": visible.forEach(function (w) { w.Restore(); }); break;
			case "EscapeActiveWindow": this.Activate(null); break;
			case "CloseActiveWindow": if (active) active.Close(); break;
			case "MinimizeActiveWindow": if (active) active.Minimize(); break;
			case "ToggleMaximizeActiveWindow": if (active) active.Maximized ? active.Restore() : active.Maximize(); break;
		}
	},
	SaveState: function ()
	{
		var state = {};
		this.Visible().forEach(function (w) { if (w.Name) state[w.Name] = w.GetState(); });
		document.cookie = "RadWindowState_" + this.Id + "=" + encodeURIComponent(JSON.stringify(state)) + ";path=/";
	},
	LoadState: function ()
	{
		var match = document.cookie.match(new RegExp("(?:^|; )RadWindowState_" + this.Id + "=([^;]*)"));
		return match ? JSON.parse(decodeURIComponent(match[1])) : {};
	}
};
RadWindowManager.Z = 6000;

// Turns "CTRL+SHIFT+F2" into { Ctrl, Alt, Shift, Code }; null when the key is unknown.
function RadWindowParseShortcut(text)
{
	var key = { Ctrl: false, Alt: false, Shift: false, Code: 0 };
	text.toUpperCase().split("+").forEach(function (part)
	{
		part = part.trim();
		if (part == "CTRL") key.Ctrl = true;
		else if (part == "ALT") key.Alt = true;
		else if (part == "SHIFT") key.Shift = true;
		else if (RadWindowKeys[part]) key.Code = RadWindowKeys[part];
		else if (/^F([1-9]|1[0-6])$/.test(part)) key.Code = 111 + parseInt(part.substring(1), 10);
		else if (/^[A-Z0-9]$/.test(part)) key.Code = part.charCodeAt(0);
	});
	return key.Code ? key : null;
}
function RadWindowSize(value, fallback) { return parseInt(value, 10) || fallback; }
function RadWindowEncode(text) { var d = document.createElement("div"); d.textContent = text; return d.innerHTML; }

function RadWindow(manager, s)
{
	var w = this, strings = manager.Strings, index = manager.Windows.length;
	w.Manager = manager; w.Settings = s; w.Name = s.Name;
	var el = w.Element = document.createElement("div");
	el.className = "RadWWindow";
	el.innerHTML = '<div class="RadWTitlebar" style="display:flex;align-items:center;padding:3px;cursor:default">' +
		(s.IconUrl ? '<img class="RadWIcon" src="' + s.IconUrl + '" alt="" style="margin-right:4px" />' : "") +
		'<span class="RadWTitle" style="flex:1;overflow:hidden;white-space:nowrap"></span><span class="RadWButtons"></span></div>' +
		'<div class="RadWContent" style="flex:1;position:relative;overflow:auto"></div>' +
		'<div class="RadWStatusbar" style="padding:2px 4px;overflow:hidden;white-space:nowrap"></div>';
	el.style.cssText = RadWindowStyle;
	el.style.width = RadWindowSize(s.Width, 400) + "px";
	if (s.Height || s.NavigateUrl) el.style.height = RadWindowSize(s.Height, 300) + "px";
	var left = RadWindowSize(s.Left, 0), top = RadWindowSize(s.Top, 0), offset = s.OffsetElementId && document.getElementById(s.OffsetElementId);
	if (!s.Left && !s.Top) { left = 40 + 30 * index; top = 40 + 30 * index; if (!s.NavigateUrl) { left = Math.max(0, (innerWidth - 320) / 2); top = 100; } left += scrollX; top += scrollY; }
	if (offset) { var r = offset.getBoundingClientRect(); left += r.left + scrollX; top += r.top + scrollY; }
	el.style.left = left + "px"; el.style.top = top + "px";
	w.Titlebar = el.firstChild; w.Content = el.childNodes[1]; w.Statusbar = el.childNodes[2];
	w.Titlebar.style.display = s.VisibleTitlebar ? "flex" : "none";
	w.Statusbar.style.display = s.VisibleStatusbar ? "block" : "none";
	w.SetTitle(s.Title);
	w.Buttons = {};
	[[1, "Minimize", "_", function () { w.Minimize(); }], [16, "Reload", "\u21bb", function () { w.Reload(); }],
		[4, "PinOn", "\u25cb", function () { w.TogglePin(); }], [8, "Maximize", "\u25a1", function () { w.Maximized ? w.Restore() : w.Maximize(); }],
		[2, "Close", "\u00d7", function () { w.Close(); }]].forEach(function (b)
	{
		if (!(s.Behavior & b[0])) return;
		var a = w.Buttons[b[1]] = document.createElement("a");
		a.className = "RadW" + b[1]; a.title = strings[b[1]]; a.textContent = b[2]; a.onclick = b[3];
		a.style.cssText = "display:inline-block;width:16px;text-align:center;margin-left:2px;cursor:pointer";
		w.Titlebar.lastChild.appendChild(a);
	});
	if (s.Overlay) el.insertAdjacentHTML("afterbegin", '<iframe class="RadWOverlay" src="about:blank" style="position:absolute;left:0;top:0;width:100%;height:100%;border:0;z-index:-1"></iframe>');
	if (s.NavigateUrl)
	{
		var frame = w.Frame = document.createElement("iframe");
		frame.name = s.Name; frame.style.cssText = "border:0;width:100%;height:100%;display:block";
		frame.onload = function () { w.OnLoad(); };
		w.Content.appendChild(frame);
	}
	el.addEventListener("mousedown", function () { manager.Activate(w); });
	document.body.appendChild(el);
	el.style.display = "none";
}

RadWindow.prototype = {
	IsVisible: function () { return this.Element.parentNode && (this.Element.style.display != "none" || this.Minimized); },
	SetTitle: function (title) { this.Title = title; this.Titlebar.querySelector(".RadWTitle").textContent = title; },
	Show: function ()
	{
		var w = this, s = w.Settings, first = !w.Shown;
		if (w.Frame && (first || s.ReloadOnShow || w.Frame.getAttribute("src") != s.NavigateUrl)) w.Load(s.NavigateUrl);
		w.Shown = true;
		if (w.Minimized) w.Restore();
		else { w.Element.style.display = "flex"; w.Manager.Activate(w); w.Single(); }
		if (first) { if (s.InitialBehavior & 4) w.TogglePin(); if (s.InitialBehavior & 8) w.Maximize(); if (s.InitialBehavior & 1) w.Minimize(); }
		w.Manager.UpdateCover();
		w.Manager.Call(s.OnClientShow, w);
	},
	Load: function (url)
	{
		var w = this;
		if (!w.Settings.ShowContentDuringLoad) w.Frame.style.visibility = "hidden";
		if (w.Settings.Splash && w.Manager.Templates.Splash && !w.Splash)
		{
			w.Content.insertAdjacentHTML("beforeend", '<div style="position:absolute;left:0;top:0;right:0;bottom:0">' +
				w.Manager.Templates.Splash.replace("{Loading}", RadWindowEncode(w.Manager.Strings.Loading)) + "</div>");
			w.Splash = w.Content.lastChild;
		}
		w.Statusbar.textContent = w.Manager.Strings.Loading;
		w.Frame.src = url;
	},
	OnLoad: function ()
	{
		var w = this;
		if (!w.Frame.getAttribute("src")) return;
		w.Frame.style.visibility = "";
		if (w.Splash) { w.Content.removeChild(w.Splash); w.Splash = null; }
		w.Statusbar.textContent = w.Settings.NavigateUrl;
		try
		{
			var doc = w.Frame.contentWindow.document;
			if (!w.Settings.Title && doc.title) w.SetTitle(doc.title);
			doc.addEventListener("keydown", w.Manager.KeyHandler);
			w.Frame.contentWindow.GetRadWindow = function () { return w; };
		}
		catch (e) { }
		w.Manager.Call(w.Settings.OnClientPageLoad, w);
	},
	Reload: function () { this.Load(this.Settings.NavigateUrl); },
	// Minimizes the others when the manager allows a single non-minimized window.
	Single: function ()
	{
		var w = this;
		if (w.Manager.Settings.SingleNonMinimizedWindow && w.Settings.NavigateUrl)
			w.Manager.Visible().forEach(function (o) { if (o != w && !o.Minimized && o.Settings.NavigateUrl) o.Minimize(); });
	},
	Minimize: function ()
	{
		var w = this, m = w.Manager, s = w.Settings;
		if (w.Minimized || !w.IsVisible()) return;
		w.Minimized = true;
		w.Element.style.display = "none";
		var zone = s.MinimizeMode == 1 && document.getElementById(s.MinimizeZoneId), holder = zone || m.Taskbar;
		var icon = s.MinimizeIconUrl ? '<img src="' + s.MinimizeIconUrl + '" alt="" />' : "";
		var html = (m.Templates.Minimize || "<span>{Icon}{Title}</span>").replace("{Icon}", icon).replace("{Title}", RadWindowEncode(w.Title || w.Name));
		holder.insertAdjacentHTML("beforeend", '<span class="RadWMinimizedItem" style="display:inline-block;margin:2px;padding:2px 6px;cursor:pointer">' + html + "</span>");
		w.MinimizedItem = holder.lastChild;
		w.MinimizedItem.onclick = function () { w.Restore(); };
		if (!zone) m.Taskbar.style.display = "block";
		if (m.Active == w) m.Activate(null);
		m.UpdateCover();
	},
	Restore: function ()
	{
		var w = this, m = w.Manager;
		if (w.Minimized)
		{
			w.Minimized = false;
			w.MinimizedItem.parentNode.removeChild(w.MinimizedItem);
			if (!m.Taskbar.childNodes.length) m.Taskbar.style.display = "none";
			w.Element.style.display = "flex";
			w.Single();
		}
		else if (w.Maximized)
		{
			w.Maximized = false;
			w.Element.style.cssText = w.SavedStyle;
			if (w.Buttons.Maximize) w.Buttons.Maximize.title = m.Strings.Maximize;
		}
		m.Activate(w);
		m.UpdateCover();
	},
	Maximize: function ()
	{
		var w = this, style = w.Element.style;
		if (w.Maximized) return;
		if (w.Minimized) w.Restore();
		w.Maximized = true;
		w.SavedStyle = style.cssText;
		style.position = "fixed"; style.left = style.top = "0"; style.width = "100%"; style.height = "100%";
		if (w.Buttons.Maximize) w.Buttons.Maximize.title = w.Manager.Strings.Restore;
		w.Manager.Activate(w);
	},
	// Pinned, the window keeps its place in the viewport as the page scrolls.
	TogglePin: function ()
	{
		var w = this, style = w.Element.style, sign = w.Pinned ? 1 : -1;
		w.Pinned = !w.Pinned;
		style.position = w.Pinned ? "fixed" : "absolute";
		style.left = parseInt(style.left, 10) + sign * scrollX + "px";
		style.top = parseInt(style.top, 10) + sign * scrollY + "px";
		if (w.Buttons.PinOn)
		{
			w.Buttons.PinOn.title = w.Manager.Strings[w.Pinned ? "PinOff" : "PinOn"];
			w.Buttons.PinOn.textContent = w.Pinned ? "\u25cf" : "\u25cb";
		}
	},
	// Closes the window; a value is handed to the manager's ClientCallBackFunction.
	Close: function (value, accepted)
	{
		var w = this, m = w.Manager;
		if (!w.IsVisible()) return;
		if (w.Minimized) w.Restore();
		if (w.Maximized) w.Restore();
		w.Element.style.display = "none";
		if (w.Settings.DestroyOnClose)
		{
			w.Element.parentNode.removeChild(w.Element);
			m.Windows.splice(m.Windows.indexOf(w), 1);
			w.Shown = false;
		}
		if (m.Active == w) m.Activate(null);
		m.UpdateCover();
		if (w.OnDialogClose) w.OnDialogClose(!!accepted);
		m.Call(w.Settings.OnClientClose, w);
		if (value !== undefined) m.Call(w.Settings.ClientCallBackFunction, w, value);
	},
	GetState: function ()
	{
		var style = this.Element.style;
		return { Url: this.Settings.NavigateUrl, Left: style.left, Top: style.top, Width: style.width, Height: style.height,
			Minimized: !!this.Minimized, Maximized: !!this.Maximized, Pinned: !!this.Pinned, SavedStyle: this.SavedStyle };
	},
	SetState: function (state)
	{
		var w = this, style = w.Element.style;
		if (w.Maximized) w.Restore();
		if (w.Pinned) w.TogglePin();
		if (state.Pinned) style.position = "fixed";
		w.Pinned = state.Pinned;
		style.left = state.Left; style.top = state.Top; style.width = state.Width; style.height = state.Height;
		if (state.Maximized) { w.Maximize(); w.SavedStyle = state.SavedStyle; }
		if (state.Minimized) w.Minimize(); else if (w.Minimized) w.Restore();
	}
};
