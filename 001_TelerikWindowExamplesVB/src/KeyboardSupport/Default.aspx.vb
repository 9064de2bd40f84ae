Imports Telerik.QuickStart
Imports Telerik.WebControls

Namespace KeyboardSupport
Partial Public Class DefaultVB
	Inherits XhtmlPage
	
	''' <summary>
	''' Shortcuts are added only on the first request, so postbacks do not add them again. Each
	''' entry pairs a window command with a key combination.
	''' </summary>
	Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		If Not Page.IsPostBack Then
			Singleton.Shortcuts.Add(New WindowShortcut("MinimizeAll", "ALT+F2"))
			Singleton.Shortcuts.Add(New WindowShortcut("RestoreAll", "ALT+F3"))
			Singleton.Shortcuts.Add(New WindowShortcut("CloseActiveWindow", "CTRL+F5"))
			Singleton.Shortcuts.Add(New WindowShortcut("MinimizeActiveWindow", "CTRL+F9"))
			Singleton.Shortcuts.Add(New WindowShortcut("ToggleMaximizeActiveWindow", "CTRL+F10"))
		End If
	End Sub

#Region " Web Form Designer Generated Code "

	'This call is required by the ASP.NET Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub
	Protected Overrides Sub OnInit(ByVal e As EventArgs)
		'
		'CODEGEN: This call is required by the ASP.NET Web Form Designer.
		'
		InitializeComponent()
		MyBase.OnInit(e)
	End Sub
	
#End Region

	
End Class

End Namespace
