Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports OpenQA.Selenium.Support.UI

''' <summary>Debian's headless Chromium, shared by the client tests.</summary>
Public Class Browser
	Implements IDisposable
	''' <summary>
	''' One Chromium session serves every test in the class through the class fixture, so anything a
	''' test leaves open carries over to the next test.
	''' </summary>
	Public ReadOnly Driver As ChromeDriver

	Public Sub New()
		' Chromium is launched from a fixed binary path, and chromedriver is also started from
		' /usr/bin rather than searched for on the path.
		Dim options As New ChromeOptions() With {.BinaryLocation = "/usr/bin/chromium"}
		' A fixed 1200x900 window keeps the layout, and so each element's Displayed state, the
		' same on every run.
		options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--disable-background-networking", "--no-first-run", "--window-size=1200,900")
		Driver = New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), options)
	End Sub

	''' <summary>
	''' Quit ends both the browser and the driver service once the fixture is disposed after the
	''' class's tests.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		Driver.Quit()
	End Sub
End Class

''' <summary>
''' The client script through the five pages: windows, dialogs, shortcuts and the manager's settings.
''' </summary>
Public Class ClientTests
	Implements IClassFixture(Of Browser)
	Private ReadOnly Driver As ChromeDriver

	Public Sub New(ByVal browser As Browser)
		Driver = browser.Driver
		' The browser is shared but each test gets a new instance, so clearing cookies here stops
		' session state from one test reaching the next.
		Driver.Manage().Cookies.DeleteAllCookies()
	End Sub

	Private Sub Open(ByVal path As String)
		Driver.Navigate().GoToUrl(Site.Url(path))
	End Sub

	''' <summary>
	''' Polls the condition for up to ten seconds; on timeout Until throws instead of returning
	''' False, so callers that ignore the result still fail.
	''' </summary>
	Private Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
		Return New WebDriverWait(Driver, TimeSpan.FromSeconds(10)).Until(Function(d) condition())
	End Function

	''' <summary>
	''' Counts only displayed matches, so elements still in the DOM but hidden do not count.
	''' </summary>
	Private Function Visible(ByVal css As String) As Integer
		Return Driver.FindElements(By.CssSelector(css)).Where(Function(e) e.Displayed).Count()
	End Function

	Private Sub Submit(ByVal ParamArray checks() As String)
		For Each check As String In checks
			' Each click toggles its checkbox, so naming a box that is already checked clears it.
			Driver.FindElement(By.Id(check)).Click()
		Next
		' The button is captured before the click so that the wait below can test this old
		' element.
		Dim button As IWebElement = Driver.FindElement(By.Id("SubmitButton"))
		button.Click()
		' The postback has loaded once the old page's button is gone.
		WaitFor(Function()
					Try
						' While the old page is still loaded the tag name is non-empty, so the
						' wait keeps polling.
						Return button.TagName = ""
					Catch ex As WebDriverException
						' Touching the element after the reload throws a stale-element error,
						' which here means the new page is up.
						Return True
					End Try
				End Function)
	End Sub

	<Fact>
	Public Sub DemoEmail_ARowOpensItsMessageInAWindow()
		Open("DemoEmail/Default.aspx")
		Driver.FindElement(By.XPath("//td[.='Peter Miller']")).Click()
		Dim frame As IWebElement = Driver.FindElement(By.CssSelector(".RadWWindow iframe[name=Message]"))
		Assert.True(frame.Displayed)
		' The message lives in the window's iframe, so the text check runs inside it and then
		' returns to the main document for any later lookups.
		Driver.SwitchTo().Frame(frame)
		Assert.True(WaitFor(Function() Driver.FindElement(By.TagName("body")).Text.Contains("the server was restarted")))
		Driver.SwitchTo().DefaultContent()
	End Sub

	<Fact>
	Public Sub BrowserDialogBoxes_ConfirmAndPromptHandBackTheAnswer()
		Open("BrowserDialogBoxes/Default.aspx")
		Dim answer As IWebElement = Driver.FindElement(By.Id("Answer"))
		Driver.FindElement(By.Id("ConfirmButton")).Click()
		Driver.FindElement(By.CssSelector(".RadWDialog .RadWOk")).Click()
		Assert.Equal("Confirm: true", answer.Text)
		Driver.FindElement(By.Id("ConfirmButton")).Click()
		Driver.FindElement(By.CssSelector(".RadWDialog .RadWCancel")).Click()
		Assert.Equal("Confirm: false", answer.Text)
		' With an empty answer the expected text "Prompt: " trims to "Prompt:", so both answers go
		' through the same assertion.
		For Each typed As String In {"Ann", ""}
			Driver.FindElement(By.Id("PromptButton")).Click()
			Dim input As IWebElement = Driver.FindElement(By.CssSelector(".RadWDialog .RadWInput"))
			' The prompt offers the same default each time, even after an earlier answer.
			Assert.Equal("John", input.GetAttribute("value"))
			input.Clear()
			input.SendKeys(typed)
			Driver.FindElement(By.CssSelector(".RadWDialog .RadWOk")).Click()
			Assert.Equal(("Prompt: " & typed).Trim(), answer.Text)
		Next
		Assert.Equal(0, Visible(".RadWDialog"))
	End Sub

	<Fact>
	Public Sub KeyboardSupport_ShortcutsMinimizeAndRestore()
		Open("KeyboardSupport/Default.aspx")
		WaitFor(Function() Visible(".RadWWindow") = 2)
		Dim body As IWebElement = Driver.FindElement(By.TagName("body"))
		' Selenium keeps a modifier held until it is sent again, so the trailing Alt releases it
		' before the next shortcut.
		body.SendKeys(Keys.Alt & Keys.F2 & Keys.Alt)
		Assert.Equal(0, Visible(".RadWWindow"))
		' Minimizing moves both windows into taskbar entries instead of just hiding them.
		Assert.Equal(2, Visible(".RadWTaskbar .RadWMinimized"))
		body.SendKeys(Keys.Alt & Keys.F3 & Keys.Alt)
		Assert.Equal(2, Visible(".RadWWindow"))
		' With nothing minimized, the taskbar itself is no longer displayed.
		Assert.Equal(0, Visible(".RadWTaskbar"))
	End Sub

	<Fact>
	Public Sub WindowManager_MinimizeZoneAndClassicWindows()
		Open("WindowManager/Default.aspx")
		' Typing into a select element picks the option whose text matches.
		Driver.FindElement(By.Id("MinimizeZoneList")).SendKeys("The minimize zone")
		Submit("VisibleOnPageLoadCheck")
		WaitFor(Function() Visible(".RadWWindow") = 2)
		' FindElement takes the first window, and its minimized entry should land in the chosen
		' zone instead of the taskbar.
		Driver.FindElement(By.CssSelector(".RadWWindow .RadWMinimize")).Click()
		Assert.Equal(1, Visible("#MinimizeZone .RadWMinimized"))

		' A fresh request starts the second part from the page as first served, not from the
		' postback above.
		Open("WindowManager/Default.aspx")
		Submit("UseClassicWindowsCheck")
		Driver.FindElement(By.Id("OpenFirst")).Click()
		Assert.True(WaitFor(Function() Driver.WindowHandles.Count = 2))
		Dim page As String = Driver.CurrentWindowHandle
		' Closing the popup leaves the driver on a closed handle, so it switches back to the page
		' for the tests that follow.
		Driver.SwitchTo().Window(Driver.WindowHandles.First(Function(h) h <> page)).Close()
		Driver.SwitchTo().Window(page)
	End Sub

	<Fact>
	Public Sub SingleNonMinimizedWindow_ShowingOneMinimizesTheOther()
		Open("WindowManager/Default.aspx")
		Submit("SingleNonMinimizedWindowCheck")
		Driver.FindElement(By.Id("OpenFirst")).Click()
		Driver.FindElement(By.Id("OpenSecond")).Click()
		Assert.Equal(1, Visible(".RadWWindow"))
		Assert.Equal(1, Visible(".RadWTaskbar .RadWMinimized"))
		' Only the first window was pushed to the taskbar, so its title is the taskbar's whole
		' text.
		Assert.Equal("First window", Driver.FindElement(By.CssSelector(".RadWTaskbar")).Text)
	End Sub

	<Fact>
	Public Sub ShortcutStringsTakeModifiersAliasesAndKeysInAnyCase()
		Open("KeyboardSupport/Default.aspx")
		' The parser runs in the page itself, and its result is turned into JSON, so a null result
		' comes back as the string "null".
		Dim parse As Func(Of String, String) = Function(text) CStr(Driver.ExecuteScript("return JSON.stringify(RadWindowParseShortcut(arguments[0]))", text))
		' Spaces around "+" and the case of both modifiers and key names are ignored.
		Assert.Equal("{""Ctrl"":true,""Alt"":false,""Shift"":true,""Code"":27}", parse("ctrl + Shift+escape"))
		Assert.Equal(parse("CTRL+SHIFT+ESC"), parse("ctrl + Shift+escape"))
		Assert.Equal(parse("ENTER"), parse("cr"))
		Assert.Equal(parse("BACKSPACE"), parse("BkSp"))
		Assert.Equal("{""Ctrl"":false,""Alt"":true,""Shift"":false,""Code"":127}", parse("ALT+F16"))
		Assert.Equal("{""Ctrl"":true,""Alt"":false,""Shift"":false,""Code"":75}", parse("CTRL+k"))
		' An unknown key name makes the whole shortcut parse to null.
		Assert.Equal("null", parse("CTRL+SPECIAL1"))
	End Sub
End Class
