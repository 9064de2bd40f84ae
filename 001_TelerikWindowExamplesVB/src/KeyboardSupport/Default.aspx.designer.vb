Namespace KeyboardSupport
Partial Public Class DefaultVB

    '''<summary>
    '''Singleton control.
    '''</summary>
    Protected Singleton As Global.Telerik.WebControls.RadWindowManager
End Class
End Namespace
