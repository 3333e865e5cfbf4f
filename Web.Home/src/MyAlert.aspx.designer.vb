Option Strict On
Option Explicit On

Partial Public Class MyAlert

    '''<summary>
    '''NodalDisplayArea control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents NodalDisplayArea As Global.Controls_Alerts

    '''<summary>
    '''hdnNodeID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnNodeID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
End Class
