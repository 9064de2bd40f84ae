<%@ Page Language="C#" AutoEventWireup="false" Inherits="Telerik.WindowExamplesVB.DemoEmail.DefaultVB" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Demo e-mail</title>
<script type="text/javascript">
	function viewMsg(url) { Singleton.Open(url, "Message"); }
</script>
</head>
<body>
<form id="Form1" runat="server">
	<rad:RadWindowManager ID="Singleton" Width="500px" Height="300px" Left="150px" Top="120px" runat="server" />
	<asp:DataGrid ID="UserGrid" runat="server" AutoGenerateColumns="false" BackColor="#f4f4ef" Style="cursor:pointer">
		<Columns>
			<asp:BoundColumn DataField="From" HeaderText="From" />
			<asp:BoundColumn DataField="Subject" HeaderText="Subject" />
			<asp:BoundColumn DataField="DateReceived" HeaderText="Date received" />
		</Columns>
	</asp:DataGrid>
</form>
</body>
</html>
