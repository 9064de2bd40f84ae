Namespace DemoEmail
Partial Public Class DefaultVB

    '''<summary>
    '''UserGrid control.
    '''</summary>
    Protected WithEvents UserGrid As Global.System.Web.UI.WebControls.DataGrid
End Class
End Namespace
