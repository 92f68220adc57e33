''' <summary>
''' Entry point: reads the session settings and creates the shared PriceCalc that the wizard steps
''' fill in. It identifies the user from an /iduser argument or a login dialog, checks the stock
''' adjustment right, and then starts the wizard at ctlStart.
''' </summary>
Module mdlMain

    Public oPriceCalc As PriceCalc

    Sub Main(ByVal args() As String)

        'Necessary for ComCtl6.0 ClassicTheme
        Application.EnableVisualstyles()

        'Fill melbeDor Settings
        rentelin.melbedor.Settings.Session.ReadSettings()


        oPriceCalc = New PriceCalc

        'Fill Object Entries From Params
        For intCount As Integer = 0 To args.Length - 1
            ' Switches match case-insensitively; the user ID is the argument after /iduser.
            Select Case args(intCount).ToLower
                Case "/iduser"
                    'Der angemeldete Benutzer
                    oPriceCalc.idUser = CType(args(intCount + 1), Integer)
                    melbeDor.Settings.Session.PrgSet.oejLoggedUser = New melbedor.ObjectModel.User(oPriceCalc.idUser)
            End Select
        Next

        ' Without an /iduser argument, idUser stays 0 and the login dialog is shown; if no user is
        ' logged in afterwards, Main returns without starting the wizard.
        If oPriceCalc.idUser = 0 Then
            Dim frm As New melbeDor.Settings.frmUserLogin
            frm.ShowDialog()
            If melbeDor.Settings.Session.PrgSet.oejLoggedUser Is Nothing Then
                'Abbruch
                Return
            Else
                oPriceCalc.idUser = melbeDor.Settings.Session.PrgSet.oejLoggedUser.ID
            End If
        End If

        'Berechtigung Prüfen
        If Not melbeDor.Settings.Session.AllowAccess(melbedor.ObjectModel.e_UserRight.StockAdjustment, Nothing, Nothing, Nothing) Then
            MessageBox.Show("'Stammdaten Artikel bearbeiten' Berechtigung verweigert", "Preis Kalkulator", MessageBoxButtons.OK)
            Return
        End If

        Dim wiz As New Framework.Windows.Forms.Wizard.Wizard(oPriceCalc, "Preiskalkulator")

        Dim ctlStart As New ctlStart

        'Start: ctlStart
        wiz.Start(ctlStart, ctlStart.Tag.ToString, "Anhand der Parameter wird in den nächsten Schritten kalkuliert.")

    End Sub

End Module
