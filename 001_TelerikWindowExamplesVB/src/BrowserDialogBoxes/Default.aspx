<%@ Page Language="C#" AutoEventWireup="false" Inherits="Telerik.WindowExamplesVB.BrowserDialogBoxes.DefaultVB" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Browser dialog boxes</title></head>
<body>
<form id="Form1" runat="server">
	<rad:RadWindowManager ID="Singleton" runat="server" />
	Skin: <asp:DropDownList ID="SkinDropdown" runat="server" AutoPostBack="true" />
	<input type="button" id="AlertButton" value="Alert" onclick="Singleton.Alert('Hello from the window alert')" />
	<input type="button" id="ConfirmButton" value="Confirm" onclick="Singleton.Confirm('Do you agree?', function (answer) { document.getElementById('Answer').innerHTML = 'Confirm: ' + answer; })" />
	<input type="button" id="PromptButton" value="Prompt" onclick="Singleton.Prompt('Your name?', function (answer) { document.getElementById('Answer').innerHTML = 'Prompt: ' + answer; }, 'John')" />
	<p id="Answer"></p>
</form>
</body>
</html>
