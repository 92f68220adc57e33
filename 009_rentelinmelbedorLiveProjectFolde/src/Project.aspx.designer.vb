Option Strict On
Option Explicit On

Partial Public Class Project

    '''<summary>
    '''CatalogZone1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld von der Designerdatei in die Code-Behind-Datei verschieben.
    '''</remarks>
    Protected WithEvents CatalogZone1 As Global.System.Web.UI.WebControls.WebParts.CatalogZone

    '''<summary>
    '''PageCatalogPart1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld von der Designerdatei in die Code-Behind-Datei verschieben.
    '''</remarks>
    Protected WithEvents PageCatalogPart1 As Global.System.Web.UI.WebControls.WebParts.PageCatalogPart

    '''<summary>
    '''WebPartZone1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld von der Designerdatei in die Code-Behind-Datei verschieben.
    '''</remarks>
    Protected WithEvents WebPartZone1 As Global.System.Web.UI.WebControls.WebParts.WebPartZone

    '''<summary>
    '''wpJobs1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld von der Designerdatei in die Code-Behind-Datei verschieben.
    '''</remarks>
    Protected WithEvents wpJobs1 As Global.rentelin.melbedor.LiveProjectFolder.Web.Portal.wpJobs

    '''<summary>
    '''wpResources1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld von der Designerdatei in die Code-Behind-Datei verschieben.
    '''</remarks>
    Protected WithEvents wpResources1 As Global.rentelin.melbedor.LiveProjectFolder.Web.Portal.wpResources

    '''<summary>
    '''WebPartZone2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld von der Designerdatei in die Code-Behind-Datei verschieben.
    '''</remarks>
    Protected WithEvents WebPartZone2 As Global.System.Web.UI.WebControls.WebParts.WebPartZone

    '''<summary>
    '''wpProjectInfos1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld von der Designerdatei in die Code-Behind-Datei verschieben.
    '''</remarks>
    Protected WithEvents wpProjectInfos1 As Global.rentelin.melbedor.LiveProjectFolder.Web.Portal.wpProjectInfos

    '''<summary>
    '''WebPartZone3-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld von der Designerdatei in die Code-Behind-Datei verschieben.
    '''</remarks>
    Protected WithEvents WebPartZone3 As Global.System.Web.UI.WebControls.WebParts.WebPartZone

    '''<summary>
    '''wpTasks1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld von der Designerdatei in die Code-Behind-Datei verschieben.
    '''</remarks>
    Protected WithEvents wpTasks1 As Global.rentelin.melbedor.LiveProjectFolder.Web.Portal.wpTasks

    '''<summary>
    '''wpItems2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld von der Designerdatei in die Code-Behind-Datei verschieben.
    '''</remarks>
    Protected WithEvents wpItems2 As Global.rentelin.melbedor.LiveProjectFolder.Web.Portal.wpItems

    '''<summary>
    '''WebPartZone4-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld von der Designerdatei in die Code-Behind-Datei verschieben.
    '''</remarks>
    Protected WithEvents WebPartZone4 As Global.System.Web.UI.WebControls.WebParts.WebPartZone

    '''<summary>
    '''wpSchedule1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld von der Designerdatei in die Code-Behind-Datei verschieben.
    '''</remarks>
    Protected WithEvents wpSchedule1 As Global.rentelin.melbedor.LiveProjectFolder.Web.Portal.wpSchedule

    '''<summary>
    '''WebPartZone5-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld von der Designerdatei in die Code-Behind-Datei verschieben.
    '''</remarks>
    Protected WithEvents WebPartZone5 As Global.System.Web.UI.WebControls.WebParts.WebPartZone

    '''<summary>
    '''wpAttachments1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld von der Designerdatei in die Code-Behind-Datei verschieben.
    '''</remarks>
    Protected WithEvents wpAttachments1 As Global.rentelin.melbedor.LiveProjectFolder.Web.Portal.wpAttachments
End Class
