Imports System.Collections.Specialized
Imports System.Net

''' <summary>
''' Requests to the site as the start command serves it (PORT, default 8080); a postback sends the
''' page's hidden fields (view state, event validation) back with the fields given.
''' </summary>
Public Class Site
	Public Shared ReadOnly Port As String = If(Environment.GetEnvironmentVariable("PORT"), "8080")

	Public Shared Function Url(ByVal path As String, Optional ByVal host As String = "localhost") As String
		Return "http://" & host & ":" & Port & "/" & path
	End Function

	Public Shared Function GetPage(ByVal path As String, Optional ByVal host As String = "localhost") As String
		Using client As New WebClient()
			client.Encoding = System.Text.Encoding.UTF8
			Return client.DownloadString(Url(path, host))
		End Using
	End Function

	Public Shared Function PostBack(ByVal path As String, ByVal page As String, ByVal ParamArray fields() As String) As String
		Dim values As New NameValueCollection()
		For Each hidden As Match In Regex.Matches(page, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
			values(hidden.Groups(1).Value) = System.Web.HttpUtility.HtmlDecode(hidden.Groups(2).Value)
		Next
		For i As Integer = 0 To fields.Length - 1 Step 2
			values(fields(i)) = fields(i + 1)
		Next
		Using client As New WebClient()
			Return System.Text.Encoding.UTF8.GetString(client.UploadValues(Url(path), values))
		End Using
	End Function

	''' <summary>The value the init script hands the client for a setting, as written.</summary>
	Public Shared Function Setting(ByVal page As String, ByVal name As String) As String
		Return Regex.Match(page, "[{,]" & name & ":(""[^""]*""|\[.*?\]\]|[^,}]*)").Groups(1).Value
	End Function
End Class
