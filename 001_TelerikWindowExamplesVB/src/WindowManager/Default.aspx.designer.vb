Namespace WindowManager
Partial Public Class DefaultVB

    '''<summary>
    '''Singleton control.
    '''</summary>
    Protected Singleton As Global.Telerik.WebControls.RadWindowManager

    '''<summary>
    '''SkinDropdown control.
    '''</summary>
    Protected SkinDropdown As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''LanguageList control.
    '''</summary>
    Protected LanguageList As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''VisibleOnPageLoadCheck control.
    '''</summary>
    Protected VisibleOnPageLoadCheck As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''InitialBehaviorList control.
    '''</summary>
    Protected InitialBehaviorList As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''SingleNonMinimizedWindowCheck control.
    '''</summary>
    Protected SingleNonMinimizedWindowCheck As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''UseClassicWindowsCheck control.
    '''</summary>
    Protected UseClassicWindowsCheck As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''OffsetElementList control.
    '''</summary>
    Protected OffsetElementList As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''MinimizeZoneList control.
    '''</summary>
    Protected MinimizeZoneList As Global.System.Web.UI.WebControls.DropDownList
End Class
End Namespace
