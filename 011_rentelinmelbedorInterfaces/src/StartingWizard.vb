''' <summary>
''' Launch starts a wizard hosted in a user control. The wizard raises events for creating, editing,
''' deleting or importing addresses and stock items, passing an id where one record is meant.
''' </summary>
Public Interface StartingWizard

    Event CreateAddress()
    Event EditAddress(ByVal IdAddress As Integer)
    Event DeleteAddress(ByVal IdAddress As Integer)
    Event ImportAddress()
    Event CreateItem()
    Event EditItem(ByVal IdStockType As Integer)
    Event DelteItem(ByVal IdStockType As Integer)
    Event ImportItem()

    Sub Launch()

    Property Usercontrol As System.Windows.Forms.UserControl

End Interface
