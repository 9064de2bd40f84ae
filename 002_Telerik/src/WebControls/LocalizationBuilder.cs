namespace Telerik.WebControls
{
	using System;
	using System.Text;
	using System.Web;
	using System.Xml;

	/// <summary>
	/// Builds the script that defines, for the client, the strings of a language, read from the
	/// attributes of Localization/&lt;language&gt;/RadWindow.xml in the window folder.
	/// </summary>
	public class LocalizationBuilder
	{
		private string _Language;
		private string _WindowFolderUrl;

		public LocalizationBuilder(string language, string windowFolderUrl)
		{
			_Language = language;
			_WindowFolderUrl = windowFolderUrl;
		}
		/// <summary>
		/// Returns e.g. RadWindowLocalization_en_US={"Close":"Close",...}; which the client finds by
		/// the language with "-" turned into "_".
		/// </summary>
		public override string ToString()
		{
			XmlDocument xd = new XmlDocument();
			xd.Load(HttpContext.Current.Server.MapPath(_WindowFolderUrl + "/Localization/" + _Language + "/RadWindow.xml"));
			StringBuilder sb = new StringBuilder("RadWindowLocalization_" + _Language.Replace("-", "_") + "={");
			foreach (XmlAttribute attribute in xd.DocumentElement.Attributes)
			{
				sb.AppendFormat("{0}:{1},", HttpUtility.JavaScriptStringEncode(attribute.Name, true), HttpUtility.JavaScriptStringEncode(attribute.Value, true));
			}
			sb.Append("};\r\n");
			return sb.ToString();
		}
	}
}
