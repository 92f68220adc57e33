' Stands in for office.dll's command bars (Microsoft.Office.Core: CommandBars, CommandBar,
' CommandBarControls, CommandBarButton with its Click event, CommandBarPopup), which no package
' serves: the toolbar objects an add-in builds in its host, kept as plain objects that the host
' (stubs/OfficeHost) shows and whose buttons it clicks through Execute.
Imports System.Collections.Generic

Namespace Microsoft.Office.Core

    Public Enum MsoControlType
        msoControlButton = 1
        msoControlPopup = 10
    End Enum

    Public Enum MsoButtonStyle
        msoButtonAutomatic = 0
        msoButtonIcon = 1
        msoButtonCaption = 2
        msoButtonIconAndCaption = 3
    End Enum

    Public Enum MsoBarPosition
        msoBarLeft = 0
        msoBarTop = 1
        msoBarRight = 2
        msoBarBottom = 3
        msoBarFloating = 4
    End Enum

    ''' <summary>The host's toolbars.</summary>
    Public Class CommandBars
        Implements IEnumerable(Of CommandBar)

        Private ReadOnly bars As New List(Of CommandBar)

        ''' <summary>The host's own: a toolbar or one of its controls was added or deleted.</summary>
        Public Event Changed As EventHandler

        Friend Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' MenuBar and Temporary are ignored, and a name already in use adds a second bar here,
        ''' unlike Office, which raises an error for a duplicate name.
        ''' </summary>
        Public Function Add(Optional ByVal Name As Object = Nothing, Optional ByVal Position As Object = Nothing, Optional ByVal MenuBar As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBar
            Dim bar As New CommandBar(Me, CStr(Name), If(Position Is Nothing, MsoBarPosition.msoBarFloating, CType(Position, MsoBarPosition)))
            bars.Add(bar)
            OnChanged()
            Return bar
        End Function

        ''' <summary>A toolbar by its position (1-based) or name; an unknown one throws, as in Office.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBar
            Get
                If TypeOf Index Is String Then
                    For Each bar As CommandBar In bars
                        If String.Equals(bar.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return bar
                    Next
                    Throw New ArgumentException("No toolbar " & CStr(Index))
                End If
                Return bars(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return bars.Count
            End Get
        End Property

        Friend Sub Remove(ByVal bar As CommandBar)
            bars.Remove(bar)
            OnChanged()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of CommandBar) Implements IEnumerable(Of CommandBar).GetEnumerator
            Return bars.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return bars.GetEnumerator()
        End Function
    End Class

    Public Class CommandBar
        Private ReadOnly owner As CommandBars
        Public ReadOnly Property Name As String
        Public Property Position As MsoBarPosition
        Public Property Visible As Boolean
        Public Property Enabled As Boolean = True
        Public ReadOnly Property Controls As CommandBarControls

        Friend Sub New(ByVal owner As CommandBars, ByVal name As String, ByVal position As MsoBarPosition)
            Me.owner = owner
            Me.Controls = New CommandBarControls(Nothing) With {.Bars = owner}
            Me.Name = name
            Me.Position = position
        End Sub

        Public Sub Delete()
            owner.Remove(Me)
        End Sub
    End Class

    ''' <summary>The controls of a toolbar or a popup menu.</summary>
    Public Class CommandBarControls
        Implements IEnumerable(Of CommandBarControl)

        Private ReadOnly items As New List(Of CommandBarControl)
        Private ReadOnly parentControl As CommandBarControl
        Friend Bars As CommandBars

        Friend Sub New(ByVal parentControl As CommandBarControl)
            Me.parentControl = parentControl
        End Sub

        Public Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBarControl
            Dim ctl As CommandBarControl
            ' Every type other than msoControlPopup gives a plain button, and Id and Parameter are
            ' ignored, unlike Office, which makes edit boxes, combo boxes and built-in controls
            ' from them.
            If Type IsNot Nothing AndAlso CType(Type, MsoControlType) = MsoControlType.msoControlPopup Then
                ctl = New CommandBarPopup()
            Else
                ctl = New CommandBarButton()
            End If
            ctl.Parent = parentControl
            ctl.Owner = Me
            If TypeOf ctl Is CommandBarPopup Then CType(ctl, CommandBarPopup).Controls.Bars = Bars
            If Before Is Nothing Then items.Add(ctl) Else items.Insert(CInt(Before) - 1, ctl)
            Bars.OnChanged()
            Return ctl
        End Function

        ''' <summary>A control by its position (1-based) or caption; an unknown one throws, as in Office.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBarControl
            Get
                If TypeOf Index Is String Then
                    For Each ctl As CommandBarControl In items
                        If String.Equals(ctl.Caption, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return ctl
                    Next
                    Throw New ArgumentException("No control " & CStr(Index))
                End If
                Return items(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return items.Count
            End Get
        End Property

        Friend Sub Remove(ByVal ctl As CommandBarControl)
            items.Remove(ctl)
            Bars.OnChanged()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of CommandBarControl) Implements IEnumerable(Of CommandBarControl).GetEnumerator
            Return items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    Public MustInherit Class CommandBarControl
        Public Property Caption As String = ""
        Public Property Tag As String = ""
        Public Property TooltipText As String = ""
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property BeginGroup As Boolean
        Public Property Parent As CommandBarControl
        Friend Owner As CommandBarControls

        Public Sub Delete()
            Owner.Remove(Me)
        End Sub

        ''' <summary>Runs the control as a click of the user does.</summary>
        Public MustOverride Sub Execute()
    End Class

    Public Delegate Sub _CommandBarButtonEvents_ClickEventHandler(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

    Public Class CommandBarButton
        Inherits CommandBarControl

        Public Event Click As _CommandBarButtonEvents_ClickEventHandler

        Public Property Style As MsoButtonStyle
        Public Property FaceId As Integer
        Public Property Picture As stdole.IPictureDisp
        Public Property Mask As stdole.IPictureDisp

        ''' <summary>Sets the face from the picture on the clipboard.</summary>
        Public Sub PasteFace()
            ' Here the clipboard picture is only checked for and never becomes the face, unlike
            ' Office, which pastes it onto the button.
            Dim img As Object = System.Windows.Forms.Clipboard.GetImage()
            If img Is Nothing Then Throw New InvalidOperationException("No picture on the clipboard")
        End Sub

        Public Overrides Sub Execute()
            If Not Enabled Then Exit Sub
            Dim blnCancel As Boolean = False
            RaiseEvent Click(Me, blnCancel)
        End Sub
    End Class

    Public Class CommandBarPopup
        Inherits CommandBarControl

        Public ReadOnly Property Controls As CommandBarControls

        Public Sub New()
            Controls = New CommandBarControls(Me)
        End Sub

        Public Overrides Sub Execute()
        End Sub
    End Class

End Namespace
