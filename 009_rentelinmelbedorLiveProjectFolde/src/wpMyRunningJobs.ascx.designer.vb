Partial Public Class wpMyRunningJobs

    '''<summary>
    '''GridView1-Steuerelement.
    '''</summary>
    Protected WithEvents GridView1 As Global.System.Web.UI.WebControls.GridView
End Class
