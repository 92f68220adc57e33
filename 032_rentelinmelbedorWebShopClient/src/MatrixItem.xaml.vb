Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Shapes
Imports rentelin.melbedor.WebShop.Database
Imports System.Windows.Media
Imports System.IO

Partial Public Class MatrixItem
    Inherits UserControl
    Dim oFadinDispatcher As System.Windows.Threading.DispatcherTimer
    Dim oMatrixTemplate As globalfunctions.NavigationTemplate
    ''' <summary>
    ''' oTemplate is converted to NavigationTemplate on assignment. Any other object type fails here
    ''' at run time.
    ''' </summary>
    Public Sub New(ByVal oItem As Item, _
                   ByVal StartFadeInMilSec As Integer, _
                   ByVal oFontStream As Stream, _
                   ByVal strFontFamily As String, _
                   ByRef oTemplate As Object, _
                   ByVal strNoPic As String)

        MyBase.New()
        'This is the main startup call for all MatrixItems !!
        Me.InitializeComponent()

        'Transfer oTemplate into class field (avoid to many references)
        'and cast the incoming object to a correct Template
        'if the class changes you only have to check the class and not every method...
        oMatrixTemplate = oTemplate


        'make an dispatcher within the FadeIn Animation can start
        '(delay)
        oFadinDispatcher = New System.Windows.Threading.DispatcherTimer
        ' Each tile gets its own delay, so tiles built with 0, 100 and 200 ms fade in one after
        ' another.
        oFadinDispatcher.Interval = TimeSpan.FromMilliseconds(StartFadeInMilSec)
        AddHandler oFadinDispatcher.Tick, AddressOf FadeInElement
        oFadinDispatcher.Start()

        'Assign (transfer) the string for "No Pic" to textblock
        labNoImage.Text = strNoPic

        'Set repeatbehavior from Load-Storyboard dynamically
        'it must be done dynamically because the background wheel css could made
        'on each item another "spinning speed"
        Load.RepeatBehavior = New System.Windows.Media.Animation.RepeatBehavior(10)

        'Start Background Wheel Behind the Item (animation) 
        'only if file exists and not preview mode is active
        If Not oItem.GetSmallImagePath() = "" And Not App.blnPreviewMode Then
            Load.Begin()
        Else
            ' When Load is not started, Completed never fires, so the wheel must be hidden here.
            path.Visibility = Windows.Visibility.Collapsed
        End If

        'Set Caption from current Item into label 
        labItemTitle.Text = oItem.Caption

        'assign Tag with the Item to the Holder-Rectangle
        lblItemHolder.Tag = oItem

        'assign Pic to Image-Rectangle
        Call SetPictureByItem(oItem, lblImage, labNoImage)

        'Assign Font Family to TextBlocks
#If SILVERLIGHT Then
        If oFontStream IsNot Nothing Then
            labItemTitle.FontSource = New System.Windows.Documents.FontSource(oFontStream)
        End If
#End If
        labItemTitle.FontFamily = New FontFamily(strFontFamily)

        'Assign Font Format to TextBlock
        SetFontFormat(labItemTitle, oMatrixTemplate.FontStyle)

        'Assign Font Size to TextBlocks
        labItemTitle.FontSize = oMatrixTemplate.FontSize

        'Assign Corner-Radius to -->Background-Rectangle
        'and   Image-Rectangle
        rcBackground.RadiusX = oMatrixTemplate.CornerRadius
        rcBackground.RadiusY = oMatrixTemplate.CornerRadius
        lblImage.RadiusX = oMatrixTemplate.CornerRadius
        lblImage.RadiusY = oMatrixTemplate.CornerRadius
        rcImgBackground.RadiusX = oMatrixTemplate.CornerRadius
        rcImgBackground.RadiusY = oMatrixTemplate.CornerRadius

        'Assign Colors
        Me.FindName("rcBackground").Fill.GradientStops.Item(0).color = ConvertHexColorToARGB(oMatrixTemplate.Color1, False)
        ' FindName returns Object, so these members are resolved only at run time. rcBackground's
        ' Fill must be a gradient brush with at least two stops, or this throws.
        Me.FindName("rcBackground").Fill.GradientStops.Item(1).color = ConvertHexColorToARGB(oMatrixTemplate.Color2, False)

        'Assign txt-color-normal
        labItemTitle.Foreground = New SolidColorBrush(ConvertHexColorToARGB(oMatrixTemplate.ForeColor, False))
    End Sub
    ''' <summary>
    ''' Start the FadeIn animation from Item if the dispacher is done and clean some objects
    ''' dispatcher is used for a delay time in starting to load Items
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FadeInElement()
        ItemFadeIn.Begin()
        ' Stopping the timer makes the fade-in run only once. Without the Stop, every further Tick
        ' would start ItemFadeIn again. After this line the field is Nothing.
        oFadinDispatcher.Stop()
        oFadinDispatcher = Nothing
    End Sub

    ''' <summary>
    ''' Load repeats 10 times, so the wheel is hidden after the tenth turn whether or not the
    ''' picture has appeared.
    ''' </summary>
    Private Sub Load_Completed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Load.Completed
        'Hide path-element after the animation is completed
        path.Visibility = Windows.Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' The hover colours are the template's "h" variants. MouseLeave must restore the same values
    ''' the constructor sets.
    ''' </summary>
    Private Sub lblItemHolder_MouseEnter(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles lblItemHolder.MouseEnter
        'Change Label background
        Me.FindName("rcBackground").Fill.GradientStops.Item(0).color = ConvertHexColorToARGB(oMatrixTemplate.Color1h, False)
        Me.FindName("rcBackground").Fill.GradientStops.Item(1).color = ConvertHexColorToARGB(oMatrixTemplate.Color2h, False)

        'Change label fore-color
        labItemTitle.Foreground = New SolidColorBrush(ConvertHexColorToARGB(oMatrixTemplate.ForeColorh, False))
    End Sub
    Private Sub lblItemHolder_MouseLeave(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles lblItemHolder.MouseLeave
        'Change Label background
        Me.FindName("rcBackground").Fill.GradientStops.Item(0).color = ConvertHexColorToARGB(oMatrixTemplate.Color1, False)
        Me.FindName("rcBackground").Fill.GradientStops.Item(1).color = ConvertHexColorToARGB(oMatrixTemplate.Color2, False)


        'Change label fore-color
        labItemTitle.Foreground = New SolidColorBrush(ConvertHexColorToARGB(oMatrixTemplate.ForeColor, False))
    End Sub

    ''' <summary>
    ''' The title sits over the holder, so its hover events are passed to the holder handlers to
    ''' keep both looking the same.
    ''' </summary>
    Private Sub labItemTitle_MouseEnter(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles labItemTitle.MouseEnter
        lblItemHolder_MouseEnter(sender, e)
    End Sub
    Private Sub labItemTitle_MouseLeave(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles labItemTitle.MouseLeave
        lblItemHolder_MouseLeave(sender, e)
    End Sub
End Class
