Imports System.Threading

Namespace Gui_FP.Gui.FPWindows
   ''' <summary>
   ''' Small "bitte warten" window for long operations that run on the UI thread (loading a form)
   ''' or are waited for there. ShowDialogAsync shows it after a delay, centred on the given
   ''' bounds, on a thread of its own, so it keeps painting while the UI thread is busy. With a
   ''' cancel action it has an "Abbrechen" button. ProcessStatus, Visible and CloseDialog may be
   ''' used from any thread.
   ''' </summary>
   Public Class ProcessWindow
      Inherits Form

      Private ReadOnly L_Status As New Label
      Private ReadOnly B_Cancel As New Button
      Private ReadOnly PB_Progress As New ProgressBar
      Private ReadOnly stateLock As New Object
      Private windowThread As Thread
      Private closeRequested As Boolean
      Private _processStatus As String = ""
      Private _visible As Boolean = True

      Public Sub New()
         FormBorderStyle = FormBorderStyle.FixedDialog
         ControlBox = False
         ShowInTaskbar = False
         StartPosition = FormStartPosition.Manual
         TopMost = True
         ClientSize = New Size(320, 90)
         Text = Context.ProgrammName

         L_Status.SetBounds(12, 10, 296, 20)
         PB_Progress.SetBounds(12, 34, 296, 16)
         PB_Progress.Style = ProgressBarStyle.Marquee
         B_Cancel.SetBounds(233, 58, 75, 24)
         B_Cancel.Text = "Abbrechen"
         B_Cancel.Visible = False
         Controls.AddRange({L_Status, PB_Progress, B_Cancel})
      End Sub

      Public Property ProcessStatus As String
         Get
            Return _processStatus
         End Get
         Set(value As String)
            _processStatus = value
            InvokeIfShown(Sub() L_Status.Text = value)
         End Set
      End Property

      ''' <summary> Hides or shows the window again without closing it (e.g. while a message box is open). </summary>
      Public Shadows Property Visible As Boolean
         Get
            Return _visible
         End Get
         Set(value As Boolean)
            _visible = value
            InvokeIfShown(Sub() MyBase.Visible = value)
         End Set
      End Property

      ''' <summary>
      ''' Shows the window after delayMs milliseconds unless it is closed before. cancelAction
      ''' (may be Nothing) runs when the user clicks "Abbrechen".
      ''' </summary>
      Public Sub ShowDialogAsync(delayMs As Integer, ownerBounds As Rectangle, cancelAction As Action)
         SyncLock stateLock
            If windowThread IsNot Nothing OrElse closeRequested Then Return
            windowThread = New Thread(Sub() RunWindow(delayMs, ownerBounds, cancelAction)) With {.IsBackground = True, .Name = "ProcessWindow"}
         End SyncLock
         windowThread.SetApartmentState(ApartmentState.STA)
         windowThread.Start()
      End Sub

      Private Sub RunWindow(delayMs As Integer, ownerBounds As Rectangle, cancelAction As Action)
         SyncLock stateLock
            If Not closeRequested Then Monitor.Wait(stateLock, Math.Max(0, delayMs))
            If closeRequested Then Return
         End SyncLock

         L_Status.Text = _processStatus
         If cancelAction IsNot Nothing Then
            B_Cancel.Visible = True
            AddHandler B_Cancel.Click, Sub()
                                          B_Cancel.Enabled = False
                                          cancelAction()
                                       End Sub
         End If
         Location = New Point(ownerBounds.X + (ownerBounds.Width - Width) \ 2, ownerBounds.Y + (ownerBounds.Height - Height) \ 2)
         AddHandler Shown, Sub()
                              If closeRequested Then Close() Else MyBase.Visible = _visible
                           End Sub
         Try
            Application.Run(Me)
         Catch ex As ObjectDisposedException
            ' Während des Anzeigens geschlossen
         End Try
      End Sub

      Private Sub InvokeIfShown(action As Action)
         Try
            If IsHandleCreated AndAlso Not IsDisposed Then BeginInvoke(action)
         Catch ex As InvalidOperationException
         End Try
      End Sub

      ''' <summary> Closes the window, or keeps it from being shown if the delay has not passed yet. </summary>
      Public Sub CloseDialog()
         SyncLock stateLock
            closeRequested = True
            Monitor.PulseAll(stateLock)
         End SyncLock
         InvokeIfShown(Sub() Close())
      End Sub
   End Class
End Namespace
