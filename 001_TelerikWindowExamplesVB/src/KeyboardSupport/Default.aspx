<%@ Page Language="C#" AutoEventWireup="false" Inherits="Telerik.WindowExamplesVB.KeyboardSupport.DefaultVB" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Keyboard support</title></head>
<body>
<form id="Form1" runat="server">
	<rad:RadWindowManager ID="Singleton" VisibleOnPageLoad="true" Width="400px" Height="250px" runat="server">
		<Windows>
			<rad:RadWindow ID="FirstWindow" Title="First window" NavigateUrl="~/DemoEmail/ExampleFiles/john_doe.html" Left="40px" Top="120px" runat="server" />
			<rad:RadWindow ID="SecondWindow" Title="Second window" NavigateUrl="~/DemoEmail/ExampleFiles/jane_doe.html" Left="480px" Top="120px" runat="server" />
		</Windows>
	</rad:RadWindowManager>
	<p>CTRL+TAB: next window; CTRL+F2 or ALT+F2: minimize all; ALT+F3: restore all; ESC: leave the active window;
	CTRL+F5: close the active window; CTRL+F9: minimize it; CTRL+F10: maximize or restore it.</p>
</form>
</body>
</html>
