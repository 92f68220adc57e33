Option Strict On
Option Explicit On


Partial Public Class wpTasks

    '''<summary>
    '''GridView1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern das Feld in die Designerdatei verschieben.
    '''</remarks>
    Protected WithEvents GridView1 As Global.System.Web.UI.WebControls.GridView
End Class
