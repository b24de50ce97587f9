' Keeps a short in-memory trail of DataConnect actions as readable strings, exposed through
' PerformedDataConnectActions so error handlers can attach it to logged exceptions. LogAction
' first notes whether the form project or its DataConnect object differs from the previous call,
' by comparing GetHashCode results kept in two fields. It then appends one status line with the
' selected record index, the combo box index, the record count and the caller's action name. Any
' exception while building that line is caught and turned into an error entry with null-reference
' codes. After every call the queue is trimmed to its newest 50 entries.
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.Gui_FP.Gui.FPWindows.MainForm

Namespace Gui_FP.GuiLogic
    Public Class DataConnectLoggerImpl
        Implements IDataConnectActionLogger

        ''' <summary>
        ''' Value stored in place of a hash code when the object is Nothing; the null-code functions
        ''' also return it when none of the references they check is Nothing.
        ''' </summary>
        Private Const NullObject As Integer = -1
        ''' <summary>
        ''' Seeded with one explanatory entry, so a new logger is never empty; this entry is
        ''' dequeued once later calls push the count past 50.
        ''' </summary>
        Private ReadOnly dataConenctLogger As New Queue(Of String)({"InitalEintrag zum DataConnect-Log" &
                                                        " Stacktrace: Es ist nicht ungewöhnlich, dass der erste ""richtige"" (d.h. auf diesen Eintrag folgende) Eintrag nicht geloggt werden kann, da" &
                                                        " das Formular hier gerade geladen wird und noch nicht greifbar ist. Der letzte Eintrag steht unten."})
        ''' <summary>
        ''' Hash code of the form project seen on the previous LogAction call, or NullObject before
        ''' the first call and after a Nothing form.
        ''' </summary>
        Private currentFormularProjectHC As Integer = NullObject
        ''' <summary>
        ''' Hash code of the DataConnect seen on the previous call; NullObject when the form or its
        ''' DataConnect was Nothing.
        ''' </summary>
        Private currenctLoggedConnectionHC As Integer = NullObject

#Region "Interface members"


        Public ReadOnly Property PerformedDataConnectActions As IEnumerable(Of String) Implements IDataConnectActionLogger.PerformedDataConnectActions
            Get
                ' Returns the queue itself rather than a copy; enumeration yields the oldest entry
                ' first.
                Return dataConenctLogger
            End Get
        End Property


        Public Sub LogAction(targetFormular As FormularProject, actionName As String) Implements IDataConnectActionLogger.LogAction
            Try
                ' Both change checks run before the status line, so a switch to a Nothing form is
                ' recorded before the dereference below throws into the Catch.
                Me.LogIfFormularChanged(targetFormular)
                Me.LogIfConnectionChanged(targetFormular)
                Me.dataConenctLogger.Enqueue($"SelDatensatzIndex: {targetFormular.DataConnect.Datensätze.SelectedDatensatzIndex}, SelDatensatzCombo: {Context.MainForm.ECB_Datensatz.SelectedIndex}, DatensatzCount: {targetFormular.DataConnect.Datensätze.Count}, CallingFunc: {actionName}")
            Catch ex As Exception
                ' Codes: 0 for Nothing, 1 or 2 for a Nothing member further down, NullObject when
                ' nothing checked is Nothing; e.g. a form whose DataConnect is Nothing gives 1.
                Dim targetFormNullCode As Integer = GetNullReferenceCode(targetFormular)
                Dim mainFormNullCode As Integer = GetNullReferenceCode(Context.MainForm)
                Me.dataConenctLogger.Enqueue($"FEHLER beim Loggen! ({ex.Message}) {targetFormNullCode},{mainFormNullCode}, Environment.Stacktrace: {Environment.StackTrace}")
            Finally
                ' Drops the oldest entries until the queue holds at most 50, since a call
                ' can add up to three entries.
                While Me.dataConenctLogger.Count > 50
                    Me.dataConenctLogger.Dequeue()
                End While
            End Try
        End Sub

#End Region

#Region "private impl"


        Private Sub LogIfFormularChanged(targetFormular As FormularProject)
            Dim newFormularHC As Integer = GetHashCodeForObject(targetFormular)
            If currentFormularProjectHC <> newFormularHC Then
                Me.dataConenctLogger.Enqueue("ChangeFormular" & If(newFormularHC <> NullObject, "", " (to Null)"))
                currentFormularProjectHC = newFormularHC
            End If
        End Sub

        ''' <summary>
        ''' A Nothing form and a Nothing DataConnect both map to NullObject, so a switch between
        ''' those two states adds no entry.
        ''' </summary>
        Private Sub LogIfConnectionChanged(targetFormular As FormularProject)
            Dim newConnectionHC As Integer = If(targetFormular Is Nothing, NullObject, GetHashCodeForObject(targetFormular.DataConnect))
            If currenctLoggedConnectionHC <> newConnectionHC Then
                Me.dataConenctLogger.Enqueue("ChangeConnection" & If(newConnectionHC <> NullObject, "", " (to Null)"))
                currenctLoggedConnectionHC = newConnectionHC
            End If
        End Sub

        Private Shared Function GetNullReferenceCode(targetFormular As FormularProject) As Integer
            If targetFormular Is Nothing Then
                Return 0
            ElseIf targetFormular.DataConnect Is Nothing Then
                Return 1
            ElseIf targetFormular.DataConnect.Datensätze Is Nothing Then
                Return 2
            End If
            Return NullObject
        End Function

        Private Shared Function GetNullReferenceCode(targetMainForm As MainWorkspaceForm) As Integer
            If targetMainForm Is Nothing Then
                Return 0
            ElseIf targetMainForm.ECB_Datensatz Is Nothing Then
                Return 1
            End If
            Return NullObject
        End Function

        Private Shared Function GetHashCodeForObject(obj As Object) As Integer
            Return If(obj Is Nothing, NullObject, obj.GetHashCode)
        End Function

#End Region

    End Class
End Namespace
