Namespace BrowserDialogBoxes
Partial Public Class DefaultVB

    '''<summary>
    '''Singleton control.
    '''</summary>
    Protected Singleton As Global.Telerik.WebControls.RadWindowManager

    '''<summary>
    '''SkinDropdown control.
    '''</summary>
    Protected WithEvents SkinDropdown As Global.System.Web.UI.WebControls.DropDownList
End Class
End Namespace
