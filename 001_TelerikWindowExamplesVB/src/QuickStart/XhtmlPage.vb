Namespace Global.Telerik.QuickStart

''' <summary>
''' The base page of the examples.
''' </summary>
Public Class XhtmlPage
	Inherits System.Web.UI.Page
End Class

End Namespace
