namespace Telerik.WebControls
{
	using System;
	using System.Web;
	using System.Xml;

	/// <summary>
	/// Associates a key combination (see WindowShortcutCollection) with a client window command.
	/// </summary>
	[Serializable]
	public class WindowShortcut
	{
		private string _Command;
		private string _Shortcut;

		public WindowShortcut(string command, string shortcut)
		{
			_Command = command;
			_Shortcut = shortcut;
		}
		public string Command
		{
			get 
			{
				return _Command;
			}
		}
		public string Shortcut
		{
			get 
			{
				return _Shortcut;
			}
		}
		internal void WriteTo(XmlWriter writer)
		{
			writer.WriteStartElement("Shortcut");
			writer.WriteAttributeString("Command", _Command);
			writer.WriteAttributeString("Shortcut", _Shortcut);
			writer.WriteEndElement();
		}
		/// <summary>
		/// The client literal of the shortcut, e.g. ["MinimizeAll","CTRL+F2"].
		/// </summary>
		public override string ToString()
		{
			return "[" + HttpUtility.JavaScriptStringEncode(_Command, true) + "," + HttpUtility.JavaScriptStringEncode(_Shortcut, true) + "]";
		}
	}
}
