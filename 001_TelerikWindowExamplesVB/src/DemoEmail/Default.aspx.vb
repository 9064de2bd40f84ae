' Builds an in-memory table of sample messages on first load and binds it to a grid. Each data row
' then gets client-side hover colouring and a click handler that passes the row's message file
' path to a script function named viewMsg. Page_Load supplies the rows, and ItemDataBound reads
' the MailUrl column from each bound row, so that column name must match in both.
Imports Telerik.QuickStart
Imports System.Web.UI.WebControls

Namespace DemoEmail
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
		If Not IsPostBack Then
			
			' The four arrays are read by the same index, so row i takes the i-th entry of each.
			' The loop runs over names, so the other arrays must be at least as long.
			Dim names() As String = {"John Doe", "Jane Doe", "Peter Miller", "John Smith"}
			Dim fileNames() As String = {"ExampleFiles/john_doe.html", "ExampleFiles/jane_doe.html", "ExampleFiles/peter_miller.html", "ExampleFiles/john_smith.html"}
			Dim subjects() As String = {"Q4", "SiteFinity 2.0", "Re: What Happened", "Q4"}
			Dim datesReceived() As String = {"8/04/2005", "11/05/2005", "11/02/2005", "10/02/2005"}
			' These names are the column keys used when filling rows below and when reading
			' MailUrl in ItemDataBound.
			Dim colNames() As String = {"MailUrl", "From", "Subject", "DateReceived"}
			
			Dim table As New DataTable
			
			Dim i As Int32
			For i = 0 To colNames.Length - 1
				Dim c As DataColumn = New DataColumn(colNames(i), GetType(String))
				table.Columns.Add(c)
			Next
			
			Dim row As DataRow
			For i = 0 To names.Length - 1
				row = table.NewRow()
				row("MailUrl") = fileNames(i)
				row("From") = names(i)
				row("Subject") = subjects(i)
				row("DateReceived") = datesReceived(i)
				table.Rows.Add(row)
			Next
			
			UserGrid.DataSource = table
			UserGrid.DataBind()
		End If
	End Sub
	
	Private Sub UserGrid_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles UserGrid.ItemDataBound
		' Header, footer and separator items carry no data row, so only Item and AlternatingItem
		' get the handlers.
		If (e.Item.ItemType = ListItemType.Item) Or (e.Item.ItemType = ListItemType.AlternatingItem) Then
			e.Item.Attributes("onmouseover") = "this.bgColor = '#ff8100';"
			e.Item.Attributes("onmouseout") = "this.bgColor = '#f4f4ef'"
			' DataItem is the DataRowView of the bound table row, so the first row's click passes
			' its MailUrl path, "ExampleFiles/..." quoted, to viewMsg.
			e.Item.Attributes("onclick") = "viewMsg('" + CType(e.Item.DataItem, DataRowView)("MailUrl") + "')"
		End If	
	End Sub
End Class

End Namespace
