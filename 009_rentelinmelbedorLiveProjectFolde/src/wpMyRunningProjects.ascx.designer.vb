Partial Public Class wpMyRunningProjects

    '''<summary>
    '''GridView1-Steuerelement.
    '''</summary>
    Protected WithEvents GridView1 As Global.System.Web.UI.WebControls.GridView
End Class
