' Picks an advertising campaign on a background thread and builds a form that shows the campaign's
' downloaded image with clickable rectangles on it. CheckAndInitializeAdvertisingWindowAsync
' fetches each listed campaign script and filters it against Context.Config. Each script that
' passes becomes a new form stored in Context.AdvertisingWindow. Once the form is shown, a
' countdown keeps the close button locked. Closing the form records the campaign id and the
' current date, which the filters read on the next check. The mouse handlers share HoverLinkArea:
' MouseMove sets it and MouseDown opens its link.
Imports System.Xml.Linq
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Common.Network
Imports System.Threading

Namespace Gui_FP.Gui.FPWindows
Partial Public Class Advertising

#Region "Class LinkArea"
    Private Class LinkArea
        Public Sub New(ByVal Area As Rectangle, ByVal Link As String, Optional ByVal ToolTip As String = "")
            Me.ToolTip = ""
            Me.Area = Area
            Me.Link = Link
            Me.ToolTip = ToolTip
        End Sub
        Public Property Area As Rectangle
        Public Property Link As String
        Public Property ToolTip As String
    End Class
#End Region

    Public Shared RunningThread As Thread
    ''' <summary>
    ''' Checks if the Advertising window should be displayed and initializes it.
    ''' </summary>
    Public Shared Sub CheckAndInitializeAdvertisingWindowAsync(ByVal AdvertisingData As IEnumerable(Of XElement))
        ' If an earlier check is still running, it is aborted, so only one thread works through
        ' the list.
        If RunningThread IsNot Nothing AndAlso RunningThread.IsAlive Then RunningThread.Abort()
        RunningThread = New Thread(
            Sub()
                ' The loop never stops early, so every passing campaign replaces
                ' Context.AdvertisingWindow and the last one in list order wins.
                For Each ac In AdvertisingData
                    ' Any failure in one entry, such as a download, a parse or an id that is not
                    ' an integer, skips only that entry.
                    Try
                        If Not Context.Config.ShownCampaign.Contains(CInt(ac.@id)) Then
                            Dim cs = XElement.Parse([Global].GetWebContent("http://campaigns.example/" & ac.@path))
                            ' The downloaded script must carry the same id as its list entry.
                            If cs.@id = ac.@id Then
                                ' span_to_last_campaign is the minimum number of whole days since
                                ' the last close. With a span of 7, a close 10 days ago passes and
                                ' a close 3 days ago does not.
                                If cs.@span_to_last_campaign <= DateTime.Now.Subtract(Context.Config.DateOfLastCampaign).Days Then
                                    ' The campaign is skipped if any source listed under the first
                                    ' exclude_download_source matches the configured download
                                    ' source.
                                    If Not ((Not cs.<exclude_download_source>.Count = 0) AndAlso _
                                                (Aggregate n In cs.<exclude_download_source>(0).<source> Into Any(n.Value = CInt(Context.Config.UpdateSettings.DownloadSource)))) Then
                                        ' The campaign is skipped if any listed version equals the
                                        ' running program version.
                                        If Not ((Not cs.<exclude_versions>.Count = 0) AndAlso _
                                                (Aggregate n In cs.<exclude_versions>(0).<version> Into Any(n.Value = Context.Programmversion))) Then
                                            ' Without this element the check passes. With it,
                                            ' every listed campaign id must already have been
                                            ' shown.
                                            If (cs.<display_when_all_displayed>.Count = 0) OrElse (Aggregate n In cs.<display_when_all_displayed>(0).<campaignid> Into All(Context.Config.ShownCampaign.Contains(CInt(n.Value)))) Then
                                                ' The campaign is skipped if any listed campaign id
                                                ' has already been shown.
                                                If Not ((Not cs.<display_when_not_displayed>.Count = 0) AndAlso (Aggregate n In cs.<display_when_not_displayed>(0).<campaignid> Into Any(Context.Config.ShownCampaign.Contains(CInt(n.Value))))) Then
                                                    Context.AdvertisingWindow = New Advertising(cs)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End Sub)
        ThreadLauncher.StartThread(RunningThread)
    End Sub

    ''' <summary>
    ''' The constructor is private, so instances come only from the campaign check above.
    ''' </summary>
    Private Sub New(ByVal CampaignScript As XElement)
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        For Each element In CampaignScript.<linkarea>
            Dim r As New Rectangle(element.@left, element.@top, element.@width, element.@height)
            ' The tooltip text turns each "/n" into a line break. A missing tooltip attribute
            ' becomes an empty string.
            LinkAreas.Add(New LinkArea(r, element.@target, If(element.Attributes("tooltip").Count > 0, element.@tooltip.Replace("/n", vbNewLine), "")))
        Next
        PB_Advertising.Image = [Global].GetWebImage("http://campaigns.example/" & CampaignScript.@img)
        _CampaignID = CampaignScript.@id
    End Sub

    Private Sub Advertising_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        EnableButtonDelayed()
        PB_Advertising.Focus()
    End Sub

    Private ReadOnly _CampaignID As Integer
    Public ReadOnly Property CampaignID As Integer
        Get
            Return _CampaignID
        End Get
    End Property

    ''' <summary>
    ''' Counts down from 5 to 1, updating the caption once a second on the UI thread, and then
    ''' enables the button. Copying i into _i gives each queued lambda its own value. If the thread
    ''' cannot start, the button is enabled at once.
    ''' </summary>
    Private Sub EnableButtonDelayed()
        Dim ButtonThread = New Thread(Sub()
                                          For i = 5 To 1 Step -1
                                              Dim _i = i
                                              B_Close.BeginInvokeOnOwningThread(Sub() B_Close.Text = String.Format("Schließen ({0})", _i))
                                              Thread.Sleep(1000)
                                          Next
                                          B_Close.BeginInvokeOnOwningThread(Sub() EnableCloseButton())
                                      End Sub)
        If Not ThreadLauncher.StartThread(ButtonThread) Then EnableCloseButton()
    End Sub

    Private Sub EnableCloseButton()
        B_Close.Text = "Schließen"
        B_Close.Enabled = True
    End Sub

    Private Sub B_Close_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles B_Close.Click
        ' The id is stored only once. The date stamp feeds the day-span check.
        If Not Context.Config.ShownCampaign.Contains(CampaignID) Then Context.Config.ShownCampaign.Add(CampaignID)
        Context.Config.DateOfLastCampaign = Date.Now
        Dispose()
    End Sub

    Private ReadOnly Property LinkAreas As List(Of LinkArea) = New List(Of LinkArea)

    ''' <summary>
    ''' When areas overlap, the first one in list order wins.
    ''' </summary>
    Private Function GetLinkArea(ByVal MousePos As Point) As LinkArea
        For Each l In LinkAreas
            If l.Area.Contains(MousePos) Then Return l
        Next
        Return Nothing
    End Function
    Private HoverLinkArea As LinkArea = Nothing
    Private Sub PB_Advertising_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Advertising.MouseMove
        Dim l = GetLinkArea(e.Location)
        If l IsNot Nothing Then
            ' The tooltip appears only on entering a different area with non-empty text, so moving
            ' inside one area does not show it again.
            If Not l Is HoverLinkArea AndAlso l.ToolTip <> "" Then TT_LinkInfo.Show(l.ToolTip, PB_Advertising, New Point(e.X + 10, e.Y))
            PB_Advertising.Cursor = Cursors.Hand
        Else
            PB_Advertising.Cursor = Cursors.Default
            ' The tooltip is hidden only when the pointer has just left an area.
            If HoverLinkArea IsNot Nothing Then TT_LinkInfo.Hide(PB_Advertising)
        End If
        HoverLinkArea = l
    End Sub

    Private Sub PB_Advertising_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Advertising.MouseDown
        Try
            ' The click uses the area recorded by the last mouse move, not the click position.
            If HoverLinkArea IsNot Nothing Then
                [Global].OpenUrl(New Uri("http://campaigns.example/" & HoverLinkArea.Link).ToString)
            End If
        Catch ex As Exception
        End Try
        PB_Advertising.Focus()
    End Sub
End Class
End Namespace
