Option Strict On
Option Explicit On

Partial Public Class NodalDisplay

    '''<summary>
    '''sNodeName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents sNodeName As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''NodalDisplayArea control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents NodalDisplayArea As Global.NodalDisplayArea

    '''<summary>
    '''hdnNodeID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnNodeID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
End Class
