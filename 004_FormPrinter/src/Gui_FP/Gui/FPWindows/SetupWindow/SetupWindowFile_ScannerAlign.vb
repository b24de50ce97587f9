' Lets the user pick the scanner type and then shows one alignment tab for that type. From the
' type tab, MoveNext jumps straight to the flatbed or feed-sheet alignment tab, and any later tab
' counts as last. Completing the setup saves the chosen type to the configuration and may start
' calibration.
Imports FormPrinter.App.Common.Scan

Namespace Gui_FP.Gui.FPWindows.SetupWindow
    Public Class SetupWindowFile_ScannerAlign
        Inherits SetupWindowFile

#Region " Constructor "
        Public Sub New()
            MyBase.New("Bauart des Scanners festlegen")
            ' An unknown configured type leaves IsFlatbedScanner as Nothing.
            If Context.Config.ScannerTyp = ScannerType.Unknown Then Me.IsFlatbedScanner = Nothing _
            Else Me.IsFlatbedScanner = Context.Config.ScannerTyp.GeneralType = GeneralScannerType.Flatbed
            Me.SelectedScannerType = Context.Config.ScannerTyp
        End Sub
#End Region

#Region " Properties "
        Public Overrides ReadOnly Property SetupWindowClass As System.Type
            Get
                Return GetType(SetupWindowScannerType)
            End Get
        End Property
        Protected Overrides Function GetSetupTabs() As IEnumerable(Of System.Windows.Forms.TabPage)
            Dim SW = CType(Me.SetupWindow, SetupWindowScannerType)
            Return {SW.TP_Type, SW.TP_FeedSheetScannerAlign, SW.TP_DeskScannerAlignVertical}
        End Function
        Public Overrides ReadOnly Property IsLastTab As Boolean
            Get
                ' Only two paths exist, type then alignment tab, so any index above 0 is the last
                ' tab.
                Return Me.CurrentSetupTabIndex > 0
            End Get
        End Property
        Public Overrides Sub MoveNext()
            If Me.CurrentSetupTabIndex = 0 Then
                ' A flatbed scanner goes to the vertical desk alignment tab at index 2. A False or
                ' Nothing value goes to the feed-sheet tab at index 1. MoveNext does nothing on
                ' later tabs.
                If Me.IsFlatbedScanner Then Me.CurrentSetupTabIndex = 2 Else Me.CurrentSetupTabIndex = 1
            End If
        End Sub
        Public Overrides Sub MovePrevious()
            ' Going back from either alignment tab always returns to the type tab.
            Me.CurrentSetupTabIndex = 0
        End Sub
        Public Overrides Sub CompleteSetup()
            MyBase.CompleteSetup()
            ' Übernahme des Scanner-Typs in die globalen Konfig-Namespace
            Context.Config.ScannerTyp = Me.SelectedScannerType
            ' The type is assigned before saving so that the stored configuration holds the new
            ' value.
            Context.Config.save_async()
            ' anbieten, den Scanner zu kalibrieren
            If Not Context.KalibrierungIsRunning AndAlso _
                    Not Context.Config.IsCalibrated("DefaultScanner", Context.Config.GetScannerDeviceAsCalibrationDevice) AndAlso _
                    MsgBox("Der Scannertyp wurde geändert. Es wird empfohlen, den Scanner vor dem Einsatz zu kalibrieren (auch, wenn Sie den Scanner zuvor bereits kalibriert hatten). Kalibrierung starten?", _
                        MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Context.MsgBoxÜberschrift) = MsgBoxResult.Yes Then
                ' Short-circuit evaluation shows the question only when no calibration is running
                ' and the default scanner is not yet calibrated. The calibration wizard opens only
                ' on Yes.
                Dialogs.Dialogs.ShowDialog_SetupWindow(New SetupWindowFile_Kalibrierung, Nothing)
            End If
        End Sub
#End Region

#Region " Own Properties "
        Public Property IsFlatbedScanner As Boolean?
        Public Property SelectedScannerType As ScannerType
#End Region

    End Class
End Namespace
