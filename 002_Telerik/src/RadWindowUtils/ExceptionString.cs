/*
 * Holds constant message strings for the window controls: plain exception texts, HTML fragments
 * meant for page output, and text templates marked with @-numbered placeholders. In the collection
 * code shown, the range and index messages are the ones used by the ArgumentOutOfRangeException
 * and ArgumentException that WindowCollection throws.
 */
namespace Telerik.RadWindowUtils
{
	using System;
	using System.Web;
	using System.Web.UI;
	using System.Web.UI.WebControls;

	///<summary>
	/// Messages used throughout RadWindow
	///</summary>
	internal class ExceptionString
	{
		/// <summary>
		/// Provides a generic exception message for 'Type X is not convertible to type Y' conditions. Use
		/// <c>@1</c> and <c>@2</c> for the type names or the value if you do not use them in conditions, 
		/// but use it as format.
		/// </summary>
		public const String FormatExceptionMessage = "The type @1 could not be converted to type @2";
		/// <summary>
		/// WindowCollection.RemoveRange and Sort(int, int, IComparer) use this for a negative start
		/// index or count, e.g. RemoveRange(-1, 2).
		/// </summary>
		public const String IndexOutOfRangeMessage = "Argument cannot be negative.";
		/// <summary>
		/// Those methods use this when start plus count passes the end: with 3 windows,
		/// RemoveRange(2, 2) asks for indexes 2 and 3 and fails.
		/// </summary>
		public const String InvalidRangeMessage = "Arguments denote invalid range of elements.";
		public const String NullObjectMessage = "Null object reference";
		public const String NoValidScrollImages = "RadWindow error: You have selected to use Scrollable windows, but have not provided the needed scroll images attributes. Please, setup ScrollUpImage, ScrollDownImage, ScrollUpDisabledImage, ScrollDownDisabledImage to the path of the scrolling images.";
		public const String MissingRadControlsDir = "RadWindow error: You need to copy the RadControls folder to the root of your web application. RadWindow requires the client-script file @1 located in @2 ( where ' ~/ ' is the root of your Web application)";
		/// <summary>
		/// These texts, through the empty-window one, are HTML fragments with inline styles and
		/// entities, so they display as intended only when written unencoded into the page.
		/// </summary>
		public const String LicenseNonFatalErrorMessage = "<table><tr><td style=\"font:normal 8pt MS Sans Serif\">Copyright &copy; Telerik 2005. To remove this message, please, obtain a <a href=\"http://www.telerik.example/clientnet\">30-day trial key.</a></td></tr></table>";
		public const String LicenseNonValidLicenseMessage = "<span style=\"font:normal 8pt MS Sans Serif\">RadWindow error: You have not provided valid license key or company, or you are trying to access the control by domain name, IP, or server name. Please, use http://localhost instead or obtain a <a href=\"http://www.telerik.example/clientnet\">30-day trial key</a>.</span>";
		public const String LicenseExpiredLicenseMessage = "<span style=\"font:normal 8pt MS Sans Serif\">RadWindow error: Your trial key has expired. To extend your key contact <a href=\"mailto:sales@welmerel.example\">sales@welmerel.example</a>.</span>";
		public const String RadMenuIsEmptyMessage = "<table><tr><td style=\"color:white;background-color:black;font-family:Tahoma; font-size:11px; font-weight: bold;\">RadWindow is empty. Please, specify correct XML data file in the ContentFile property, populate the window at run-time or define window structure inline.</td></tr></table>";

		public const String InvalidID = "The instance of the @0 class is not allowed to have null value or empty string as an ID.";

		/// <summary>
		/// WindowCollection.IndexOf throws this when the index object is none of the three accepted
		/// kinds, e.g. a double; the collection's indexer reaches it through IndexOf.
		/// </summary>
		public const string CollectionIndexTypeException = "You may use only a RadWindow object, string or an integer as index in the WindowCollection.";
	}
}
