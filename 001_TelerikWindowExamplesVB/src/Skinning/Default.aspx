<%@ Page Language="C#" AutoEventWireup="false" Inherits="Telerik.WindowExamplesVB.Skinning.DefaultVB" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Skinning</title></head>
<body>
<form id="Form1" runat="server">
	<rad:RadWindowManager ID="Singleton" VisibleOnPageLoad="true" runat="server">
		<Windows>
			<rad:RadWindow ID="SkinnedWindow" Title="Skinned window" NavigateUrl="~/DemoEmail/ExampleFiles/peter_miller.html" Left="300px" Top="40px" runat="server" />
		</Windows>
	</rad:RadWindowManager>
	<asp:RadioButtonList ID="RadioButtonList1" runat="server" DataTextField="Name" DataValueField="Name" AutoPostBack="true" OnSelectedIndexChanged="RadioButtonList1_SelectedIndexChanged" />
</form>
</body>
</html>
