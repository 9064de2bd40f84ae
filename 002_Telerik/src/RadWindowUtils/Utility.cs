using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.ComponentModel;
using System.Resources;
using System.IO;

namespace Telerik.RadWindowUtils
{
	/// <summary>
	/// Contains misc utilities methods used by the other RadWindow classes.
	/// </summary>
	internal class Utility
	{
		public static string GetObjectFromQueryString(HttpRequest Request, string objectName)
		{
			return GetObjectFromQueryString(Request, objectName, null);						
		}
		/// <summary>
		/// Used for server-side implementation of the RadWindowResolver
		/// </summary>
		/// <param name="Request"> current <see cref="HttpRequest" /> object</param>
		/// <param name="objectName">The name of the querystring parameter</param>
		/// <param name="DefaultValue">Default Value</param>
		/// <returns>
		/// The value of the querysting item or default value, if there is no such item in 
		/// the querystring
		/// </returns>
		public static string GetObjectFromQueryString(HttpRequest Request, string objectName, string DefaultValue)
		{
			// Both a missing parameter and an empty one return the default.
			if (Request.QueryString[objectName] == null ||  Request.QueryString[objectName] == String.Empty)				
				return DefaultValue;	

			return Request.QueryString[objectName];			 
		}
		/// <summary>
		/// Add backslash to path
		/// </summary>
		/// <param name="Path">Path to add backslash to</param>
		/// <returns>The path with backslash</returns>
		public static string VerifyTrailingSlash(string Path)
		{   
			// Throws on a null path; "" becomes "/".
			if (!Path.EndsWith("/"))
			{
				Path = Path + "/";
			}
			return Path;			
		}	
		/// <summary>
		/// Replaces ApplicationPath with "~/" if the file is loaded in a web context.
		/// </summary>
		internal static string FixPath(string path)
		{
			if (HttpContext.Current != null &&
				HttpContext.Current.Request != null &&
				path.StartsWith("~/"))
			{				
				// "~/x.js" with ApplicationPath "/app" becomes "/app/x.js"; this is left unchanged
				// when there is no current request.
				path = Utility.VerifyTrailingSlash(HttpContext.Current.Request.ApplicationPath) + path.Substring(2, path.Length-2);
			}
			return path;
		}	
	}
}
