Option Strict On
Option Explicit On


Partial Public Class wpPortalAuthentication

    '''<summary>
    '''ctlLogin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlLogin As Global.System.Web.UI.WebControls.Login
End Class
