' Runs a scan through the available scan interfaces and turns failures into dialogs, retries and a
' switch to another interface. ScanImageWithErrorHandling calls ScanImage in a loop. Each
' ScanException is optionally logged and then handled by its category, which decides whether to
' stop, retry the same interface or move to the next entry of AvailableScanInterfaces.
' FromInterfaceCode maps a stored code back to an entry of that same list.
Namespace App.Common.Scan
    Public Class ScanFacade

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Returns the scan result, or Nothing on abort or final failure. scanWith is overwritten
        ''' only on success, with the interface that actually worked, which after a fallback differs
        ''' from the one passed in.
        ''' </summary>
        Public Shared Function ScanImageWithErrorHandling(ByRef scanWith As IScanInterface) As String
            If scanWith Is Nothing Then
                Throw New ArgumentNullException("scanWith")
            End If
            Dim currentInterface As IScanInterface = scanWith
            Dim retry As Boolean = False
            Dim tries As Integer = 0

            Do
                ' tries counts attempts across both interfaces, so a switch at tries 2 leaves one
                ' last attempt, on the fallback, at tries 3.
                tries += 1
                retry = False
                ' Picks the entry after the current one and wraps to the first. With WIA, TWAIN a
                ' current WIA gives TWAIN, while for TWAIN Skip(1) leaves nothing and
                ' DefaultIfEmpty gives WIA. The match compares references, so it relies on the
                ' interfaces being shared instances, and an interface not in the list also yields
                ' the first entry.
                Dim fallBack As IScanInterface = AvailableScanInterfaces.SkipWhile(Function(elem) elem IsNot currentInterface).Skip(1).DefaultIfEmpty(AvailableScanInterfaces.First()).First

                Try
                    Dim result = currentInterface.ScanImage

                    scanWith = currentInterface
                    Return result

                Catch ex As ScanException
                    ' The error is logged before its category is handled, so it is reported even
                    ' if a later retry succeeds.
                    If ex.ShouldLog Then FormPrinter.App.Core.Diag.ErrorReport.ReportError(FormPrinter.App.Core.Diag.ErrorReport.ErrorIDs.ScanError, ex, Environment.StackTrace)
                    Select Case ex.Category

                        Case ScanExceptionCategory.Abort
                            Return Nothing

                        Case ScanExceptionCategory.FormPrinterComponentMissing
                            ' Yes opens the download page but leaves retry False, so both answers
                            ' end the loop with Nothing.
                            If MsgBox("Es konnte nicht gescannt werden, da eine wichtige Hilfskomponente des FormPrinters fehlt oder beschädigt ist." & vbNewLine & vbNewLine &
                                      "Installieren Sie den FormPrinter neu, um den Fehler zu beheben oder wenden Sie sich ggf. an den Support." & vbNewLine & vbNewLine &
                                      "Möchten Sie den FormPrinter jetzt neu herunterladen?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, Context.MsgBoxÜberschrift) = MsgBoxResult.Yes Then
                                Gui_FP.Gui.Dialogs.Dialogs.OpenUrl(App.Core.Configuration.Weblinks.UrlDownloadSetups)
                            Else
                                Return Nothing
                            End If
                        Case ScanExceptionCategory.FixableError
                            ' Without a message to show, only an OK box appears and retry stays
                            ' False, so the method returns Nothing.
                            If String.IsNullOrEmpty(ex.Message) Or Not ex.ShouldNoticeUser Then
                                MsgBox("Der Scannenvorgang konnte nicht erfolgreich ausgeführt werden.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Context.MsgBoxÜberschrift)
                            Else
                                ' YesNo (4) plus OkCancel (1) is 5, the value of RetryCancel, so
                                ' the box offers Retry and Cancel and only Retry loops again.
                                If (MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.OkCancel, Context.MsgBoxÜberschrift) = MsgBoxResult.Retry) Then
                                    retry = True
                                Else
                                    Return Nothing
                                End If
                            End If
                        Case ScanExceptionCategory.OtherError
                            ' The first failure retries the same interface, silently when the user
                            ' is not to be told. The second switches to the fallback, and the
                            ' third gives up. A first failure with an empty message matches no
                            ' branch and ends with Nothing and no dialog.
                            If (tries = 1 And Not String.IsNullOrEmpty(ex.Message)) Then
                                If ex.ShouldNoticeUser AndAlso MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.OkCancel, Context.MsgBoxÜberschrift) = MsgBoxResult.Retry Then
                                    retry = True
                                ElseIf Not ex.ShouldNoticeUser Then
                                    retry = True
                                End If
                            ElseIf tries = 2 Then
                                currentInterface = fallBack
                                retry = True
                            ElseIf tries >= 3 Then
                                MsgBox("Der Scanvorgang ist fehlgeschlagen.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Context.MsgBoxÜberschrift)
                                Return Nothing
                            End If

                        Case ScanExceptionCategory.NoScanner
                            ' Follows the same three steps, but the first failure always asks the
                            ' user to check the scanner before retrying.
                            If tries = 1 Then
                                MsgBox("Es konnte kein Scanner gefunden werden. Bitte stellen Sie sicher, dass der Scanner angeschlossen und eingeschaltet ist.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift & " - kein Scanner gefunden")
                                retry = True
                            ElseIf tries = 2 Then
                                currentInterface = fallBack
                                retry = True
                            ElseIf tries >= 3 Then
                                MsgBox("Es wurde leider immer noch kein Scanner gefunden. Das Programm konnte weder über die WIA-Schnittstelle noch über die TWAIN-Schnittstelle mit dem Scanner kommunizieren. Eine Neuinstallation des Scanners könnte dazu beitragen, dass diese Schnittstelle wieder funktioniert. Besuchen Sie ggf. die Herstellerseite, um den aktuellsten Treiber zu installieren.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift & " - kein Scanner gefunden")
                                Return Nothing
                            End If
                        Case ScanExceptionCategory.Bridge32Exception
                            ' Here and for Unknown, the first failure goes straight to the
                            ' fallback. A later failure shows a generic message and, with retry
                            ' False, ends with Nothing.
                            If (tries = 1) Then
                                currentInterface = fallBack
                                retry = True
                            Else
                                MsgBox("Es ist ein unbekannter Fehler beim Scannen aufgetreten.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Context.MsgBoxÜberschrift)
                            End If
                        Case ScanExceptionCategory.Unknown
                            If (tries = 1) Then
                                currentInterface = fallBack
                                retry = True
                            Else
                                MsgBox("Es ist ein unbekannter Fehler beim Scannen aufgetreten.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Context.MsgBoxÜberschrift)
                            End If
                    End Select
                End Try
            Loop While retry
            Return Nothing
        End Function

        Public Shared ReadOnly Property AvailableScanInterfaces As IEnumerable(Of IScanInterface)
            Get
                ' Builds a new array on each call. Its order is the fallback order, and its first
                ' entry is the fallback for an interface not in it.
                Return {WIA.ScanInterfaceWIA.GetInstance(), ScanInterfaceTWAIN.GetInstance()}
            End Get
        End Property

        Public Shared Function FromInterfaceCode(ByVal code As Integer) As IScanInterface
            ' Returns the first entry whose InterfaceCode matches, TWAIN answering 1; a code that
            ' matches none throws ArgumentException.
            For Each scanInterface In AvailableScanInterfaces
                If scanInterface.InterfaceCode = code Then Return scanInterface
            Next
            Throw New ArgumentException(String.Format("Dem Code {0} ist kein ScanInterface zugeordnet.", code), "code")
        End Function
    End Class

End Namespace
