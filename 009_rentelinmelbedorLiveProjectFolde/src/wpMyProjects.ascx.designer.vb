Option Strict On
Option Explicit On

Partial Public Class wpMyProjects2

    '''<summary>
    '''GridView1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld von der Designerdatei in die Code-Behind-Datei verschieben.
    '''</remarks>
    Protected WithEvents GridView1 As Global.System.Web.UI.WebControls.GridView
End Class
