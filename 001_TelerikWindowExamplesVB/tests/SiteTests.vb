''' <summary>
''' The five pages and the manager's rendering, through real requests and postbacks.
''' </summary>
Public Class SiteTests
	''' <summary>
	''' Every skin listed here must appear in the dropdown and among the thumbnails, and Green is
	''' the one the postbacks choose.
	''' </summary>
	Private Shared ReadOnly Skins() As String = {"Default", "Green"}

	<Fact>
	Public Sub BrowserDialogBoxes_ListsEverySkin_AndChoosingOneRendersIt()
		Dim page As String = Site.GetPage("BrowserDialogBoxes/Default.aspx")
		For Each skin As String In Skins
			' Removing the selected attribute lets the currently chosen option match the same
			' pattern as the others.
			Assert.Contains("<option value=""" & skin & """>", page.Replace(" selected=""selected""", ""))
		Next
		' Naming the dropdown in __EVENTTARGET makes the server handle this as its auto-postback,
		' and PostBack sends the page's hidden fields along.
		page = Site.PostBack("BrowserDialogBoxes/Default.aspx", page, "__EVENTTARGET", "SkinDropdown", "SkinDropdown", "Green")
		Assert.Contains("href=""/RadControls/Window/Skins/Green/Window.css""", page)
		' Setting returns the literal as written in the script, quotes included.
		Assert.Equal("""/RadControls/Window/Skins/Green/""", Site.Setting(page, "BaseSkin"))
	End Sub

	<Fact>
	Public Sub Skinning_ListsEverySkinWithItsThumbnail_AndChoosingOneRendersIt()
		Dim page As String = Site.GetPage("Skinning/Default.aspx")
		' The two attributes may render in either order, so both orders are accepted.
		Assert.Matches("checked=""checked"" value=""Default""|value=""Default"" checked=""checked""", page)
		For Each skin As String In Skins
			Assert.Contains("thumbnails/" & skin & ".gif", page)
		Next
		' The event target is the unique name of the list's second radio item.
		page = Site.PostBack("Skinning/Default.aspx", page, "__EVENTTARGET", "RadioButtonList1$1", "RadioButtonList1", "Green")
		Assert.Contains("href=""/RadControls/Window/Skins/Green/Window.css""", page)
		Assert.Matches("checked=""checked"" value=""Green""|value=""Green"" checked=""checked""", page)
	End Sub

	<Fact>
	Public Sub DemoEmail_ListsTheFourMessages_AndEachRowViewsItsServedFile()
		Dim page As String = Site.GetPage("DemoEmail/Default.aspx")
		' Apostrophes may be encoded or literal, and each match fills only one of the two groups,
		' so joining both at the use site gives the path.
		Dim rows As MatchCollection = Regex.Matches(page, "onclick=""viewMsg\(&#39;(ExampleFiles/\w+\.html)&#39;\)""|onclick=""viewMsg\('(ExampleFiles/\w+\.html)'\)""")
		Assert.Equal(4, rows.Count)
		For Each name As String In {"John Doe", "Jane Doe", "Peter Miller", "John Smith"}
			Assert.Contains("<td>" & name & "</td>", page)
			' The row is found by file name, so "Peter Miller" is looked up as "peter_miller".
			Dim row As Match = rows.Cast(Of Match)().First(Function(m) m.Value.Contains(name.ToLower().Replace(" ", "_")))
			Assert.Contains(name, Site.GetPage("DemoEmail/" & row.Groups(1).Value & row.Groups(2).Value))
		Next
	End Sub

	<Fact>
	Public Sub KeyboardSupport_HandsAllEightShortcutsToTheClient()
		' Order matters here, and MinimizeAll is bound to two shortcuts; the setting's "]]"
		' pattern captures the nested array whole.
		Assert.Equal("[[""FocusNextWindow"",""CTRL+TAB""],[""MinimizeAll"",""CTRL+F2""],[""EscapeActiveWindow"",""ESC""]," &
			"[""MinimizeAll"",""ALT+F2""],[""RestoreAll"",""ALT+F3""],[""CloseActiveWindow"",""CTRL+F5""]," &
			"[""MinimizeActiveWindow"",""CTRL+F9""],[""ToggleMaximizeActiveWindow"",""CTRL+F10""]]",
			Site.Setting(Site.GetPage("KeyboardSupport/Default.aspx"), "Shortcuts"))
	End Sub

	<Fact>
	Public Sub WindowManager_SubmitAppliesTheChoices_WithAndWithoutMinimizeZone()
		Dim page As String = Site.GetPage("WindowManager/Default.aspx")
		Assert.Contains("<option selected=""selected"" value=""en-US"">English</option>", page)
		' Checkboxes post "on" when checked, and naming SubmitButton makes the server see its
		' click.
		page = Site.PostBack("WindowManager/Default.aspx", page, "SkinDropdown", "Green", "LanguageList", "fr-FR",
			"OffsetElementList", "OffsetElement", "MinimizeZoneList", "MinimizeZone", "InitialBehaviorList", "Maximize",
			"VisibleOnPageLoadCheck", "on", "SingleNonMinimizedWindowCheck", "on", "UseClassicWindowsCheck", "on", "SubmitButton", "Submit")
		For Each chosen As String In {"Green", "fr-FR", "OffsetElement", "MinimizeZone", "Maximize"}
			Assert.Matches("<option selected=""selected"" value=""" & chosen & """", page)
		Next
		' Only the three checkboxes may be checked on the page.
		Assert.Equal(3, Regex.Matches(page, "checked=""checked""").Count)
		' The culture "fr-FR" reaches the client as "fr_FR", and choosing a zone sets MinimizeMode
		' to 1.
		For Each setting As String() In {({"BaseSkin", """/RadControls/Window/Skins/Green/"""}), ({"Language", """fr_FR"""}),
				({"OffsetElementId", """OffsetElement"""}), ({"MinimizeZoneId", """MinimizeZone"""}), ({"MinimizeMode", "1"}),
				({"InitialBehavior", "8"}), ({"VisibleOnPageLoad", "true"}), ({"SingleNonMinimizedWindow", "true"}), ({"UseClassicWindows", "true"})}
			Assert.Equal(setting(1), Site.Setting(page, setting(0)))
		Next
		Assert.Contains("RadWindowLocalization_fr_FR={""Minimize"":""Réduire""", page)

		' Checkboxes left out of this post count as unchecked, and an empty zone gives an empty ID
		' with MinimizeMode 0.
		page = Site.PostBack("WindowManager/Default.aspx", page, "SkinDropdown", "Green", "LanguageList", "fr-FR",
			"OffsetElementList", "", "MinimizeZoneList", "", "InitialBehaviorList", "None", "SubmitButton", "Submit")
		Assert.Equal("""""", Site.Setting(page, "MinimizeZoneId"))
		Assert.Equal("0", Site.Setting(page, "MinimizeMode"))
		Assert.Equal("false", Site.Setting(page, "UseClassicWindows"))
	End Sub

	<Fact>
	Public Sub TheManagerEncodesTheSkinsTemplatesIntoHiddenInputs()
		Dim page As String = Site.GetPage("KeyboardSupport/Default.aspx")
		Dim templates As New System.Xml.XmlDocument()
		' The XML is read from the source tree, four directories above the test output folder.
		templates.Load(IO.Path.Combine(AppContext.BaseDirectory, "../../../../src/RadControls/Window/Skins/Default/CoreTemplates.xml"))
		For Each name As String In {"Minimize", "Alert", "Confirm", "Prompt"}
			Dim value As String = Regex.Match(page, "id=""RadWindowManager" & name & "Template"" value=""([^""]*)""").Groups(1).Value
			' The encoded value must hold no character that could end or break the attribute.
			Assert.DoesNotMatch("[<>""'=]", value)
			Assert.Equal(templates.DocumentElement(name & "Template").InnerText, Uri.UnescapeDataString(value))
		Next
		' Only the four templates checked above are emitted.
		Assert.DoesNotContain("RadWindowManagerSplashTemplate", page)
	End Sub

	<Fact>
	Public Sub TheTrialNoticeShowsOnLocalhost_AndAnyOtherNameIsRefused()
		Dim page As String = Site.GetPage("KeyboardSupport/Default.aspx")
		Assert.Contains("To remove this message, please, obtain", page)
		Assert.Contains(".Declare({Name:""FirstWindow""", page)
		' Asking by IP address instead of by localhost gets a refusal notice and no manager script
		' or window declarations.
		page = Site.GetPage("KeyboardSupport/Default.aspx", "127.0.0.1")
		Assert.Contains("Please, use http://localhost instead", page)
		Assert.DoesNotContain("new RadWindowManager", page)
		Assert.DoesNotContain(".Declare(", page)
	End Sub
End Class
