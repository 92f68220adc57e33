Option Strict On
Option Explicit On

Partial Public Class MyOverview

    '''<summary>
    '''CatalogZone1 Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um dies zu ändern, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents CatalogZone1 As Global.System.Web.UI.WebControls.WebParts.CatalogZone

    '''<summary>
    '''PageCatalogPart1 Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um dies zu ändern, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents PageCatalogPart1 As Global.System.Web.UI.WebControls.WebParts.PageCatalogPart

    '''<summary>
    '''WebPartZone1 Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um dies zu ändern, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents WebPartZone1 As Global.System.Web.UI.WebControls.WebParts.WebPartZone

    '''<summary>
    '''wpMyProjects1 Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um dies zu ändern, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents wpMyProjects1 As Global.rentelin.melbedor.LiveProjectFolder.Web.Portal.wpMyProjects2

    '''<summary>
    '''wpMyJobs1 Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um dies zu ändern, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents wpMyJobs1 As Global.rentelin.melbedor.LiveProjectFolder.Web.Portal.wpMyJobs

    '''<summary>
    '''WebPartZone2 Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um dies zu ändern, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents WebPartZone2 As Global.System.Web.UI.WebControls.WebParts.WebPartZone

    '''<summary>
    '''wpMyRunningProjects1 Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um dies zu ändern, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents wpMyRunningProjects1 As Global.rentelin.melbedor.LiveProjectFolder.Web.Portal.wpMyRunningProjects

    '''<summary>
    '''wpMyRunningJobs1 Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um dies zu ändern, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents wpMyRunningJobs1 As Global.rentelin.melbedor.LiveProjectFolder.Web.Portal.wpMyRunningJobs

    '''<summary>
    '''WebPartZone5 Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um dies zu ändern, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents WebPartZone5 As Global.System.Web.UI.WebControls.WebParts.WebPartZone

    '''<summary>
    '''wpMyTasks1 Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um dies zu ändern, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents wpMyTasks1 As Global.rentelin.melbedor.LiveProjectFolder.Web.Portal.wpMyTasks

    '''<summary>
    '''WebPartZone6 Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um dies zu ändern, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents WebPartZone6 As Global.System.Web.UI.WebControls.WebParts.WebPartZone

    '''<summary>
    '''wpMyResourceAssignments1 Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um dies zu ändern, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents wpMyResourceAssignments1 As Global.rentelin.melbedor.LiveProjectFolder.Web.Portal.MyResourceAssignments
End Class
