<%@ Page Language="C#" AutoEventWireup="false" Inherits="Telerik.WindowExamplesVB.WindowManager.DefaultVB" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Window manager</title></head>
<body>
<form id="Form1" runat="server">
	<rad:RadWindowManager ID="Singleton" Width="350px" Height="220px" runat="server">
		<Windows>
			<rad:RadWindow ID="FirstWindow" Title="First window" NavigateUrl="~/DemoEmail/ExampleFiles/john_smith.html" Left="20px" Top="360px" OpenerElementId="OpenFirst" runat="server" />
			<rad:RadWindow ID="SecondWindow" Title="Second window" NavigateUrl="~/DemoEmail/ExampleFiles/jane_doe.html" Left="400px" Top="360px" OpenerElementId="OpenSecond" runat="server" />
		</Windows>
	</rad:RadWindowManager>
	<table>
		<tr><td>Skin</td><td><asp:DropDownList ID="SkinDropdown" runat="server" /></td></tr>
		<tr><td>Language</td><td><asp:DropDownList ID="LanguageList" runat="server" /></td></tr>
		<tr><td>Offset element</td><td><asp:DropDownList ID="OffsetElementList" runat="server">
			<asp:ListItem Value="">None</asp:ListItem>
			<asp:ListItem Value="OffsetElement">The offset box</asp:ListItem>
		</asp:DropDownList></td></tr>
		<tr><td>Minimize zone</td><td><asp:DropDownList ID="MinimizeZoneList" runat="server">
			<asp:ListItem Value="">None (taskbar)</asp:ListItem>
			<asp:ListItem Value="MinimizeZone">The minimize zone</asp:ListItem>
		</asp:DropDownList></td></tr>
		<tr><td>Initial behavior</td><td><asp:DropDownList ID="InitialBehaviorList" runat="server">
			<asp:ListItem>None</asp:ListItem>
			<asp:ListItem>Minimize</asp:ListItem>
			<asp:ListItem>Maximize</asp:ListItem>
			<asp:ListItem>Pin</asp:ListItem>
		</asp:DropDownList></td></tr>
		<tr><td colspan="2"><asp:CheckBox ID="VisibleOnPageLoadCheck" Text="Visible on page load" runat="server" /></td></tr>
		<tr><td colspan="2"><asp:CheckBox ID="SingleNonMinimizedWindowCheck" Text="Single non-minimized window" runat="server" /></td></tr>
		<tr><td colspan="2"><asp:CheckBox ID="UseClassicWindowsCheck" Text="Classic windows" runat="server" /></td></tr>
	</table>
	<asp:Button ID="SubmitButton" Text="Submit" runat="server" />
	<input type="button" id="OpenFirst" value="Open first window" />
	<input type="button" id="OpenSecond" value="Open second window" />
	<div id="OffsetElement" style="margin:20px 0 0 300px;border:1px dashed gray;width:200px">The offset box</div>
	<div id="MinimizeZone" style="margin-top:20px;border:1px solid gray;min-height:30px">The minimize zone</div>
</form>
</body>
</html>
