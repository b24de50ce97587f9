' Keeps the thumbnail of one form file current in the shared Context.Thumbnails store by working
' in the background. The constructor and UpdateFilePreviewInNewThread both queue a work item on
' one shared STA thread pool. Each item waits on the shared EnableUpdateFilePreview gate, rebuilds
' the thumbnail, marks it up to date, and raises ThumbnailChanged only when the store reports a
' change.
Imports System.Threading
Imports Amib.Threading

Public Class FilePreview
    Private ReadOnly _path As String


    ''' <summary>
    ''' Shared by every instance and created unset, so queued work items wait here until some caller
    ''' sets it; resetting it holds back items that have not yet passed the wait.
    ''' </summary>
    Public Shared ReadOnly EnableUpdateFilePreview As New ManualResetEvent(False)
    Private Shared ReadOnly smartThreadPool As New SmartThreadPool(New STPStartInfo() With {.ApartmentState = ApartmentState.STA})

    Public ReadOnly Property Path As String
        Get
            Return _path
        End Get
    End Property

    Public ReadOnly Property FormularName As String
        Get
            Try
                Return IO.Path.GetFileNameWithoutExtension(Path)
            Catch ex As Exception
                Return ""
            End Try
        End Get
    End Property

    Private _ThumbnailUpToDate As Boolean = False
    Public Sub New(path As String)
        If path Is Nothing Then
            Throw New ArgumentNullException(NameOf(path))
        End If
        _path = path
        LoadFilePreviewInNewThread()
    End Sub

    Public Sub UpdateFilePreviewInNewThread()
        ' The flag is cleared and the stored image removed before queuing, so ThumbnailUpToDate
        ' reads False and Thumbnail no longer returns the old entry until the new work item
        ' finishes.
        _ThumbnailUpToDate = False
        Context.Thumbnails.RemoveItem(Path)
        LoadFilePreviewInNewThread()
    End Sub

    Private Sub LoadFilePreviewInNewThread()
        smartThreadPool.QueueWorkItem(
            Sub()
                'Flag gesetzt -> Update erlauben
                EnableUpdateFilePreview.WaitOne()
                Dim hasChanged = Context.Thumbnails.CreateOrUpdateFileThumbnail(Path)
                _ThumbnailUpToDate = True
                'Event auslösen
                If hasChanged Then
                    ' Raised on the pool thread, so handlers that touch WinForms controls have to
                    ' marshal to the UI thread themselves.
                    OnThumbnailChanged()
                End If
            End Sub
            )
    End Sub

    Public ReadOnly Property Thumbnail As Image
        Get
            Return Context.Thumbnails.GetThumbnail(Path)
        End Get
    End Property

    Public ReadOnly Property ThumbnailUpToDate() As Boolean
        Get
            Return _ThumbnailUpToDate
        End Get
    End Property

    Public Event ThumbnailChanged As EventHandler(Of EventArgs)
    Protected Sub OnThumbnailChanged()
        RaiseEvent ThumbnailChanged(Me, New EventArgs)
    End Sub

    Public Overrides Function ToString() As String
        Return FormularName
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If TypeOf obj Is FilePreview Then
            If CType(obj, FilePreview).Path = Path Then
                Return True
            End If
        End If
        Return False
    End Function
End Class
