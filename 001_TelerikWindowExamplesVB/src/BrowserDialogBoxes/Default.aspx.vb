' Fills a skin dropdown on first load with the names of the folders under the window skins
' directory. A later change of selection stores the chosen folder name in Singleton.Skin. The list
' is not rebuilt on postback.
Imports Telerik.QuickStart

Namespace BrowserDialogBoxes
Partial Public Class DefaultVB
	Inherits XhtmlPage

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

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		If Not Page.IsPostBack Then
			Dim skinsPath As String = Server.MapPath(Singleton.RadControlsDir & "/Window/Skins"), dir, dirName As String
			For Each dir In System.IO.Directory.GetDirectories(skinsPath)
				' The text after the last directory separator is the folder name, and it serves as
				' both item text and value.
				dirName = dir.Substring(dir.LastIndexOf(System.IO.Path.DirectorySeparatorChar)+1)
				SkinDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(dirName, dirName))
			Next
		End If
	End Sub

	Private Sub SkinDropdown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SkinDropdown.SelectedIndexChanged
		' The selected value is a folder name, so the skin is identified by the name of its
		' folder.
		Singleton.Skin = SkinDropdown.SelectedItem.Value
	End Sub
End Class

End Namespace
