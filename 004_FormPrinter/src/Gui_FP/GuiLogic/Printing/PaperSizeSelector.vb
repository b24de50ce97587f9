' Picks and applies the paper size for a print job on the selected printer, trying in turn an
' exact match, a newly added system-wide custom size, the smallest larger size or the largest
' size, and finally the printer's default. Flipping and hard-margin widening can first change the
' wanted format, and page orientation follows from whether flipping changed it. It also records in
' the print data bag which kind of paper-size virtualization the chosen path needs and whether the
' size list could be read. Each read of the printer's size list updates the error and validity
' state, so the outcome of the most recent read decides both.
Imports System.Drawing.Printing
Imports FormPrinter.App.Common.Print
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.DataModel.FormularProject
Imports FormPrinter.App.Core.OutputTasks

Namespace Gui_FP.GuiLogic.Printing
    Public Class PaperSizeSelector
        Implements IPaperSizeSelector

        Private Shared Function _
            GetPrintAllFromHardMargins(flags As FormularProjectFlags
                ) As Boolean
            ' Both flags must be set; PrintFromHardMargin alone does not trigger hard-margin
            ' widening.
            Return _
                (flags And FormularProjectFlags.PrintWithSchablone) <> 0 _
                And (flags And FormularProjectFlags.PrintFromHardMargin) <> 0
        End Function

        Private ReadOnly formularFormat As USize
        Private ReadOnly paperSizeService As PaperSizeService
        ''' <summary>
        ''' Set by each read of PrinterCachedPaperSizes, so it reflects only the most recent read,
        ''' not every read.
        ''' </summary>
        Private hasErrorWhileFetchingPaperSizes As Boolean

        Public ReadOnly Property PaperSizesAreValid As Boolean Implements IPaperSizeSelector.PaperSizesAreValid
            Get
                Return _PaperSizeAreValid
            End Get
        End Property

        Private ReadOnly Property PrinterCachedPaperSizes(printerName As String) As IEnumerable(Of PaperSize)
            Get
                Try

                    ' Fetches through Context.PaperSizeService rather than the paperSizeService
                    ' passed to the constructor.
                    Dim paperSizes =
                            Context.PaperSizeService.AllPaperSizesOfPrinter(printerName)
                    hasErrorWhileFetchingPaperSizes = False
                    _PaperSizeAreValid = True
                    Return paperSizes
                Catch ex As Exception
                    hasErrorWhileFetchingPaperSizes = True
                    _PaperSizeAreValid = False
                    ' On any exception, a single fallback size one unit larger in each dimension
                    ' than VerticalLandscape stands in, so the selection steps still have a
                    ' candidate to work with.
                    Return {New PaperSize("Custom", formularFormat.VerticalLandscape.Width + 1,
                                          formularFormat.VerticalLandscape.Height + 1)}
                End Try
            End Get
        End Property

        Public Sub New(formularFormat As USize, paperSizeService As PaperSizeService)
            ' Only paperSizeService is checked for Nothing; formularFormat is stored as given.
            If paperSizeService Is Nothing Then
                Throw New ArgumentNullException("paperSizeService")
            End If
            Me.formularFormat = formularFormat
            Me.paperSizeService = paperSizeService
        End Sub

        Public Sub SetBestPaperSizeForSelectedPrinter(document As PrintDocument, flags As FormularProjectFlags,
                                                      additionalData As IPrintDataBag) _
            Implements IPaperSizeSelector.SetBestPaperSizeForSelectedPrinter

            Dim printerName = document.PrinterSettings.PrinterName

            ' Flipping and widening run before any lookup, so every later search works on the
            ' transformed size.
            Dim preferredSize = TransformAndExtendFormat(document.PrinterSettings, formularFormat, flags)


            ' If formularFormat was flipped, the printer wants a different page orientation
            document.DefaultPageSettings.Landscape = Not formularFormat.IsHorizontal = preferredSize.IsHorizontal

            Dim selectedPaperSize As PaperSize = Nothing

            ' The branches are tried in order and the first that succeeds wins, so an exact match
            ' is never replaced by a newly added or larger size.
            If TrySelectPaperSize(printerName, preferredSize, selectedPaperSize) Then
                ' Yes, we are in LuckyCountry  (reuse an existing paper size)
                SetPaperSizeVirtualization(additionalData, flags, True)

            ElseIf TryAddAndSelectPaperSize(printerName, preferredSize, selectedPaperSize) Then
                ' We added the needed size and selected it
                SetPaperSizeVirtualization(additionalData, flags, True)

            ElseIf (flags And FormularProjectFlags.PrintWithoutCompatible) = FormularProjectFlags.PrintWithoutCompatible _
                Or (flags And FormularProjectFlags.PrintFlippedPage) = FormularProjectFlags.PrintFlippedPage Then
                ' Printing adjusted to avail. paper
                SelectBestAvailablePaperSize(preferredSize, printerName, selectedPaperSize)
                ' Passing False marks that the wanted format could not be selected, which requests
                ' printer-specific virtualization unless hard-margin printing overrides it.
                SetPaperSizeVirtualization(additionalData, flags, False)

            Else
                ' Fallback nothing is appropriate, select the default printer paper size
                selectedPaperSize = document.PrinterSettings.DefaultPageSettings.PaperSize
                SetPaperSizeVirtualization(additionalData, flags, False)
            End If


            ' Depends only on whether the last size-list read failed, not on which branch chose
            ' the size.
            additionalData.SelectedPaperSizeIsAppropriate = Not _
                                                            hasErrorWhileFetchingPaperSizes


            ' Assigned last, after virtualization and validity are recorded in the bag.
            document.DefaultPageSettings.PaperSize = selectedPaperSize
        End Sub

        Private Shared Sub _
            SetPaperSizeVirtualization(target As IPrintDataBag, flags As FormularProjectFlags,
                                       couldSelectNeededFormat As Boolean
                )
            ' Hard-margin mode takes precedence: it applies even when the needed format was
            ' selected.
            If GetPrintAllFromHardMargins(flags) Then
                target.PaperSizeVirtualization = PaperSizeVirtualization.FromHardMarginVirtualPaperSize
            ElseIf couldSelectNeededFormat = False Then
                target.PaperSizeVirtualization =
                    PaperSizeVirtualization.PrinterSpecificVirtualPaperSize
            Else
                target.PaperSizeVirtualization = PaperSizeVirtualization.NoVirtualPaperSize
            End If
        End Sub

        ''' <summary>
        '''     Transform format if flip or widen was configured
        ''' </summary>
        Private Shared Function TransformAndExtendFormat(printer As PrinterSettings, formFormat As USize,
                                                         flags As FormularProjectFlags
                ) As USize
            Dim preferredSize As USize

            ' Flipping is applied first, so any widening measures the printable area of the
            ' flipped size.
            If (flags And FormularProjectFlags.PrintFlippedPage) = FormularProjectFlags.PrintFlippedPage Then
                preferredSize = formFormat.GetFlipped()
            Else
                preferredSize = formFormat
            End If

            If GetPrintAllFromHardMargins(flags) Then
                Return WidenHardMargins(printer, preferredSize)
            Else
                Return preferredSize
            End If
        End Function

        Private Shared Function WidenHardMargins(printer As PrinterSettings, vFormat As USize) As USize
            Dim currentPaperSize As PaperSize = printer.DefaultPageSettings.PaperSize
            Dim vFormatHardMargin As USize = vFormat
            Try
                ' Temporarily changes the printer's default paper size only to measure its
                ' printable area; the Finally block restores the original size.
                SetTemporaryCustomPaperSize(printer, vFormatHardMargin)
                Dim calculationTryCount As Integer = 0
                While True
                    Dim realPrintableArea = New USizeF(printer.DefaultPageSettings.PrintableArea.Size)
                    If CInt(realPrintableArea.Width) >= vFormat.Width AndAlso _
                       CInt(realPrintableArea.Height) >= vFormat.Height Then

                        Exit While
                    End If
                    ' Grows the size by exactly the shortfall. For a target of 2100 by 2970 with a
                    ' printable area of 2060 by 2930, the difference is 40 by 40, so the next
                    ' trial size is 2140 by 3010.
                    Dim hardMarginDifference As USize = vFormat - New USize(CInt(Math.Floor(realPrintableArea.Width)),
                                                                            CInt(Math.Floor(realPrintableArea.Height)))
                    vFormatHardMargin += hardMarginDifference

                    SetTemporaryCustomPaperSize(printer, vFormatHardMargin)
                    calculationTryCount += 1
                    ' After five enlargements the loop stops and returns the last size without
                    ' checking whether its printable area is large enough.
                    If calculationTryCount = 5 Then

                        Exit While
                    End If
                End While


            Finally
                ' Restores the original paper size on every path, including an exception while
                ' measuring.
                printer.DefaultPageSettings.PaperSize = currentPaperSize
            End Try

            Return vFormatHardMargin
        End Function

        Private Shared Sub SetTemporaryCustomPaperSize(printer As PrinterSettings, format As USize)
            ' The PaperSize constructor takes hundredths of an inch, so USize values are passed in
            ' as those units.
            printer.DefaultPageSettings.PaperSize = New PaperSize(
                "temprary Format", format.Width, format.Height)
        End Sub

        Private Function TrySelectPaperSize(printerName As String, format As USize,
                                            ByRef selectedPaperSize As PaperSize
                ) As Boolean
            ' Requires exact USize equality and takes the first match; selectedPaperSize is left
            ' unchanged when nothing matches.
            Dim foundPaperSize As PaperSize =
                    PrinterCachedPaperSizes(printerName).FirstOrDefault(Function(v) v.USize.Equals(format))

            If Not foundPaperSize Is Nothing Then
                selectedPaperSize = foundPaperSize
                Return True
            Else
                Return False
            End If
        End Function

        Private Function TryAddAndSelectPaperSize(printerName As String, format As USize,
                                                  ByRef selectedPaperSize As PaperSize) As Boolean
            ' The name shows the size in centimetres via Context.ConvertToCm, so different formats
            ' get different names.
            Dim newPaperName = String.Format("FormPrinter ({0} x {1} cm)", Context.ConvertToCm(format.Width, True),
                                             Context.ConvertToCm(format.Height, True))
            Try
                paperSizeService.AddSystemWidePaperSize(
                    New CustomPaperSizeMeta(newPaperName, printerName), format
                    )
                ' After adding, the list is read again and still needs an exact match, so a size
                ' the printer rounds or rejects returns False.
                Return TrySelectPaperSize(printerName, format, selectedPaperSize)
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Sub SelectBestAvailablePaperSize(format As USizeF, printerName As String,
                                                 ByRef selectedPaperSize As PaperSize
                )
            ' A larger size that fits is preferred; the largest size is used only when nothing
            ' covers the format in both dimensions.
            If TrySelectMinLargerPaperSize(format, printerName, selectedPaperSize) Then


            Else
                selectedPaperSize = GetLargestAvailablePaperSize(printerName)
            End If

        End Sub


        Private Function TrySelectMinLargerPaperSize(format As USizeF, printerName As String,
                                                     ByRef selectedPaperSize As PaperSize) As Boolean
            Dim bestSizeCandidate As PaperSize = Nothing
            For Each selCandidate In PrinterCachedPaperSizes(printerName)
                ' Width and height are compared as given, without rotation, so a size that fits
                ' only when turned 90 degrees is skipped.
                If selCandidate.Width < format.Width OrElse selCandidate.Height < format.Height Then
                    Continue For
                End If

                ' The strict comparison in PaperSizeIsBetter means that, among equal scores, the
                ' first size listed is kept.
                If bestSizeCandidate Is Nothing OrElse PaperSizeIsBetter(selCandidate, bestSizeCandidate) Then
                    bestSizeCandidate = selCandidate
                End If
            Next
            If Not bestSizeCandidate Is Nothing Then
                selectedPaperSize = bestSizeCandidate
                Return True
            End If
            Return False
        End Function

        Private Shared Function PaperSizeIsBetter(sizeToCheck As PaperSize,
                                                  shouldBeBetterThan As PaperSize) As Boolean
            ' A lower score is better, and the exponent makes a long side cost more than plain
            ' area would. With 827 by 1169, 2^0.827 ≈ 1.774 plus 2^1.169 ≈ 2.249 gives 4.022; with
            ' 850 by 1100, 1.803 plus 2.144 gives 3.946, so the second size wins.
            Dim aSizeToCheck = (2 ^ (sizeToCheck.Width / 1000)) + (2 ^ (sizeToCheck.Height / 1000))
            Dim aShouldBeBetterThan = (2 ^ (shouldBeBetterThan.Width / 1000)) + (2 ^ (shouldBeBetterThan.Height / 1000))
            Return aSizeToCheck < aShouldBeBetterThan
        End Function

        Private Function _
            GetLargestAvailablePaperSize(printerName As String) _
            As PaperSize
            ' Returned unchanged when the printer lists no sizes; otherwise the first listed size
            ' always replaces it because A starts at -1.
            Dim bestSizeCandidate As PaperSize = New PaperSize("A4", 827, 1169)
            Dim A As Long = -1
            For Each paperSize In PrinterCachedPaperSizes(printerName)
                ' The score is the full area, so 827 x 1169 scores 966763. On a tie the strict >
                ' keeps the first one listed.
                Dim sizeA As Long = CLng(paperSize.Width) * CLng(paperSize.Height)
                If sizeA > A Then
                    bestSizeCandidate = paperSize
                    A = sizeA
                End If
            Next
            Return bestSizeCandidate
        End Function

        Private _PaperSizeAreValid As Boolean = True
    End Class
End Namespace
