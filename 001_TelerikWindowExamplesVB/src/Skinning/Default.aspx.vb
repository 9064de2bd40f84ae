' Shows the skin folders under the window manager's skins path as radio buttons, preselects the
' current skin, and stores a newly picked one back in Singleton.Skin. Page_Load binds the list
' only once. PreRender rewrites every item's text on each request into a thumbnail image plus
' caption.
Imports Telerik.WebControls
Imports Telerik.QuickStart
Imports System.Web.UI.WebControls

Namespace Skinning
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

    Protected RadioButtonList1 As System.Web.UI.WebControls.RadioButtonList

    Protected Singleton As RadWindowManager

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		If Not Page.IsPostBack Then
			Dim res As ListItem
			Dim skinsPath As String = Server.MapPath(Singleton.SkinsPath)
			Dim startWalkingDir As New System.IO.DirectoryInfo(skinsPath)
			
			Dim dirs As New ArrayList
			
			Dim dir As System.IO.DirectoryInfo
			For Each dir In startWalkingDir.GetDirectories()
				dirs.Add(dir)
			Next
			
			' No text or value field is set, so each item's text and value come from the
			' DirectoryInfo's string form.
			RadioButtonList1.DataSource = dirs
			RadioButtonList1.DataBind()
			' The current skin is preselected only when it equals one of those item values.
			res = RadioButtonList1.Items.FindByValue(Singleton.Skin)
			res.Selected = True
		End If
	End Sub

#End Region

	
	Protected Sub RadioButtonList1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		' Reads the item's Value, which PreRender never changes, so the image markup in Text does
		' not reach the skin setting.
		Singleton.Skin = RadioButtonList1.Items(RadioButtonList1.SelectedIndex).Value
	End Sub

	Private Sub DefaultVB_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
		For Each res As ListItem In RadioButtonList1.Items
			' This runs in PreRender, after binding and event handling, so the text is rebuilt
			' from Value on each request. {0} names both the thumbnail file and the caption.
			' Clicking the image forwards the click to its parent element.
			res.Text = String.Format("<img src='thumbnails/{0}.gif' alt='' onclick='if(this.parentNode.click)this.parentNode.click();' style='cursor: hand;'/><br />{0}", res.Value)
		Next
	End Sub

End Class

End Namespace
