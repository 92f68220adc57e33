''' <summary>
''' Pairs a webshop settings user control with a Save method for it.
''' </summary>
Public Interface WebshopSettings

    Sub Save()
    Property Usercontrol As System.Windows.Forms.UserControl

End Interface
