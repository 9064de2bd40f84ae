' Lets the user choose Singleton's skin, language, offset element, minimize zone, initial behavior
' and three flags, and apply them with a submit button. On first load, the skin and language lists
' are filled from folder names under the window skins and localization directories, and each
' control is set from Singleton's current values. SubmitButton_Click writes the selections back.
' Language codes are shown through a fixed lookup of display names.
Imports Telerik.QuickStart
Imports Telerik.WebControls
Imports System.Web.UI.WebControls

Namespace WindowManager
Partial Public Class DefaultVB
	Inherits XhtmlPage

	Protected WithEvents SubmitButton As Button
	
	''' <summary>
	''' Maps culture codes to display names and is filled in the constructor for each page instance.
	''' </summary>
	Private languageHash As Hashtable
	
	Sub New()
		languageHash = New Hashtable
		languageHash.Add("en-US", "English")
		languageHash.Add("fr-FR", "Francais")
		languageHash.Add("de-DE", "Deutch")
	End Sub
	
	''' <summary>
	''' A code missing from the table is shown as itself, so a folder "es-ES" would be listed as
	''' "es-ES".
	''' </summary>
	Private Function GetLangName(ByVal langKey As String) As String
		If Not languageHash(langKey) Is Nothing Then
			Return CType(languageHash(langKey), String)
		Else
			Return langKey
		End If
	End Function

	Private Sub SelectListItem(ByVal list As ListControl, ByVal val As String)
		Dim itm As ListItem = list.Items.FindByValue(val)
		If Not itm Is Nothing Then
			' Clearing the selection first keeps a single-selection list from ending up with two
			' selected items. A value not in the list leaves the current selection as it is.
			list.SelectedIndex = -1
			itm.Selected = True
		End If
	End Sub

	Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		If Not Page.IsPostBack Then
			Dim skinsPath As String = Server.MapPath(Singleton.RadControlsDir & "/Window/Skins"), dir, dirName As String
			For Each dir In System.IO.Directory.GetDirectories(skinsPath)
				' The last path segment is the folder name, e.g. ".../Skins/Default" gives
				' "Default", cut at the platform's directory separator.
				dirName = dir.Substring(dir.LastIndexOf(System.IO.Path.DirectorySeparatorChar)+1)
				SkinDropDown.Items.Add(New ListItem(dirName, dirName))
			Next
			
			Dim localizationPath As String = Server.MapPath(Singleton.RadControlsDir & "/Window/Localization")
			Dim langDirs() As String = System.IO.Directory.GetDirectories(localizationPath)
			Dim langDir As String, langKey As String, langText As String
			For Each langDir In langDirs
				' The folder name is the culture code, kept as the item value, while GetLangName
				' supplies only the visible text.
				langKey = langDir.Substring(langDir.LastIndexOf(System.IO.Path.DirectorySeparatorChar)+1)
				langText = GetLangName(langKey)
				LanguageList.Items.Add(New ListItem(langText, langKey))
			Next

			SelectListItem(SkinDropdown, Singleton.Skin)
			SelectListItem(LanguageList, Singleton.Language)
			SelectListItem(OffsetElementList, Singleton.OffsetElementId)
			SelectListItem(MinimizeZoneList, Singleton.MinimizeZoneId)
			' The enum is formatted with "G" so the stored behavior can be found among item values
			' written as enum names.
			SelectListItem(InitialBehaviorList, [Enum].Format(GetType(RadWindowBehaviorFlags), Singleton.InitialBehavior, "G"))

			VisibleOnPageLoadCheck.Checked = Singleton.VisibleOnPageLoad
            SingleNonMinimizedWindowCheck.Checked = Singleton.SingleNonMinimizedWindow
            UseClassicWindowsCheck.Checked = Singleton.UseClassicWindows
		End If
	End Sub

	Protected Overrides Sub OnInit(ByVal e As EventArgs)
		'
		'CODEGEN: This call is required by the ASP.NET Web Form Designer.
		'
		InitializeComponent()
		MyBase.OnInit(e)
	End Sub

	Private Sub InitializeComponent()
		
	End Sub

	Private Sub SubmitButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SubmitButton.Click
		Singleton.Skin = SkinDropdown.SelectedItem.Value
		Singleton.Language = LanguageList.SelectedItem.Value
		Singleton.OffsetElementId = OffsetElementList.SelectedItem.Value
		Singleton.MinimizeZoneId = MinimizeZoneList.SelectedItem.Value
		' An empty zone id means plain taskbar minimizing, and any other id means minimizing into
		' that zone.
		If Singleton.MinimizeZoneId <> String.Empty then 
			Singleton.MinimizeMode = RadWindowMinimizeModes.ToTaskbarMinimizeZone
		Else 
			Singleton.MinimizeMode = RadWindowMinimizeModes.ToTaskbar
		End If
		
		' Enum.Parse reverses the "G" formatting used in Page_Load, and it throws if the value is
		' not a valid enum name.
		Singleton.InitialBehavior = [Enum].Parse(GetType(RadWindowBehaviorFlags), InitialBehaviorList.SelectedItem.Value)
		Singleton.VisibleOnPageLoad = VisibleOnPageLoadCheck.Checked
        Singleton.SingleNonMinimizedWindow = SingleNonMinimizedWindowCheck.Checked
        Singleton.UseClassicWindows = UseClassicWindowsCheck.Checked
	End Sub

End Class

End Namespace
