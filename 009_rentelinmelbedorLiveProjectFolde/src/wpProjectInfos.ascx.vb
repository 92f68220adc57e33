Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web
Imports C1.Web.UI.Controls.TabControl
Imports C1.Web.UI
Imports WebPortalGlobals
Imports C1.Web.UI.ImageManipulation

Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebpartCompactFramework
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebXml
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebXml.Projects
Partial Class wpProjectInfos
    Inherits UserControl
    Implements System.Web.UI.WebControls.WebParts.IWebPart

    Private _WpTitle As String = "Projekt"
    ''' <summary>
    ''' Holds whatever GetProjectSession returns when the control is constructed, which is before
    ''' Page_Load; Page_Load calls GetProjectSession again and does not read this field.
    ''' </summary>
    Private strProjectNumber As String = GetProjectSession()
    ''' <summary>
    ''' Set in Page_Load before either fill method runs; both fill methods dereference it without a
    ''' Nothing check, so they depend on that call order.
    ''' </summary>
    Private oProject As WebXml.Projects.Project = Nothing

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The order of steps matters: the project object must be loaded before the info table is
        ' built and before the RTF panel is filled from it.
        oProject = GetProjectFileObject(GetProjectSession())

        Call FillTableWithProjectInfos(tblProjectInfo)

        '26.02.08 auf objektmodell umgestellt
        Call FillTabControlWithRtfsInFrames(pnlRTF)

    End Sub

    ''' <summary>
    ''' Only the first ACL entry whose IdAddress matches the current user counts, because the loop
    ''' exits on that match. For example, if the entries are user A with View True and user B with
    ''' View False, user B gets False even if a later entry for B says True. If no entry matches, or
    ''' the project is Nothing, the result is False.
    ''' </summary>
    Private Function CheckCurrentUserACLAcces(ByVal Project As WebXml.Projects.Project) As Boolean
        Dim Access As Boolean = False
        Dim ACL As WebXml.ACL

        If Project Is Nothing Then Return False

        For Each ACL In Project.ACLs

            ' GetCurrentUserIdAddress is called again on each pass through the loop and is
            ' compared as a plain equality.
            If ACL.IdAddress = GetCurrentUserIdAddress() Then
                Access = ACL.View
                Exit For
            End If

        Next

        ' This has the same effect as returning Access directly.
        If Not Access Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Adds one label/value row per project field, in the order shown. The cell Text is written out
    ''' as markup, so every value is HTML-encoded here before it is passed on. Only the table's rows
    ''' and style are changed; the reference itself is not replaced.
    ''' </summary>
    Private Function FillTableWithProjectInfos(ByRef Table As Table) As Boolean
        Dim Title As String = "Mail:"
        Dim Caption As String = "Mail an Projektbearbeiter"
        Table.CellPadding = 4
        Table.CellSpacing = 2

        Table.Style("margin") = "10px"

        ' When the header date is newer than the last login, the first row holds the marker
        ' graphic and has an empty value cell.
        If IsChangedAfterLastLogin(oProject.LastUpdateDateHeader) Then
            Call Add2CellEntryInTable(GetNewGfxByNewEntry(oProject.LastUpdateDateHeader), "", Table)
        End If

        Call Add2CellEntryInTable("Projekt:", HttpUtility.HtmlEncode(oProject.Caption), Table)
        Call Add2CellEntryInTable("Kunde:", HttpUtility.HtmlEncode(oProject.Customer), Table)
        Call Add2CellEntryInTable("Beschreibung:", HttpUtility.HtmlEncode(oProject.Description), Table)
        ' The start and end values are joined with " - " first, and the combined string is then
        ' encoded once.
        Call Add2CellEntryInTable("Zeitraum:", HttpUtility.HtmlEncode(oProject.StartDate & " - " & oProject.EndDate), Table)
        Call Add2CellEntryInTable("Bearbeiter:", HttpUtility.HtmlEncode(oProject.Manager), Table)
        Call Add2CellEntryInTable("Nummer:", HttpUtility.HtmlEncode(oProject.Number), Table)

        Call Add2CellEntryInTable("Status:", HttpUtility.HtmlEncode(oProject.State), Table)
        Call Add2CellEntryInTable("Tel.:", HttpUtility.HtmlEncode(oProject.ManagerPhone), Table)

        ' The address is attribute-encoded because it sits inside the href quotes. The link text
        ' is a fixed caption, so it is inserted without encoding.
        Call Add2CellEntryInTable(Title, "<a href=""mailto:" & HttpUtility.HtmlAttributeEncode(oProject.ManagerEMail) & """>" & Caption & "</a>", Table)
        Return True
    End Function ' FillTableWithProjectInfos


    ''' <summary>
    ''' Applies the same first-match ACL rule, but against ACLsRTF. If no matching entry grants
    ''' View, pnlRTF is hidden and False is returned. The visibility is set on pnlRTF directly
    ''' rather than on the Panel argument; Page_Load passes pnlRTF, so both refer to the same
    ''' control.
    ''' </summary>
    Private Function FillTabControlWithRtfsInFrames(ByRef Panel As Panel) As Boolean

        Dim Access As Boolean = False

        ' The settings object supplies each expander's header caption, looked up by the name
        ' "ProjectRTF.CustomN".
        Dim LPFSetupWebXml As WebXml.Settings.Settings = GetLPFSettingsObject()

        For Each ACL As WebXml.ACL In oProject.ACLsRTF
            If ACL.IdAddress = GetCurrentUserIdAddress() Then
                Access = ACL.View
                Exit For
            End If
        Next

        If Not Access Then
            pnlRTF.Visible = False
            Return False
        Else
            pnlRTF.Visible = True
        End If

        ' Up to eight expanders are added in the order Custom1 to Custom8, and only for fields
        ' that are not Nothing. An empty string is not Nothing, so it still produces an expander.
        ' Every header uses the same RTF.LastUpdateDate for its new-entry marker.
        If (Not oProject.RTF Is Nothing) Then
            If (Not oProject.RTF.Custom1 Is Nothing) Then
                ' The header text is the configured caption, then a single space, then the marker
                ' output for the update date.
                Panel.Controls.Add(CreateExpander(GetWebPropertyValueByName("ProjectRTF.Custom1", LPFSetupWebXml) & " " & GetNewGfxByNewEntry(oProject.RTF.LastUpdateDate), CreateFrameWithContent("piRTF1", "100%", "150", oProject.RTF.Custom1)))
            End If
            If (Not oProject.RTF.Custom2 Is Nothing) Then
                Panel.Controls.Add(CreateExpander(GetWebPropertyValueByName("ProjectRTF.Custom2", LPFSetupWebXml) & " " & GetNewGfxByNewEntry(oProject.RTF.LastUpdateDate), CreateFrameWithContent("piRTF2", "100%", "150", oProject.RTF.Custom2)))
            End If
            If (Not oProject.RTF.Custom3 Is Nothing) Then
                Panel.Controls.Add(CreateExpander(GetWebPropertyValueByName("ProjectRTF.Custom3", LPFSetupWebXml) & " " & GetNewGfxByNewEntry(oProject.RTF.LastUpdateDate), CreateFrameWithContent("piRTF3", "100%", "150", oProject.RTF.Custom3)))
            End If
            If (Not oProject.RTF.Custom4 Is Nothing) Then
                Panel.Controls.Add(CreateExpander(GetWebPropertyValueByName("ProjectRTF.Custom4", LPFSetupWebXml) & " " & GetNewGfxByNewEntry(oProject.RTF.LastUpdateDate), CreateFrameWithContent("piRTF4", "100%", "150", oProject.RTF.Custom4)))
            End If
            If (Not oProject.RTF.Custom5 Is Nothing) Then
                Panel.Controls.Add(CreateExpander(GetWebPropertyValueByName("ProjectRTF.Custom5", LPFSetupWebXml) & " " & GetNewGfxByNewEntry(oProject.RTF.LastUpdateDate), CreateFrameWithContent("piRTF5", "100%", "150", oProject.RTF.Custom5)))
            End If
            If (Not oProject.RTF.Custom6 Is Nothing) Then
                Panel.Controls.Add(CreateExpander(GetWebPropertyValueByName("ProjectRTF.Custom6", LPFSetupWebXml) & " " & GetNewGfxByNewEntry(oProject.RTF.LastUpdateDate), CreateFrameWithContent("piRTF6", "100%", "150", oProject.RTF.Custom6)))
            End If
            If (Not oProject.RTF.Custom7 Is Nothing) Then
                Panel.Controls.Add(CreateExpander(GetWebPropertyValueByName("ProjectRTF.Custom7", LPFSetupWebXml) & " " & GetNewGfxByNewEntry(oProject.RTF.LastUpdateDate), CreateFrameWithContent("piRTF7", "100%", "150", oProject.RTF.Custom7)))
            End If
            If (Not oProject.RTF.Custom8 Is Nothing) Then
                Panel.Controls.Add(CreateExpander(GetWebPropertyValueByName("ProjectRTF.Custom8", LPFSetupWebXml) & " " & GetNewGfxByNewEntry(oProject.RTF.LastUpdateDate), CreateFrameWithContent("piRTF8", "100%", "150", oProject.RTF.Custom8)))
            End If
        End If

        Return True
    End Function ' FillTabControlWithRtfsInFrames

    ''' <summary>
    ''' Builds a collapsed expander at full width, with a 20px header and a 150 total height; the
    ''' caller-built literal becomes its only content.
    ''' </summary>
    Private Function CreateExpander(ByVal TabText As String, ByVal Content As LiteralControl) As C1.Web.UI.Controls.C1Expander.C1Expander
        Dim C1Expander As C1.Web.UI.Controls.C1Expander.C1Expander = New C1.Web.UI.Controls.C1Expander.C1Expander
        C1Expander.Width = New Unit(100, UnitType.Percentage)
        ' Concatenating with empty strings leaves TabText unchanged, and it is added as raw
        ' markup.
        C1Expander.HeaderPanel.Controls.Add(New LiteralControl("" & TabText & ""))
        C1Expander.HeaderPanel.Height = New Unit(20, UnitType.Pixel)

        ' The integer is converted implicitly to a Unit, which means 150 pixels.
        C1Expander.Height = 150

        C1Expander.ContentPanel.Controls.Add(Content)

        C1Expander.Expanded = False
        Return C1Expander

    End Function ' CreateExpander


    ''' <summary>
    ''' Wraps the content in a div with 5px padding. The content is inserted as it is, so the RTF
    ''' field text is rendered as markup.
    ''' </summary>
    Private Function CreateFrameWithContent(ByVal FrameName As String, ByVal Width As String, _
                                            ByVal Height As String, ByVal Content As String) As LiteralControl
        Dim loViewerLiteral As New LiteralControl

        loViewerLiteral.Text = "<div style=""padding: 5px;"">" & Content & "</div>"

        Return loViewerLiteral
    End Function

    ' Hinzufügen von 2 Zellen in einer Table-Row
    Private Function Add2CellEntryInTable(ByVal Title As String, ByVal Caption As String, ByRef Table As Table) As Boolean

        ' Each row has a 100px bold title cell and a value cell styled with
        ' WPProjectInfoDataValue. Both cell Texts are rendered as markup, so callers must encode
        ' plain values themselves.
        Dim objRow As New TableRow
        Dim objCell As TableCell

        objCell = New TableCell
        objCell.Width = New Unit(100, UnitType.Pixel)
        objCell.Text = "<b>" & Title & "</b>"
        objRow.Cells.Add(objCell)

        objCell = New TableCell
        objCell.CssClass = "WPProjectInfoDataValue"
        objCell.Text = Caption
        objRow.Cells.Add(objCell)

        Table.Rows.Add(objRow)

    End Function ' Add2CellEntryInTable

#Region "IWebPart-Implemention"
    ' ================================================================================
    ' IWebPart-Implementation
    ' ================================================================================

    Public Property CatalogIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.CatalogIconImageUrl
        Get
            ' Returns Nothing, and the setter discards any value it is given; the same pattern
            ' holds for Description, TitleIconImageUrl and TitleUrl.
            Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property Description() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Description
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    ''' <summary>
    ''' The subtitle is always Nothing, because the property has no setter.
    ''' </summary>
    Public ReadOnly Property Subtitle() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Subtitle
        Get
            Return Nothing
        End Get

    End Property

    Public Property Title() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Title
        Get
            ' Title is the only IWebPart property that keeps a value; it starts as _WpTitle's
            ' initial text and is replaced by the setter.
            Return _WpTitle
        End Get
        Set(ByVal value As String)
            _WpTitle = value
        End Set
    End Property

    Public Property TitleIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleIconImageUrl
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property TitleUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleUrl
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property

#End Region ' Webpart-Implementation

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender

    End Sub

End Class
