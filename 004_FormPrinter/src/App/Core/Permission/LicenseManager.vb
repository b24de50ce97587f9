' Holds the active license and answers which features its edition allows. Load tries the license
' sources in order: the signed XML file, then the older binary file, then a demo license, and
' otherwise keeps the default license. It warns about expiry and can end the program.
' ValidateUseFeature uses the injected IPermissionUserInteraction to ask whether a locked feature
' should be tried as a demo, and may swap in a demo license or reload. Every assignment through
' the LicenseFile property raises LicenseChanged.
Imports FormPrinter.App.Common

Namespace App.Core.Permission

    Public Class LicenseManager

        ''' <summary>
        ''' Starting from the default license lets Edition and AllowFeature work before Load runs;
        ''' this field initializer bypasses the property, so it raises no LicenseChanged.
        ''' </summary>
        Private _Licensefile As Licensefile = Default_LicenseFile.LoadLicense()
        Public Property LicenseFile() As Licensefile
            Get
                Return Me._Licensefile
            End Get
            Set(ByVal value As Licensefile)
                ' The event fires on every assignment, even of the same object, so a single Load
                ' call can raise it several times.
                Me._Licensefile = value
                Me.OnLicenseChanged()
            End Set
        End Property

        Public Sub New(ByVal userInteraction As IPermissionUserInteraction)
            If userInteraction Is Nothing Then Throw New ArgumentNullException("userInteraction")
            Me.userInteraction = userInteraction
        End Sub

#Region " Permissions "

        Private ReadOnly userInteraction As IPermissionUserInteraction

        Private ReadOnly Property Edition() As Licensefile.Editionen
            Get
                Return Me.LicenseFile.Edition
            End Get
        End Property

        ''' <summary>
        ''' This is the default property, so manager(feature) works; it indexes editionFeatures by
        ''' the edition's integer value, and an edition outside 0 to 2 throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        Default Public ReadOnly Property AllowFeature(ByVal feature As Feature) As Boolean
            Get
                : Return Me.editionFeatures(CInt(Edition)).Contains(feature)
            End Get
        End Property
        Public Function ValidateUseFeature(ByVal feature As Feature) As Boolean
            ' Features the current edition already allows return at once, without asking the user.
            If Me.AllowFeature(feature) Then Return True

            Dim ed As Licensefile.Editionen
            ' The Freeware list is currently empty, so this branch never matches; features in both
            ' paid lists resolve to Professional because it is checked first, so Export offers a
            ' Professional demo and DataConnect a Business one.
            If Me.editionFeatures(CInt(Licensefile.Editionen.Freeware)).Contains(feature) Then
                Return False
            ElseIf Me.editionFeatures(CInt(Licensefile.Editionen.Professional)).Contains(feature) Then
                ed = Licensefile.Editionen.Professional
            ElseIf Me.editionFeatures(CInt(Licensefile.Editionen.Business)).Contains(feature) Then
                ed = Licensefile.Editionen.Business
            Else
                Return False
            End If
            ' A demo answer installs a generated license for that edition; a reload answer reruns
            ' Load and re-checks the same feature recursively, which can ask again; a decline
            ' returns False.
            Select Case Me.userInteraction.UseFeatureAsDemo(ed)
                Case UseFeatureResult.UseAsDemo
                    Me.LicenseFile = Default_LicenseFile.CreateLicense(ed)
                    Return True
                Case UseFeatureResult.ReloadLicenseAndDecideNew
                    Me.Load()
                    Return Me.ValidateUseFeature(feature)
                Case UseFeatureResult.DontUseAsDemo
                    Return False
                Case Else
                    Throw New InvalidOperationException("Ungültiges Result")
            End Select
        End Function

        ''' <summary>
        ''' Indexed by Editionen values: 0 Freeware (empty), 1 Professional, 2 Business;
        ''' Professional alone has ProfessionalFeature and Business alone has DataConnect and
        ''' RemoteControl, so neither list contains the other.
        ''' </summary>
        Private ReadOnly editionFeatures As Feature()() = New Feature(2)() {New Feature() {}, _
                                                                            New Feature() {Feature.CommercialUse, Feature.Export, _
                                                                                       Feature.MultiPages, Feature.SelDateTimePicker, _
                                                                                       Feature.SelPictureBox, Feature.AutoRegognition, _
                                                                                       Feature.ProfessionalFeature}, _
                                                                            New Feature() {Feature.CommercialUse, Feature.Export, _
                                                                                       Feature.MultiPages, Feature.SelDateTimePicker, _
                                                                                       Feature.SelPictureBox, Feature.DataConnect, _
                                                                                       Feature.RemoteControl, Feature.AutoRegognition}}

        ''' <summary>
        ''' Only the Freeware slot lists features, so ShowPromotion is False for every feature under
        ''' the paid editions.
        ''' </summary>
        Private ReadOnly promotionFeatures As Feature()() = New Feature(2)() {New Feature() {Feature.Export, Feature.MultiPages, Feature.AutoRegognition}, _
                                                                               New Feature() {}, _
                                                                               New Feature() {}}
        ReadOnly Property ShowPromotion(ByVal feature As Feature) As Boolean
            Get
                : Return Me.promotionFeatures(CInt(Edition)).Contains(feature)
            End Get
        End Property

#End Region

#Region " Methods "
        ''' <summary>
        ''' Set only at the very end of Load; when Load restarts itself, the inner call is the one
        ''' that sets it.
        ''' </summary>
        Private _IsLoaded As Boolean = False

        Public ReadOnly Property IsDemo() As Boolean
            Get
                : Return LicenseFile.IsDemo
            End Get
        End Property

        Public ReadOnly Property IsLoaded() As Boolean
            Get
                Return _IsLoaded
            End Get
        End Property

        Public ReadOnly Property IsFreeware() As Boolean
            Get
                Return Me.Edition = Licensefile.Editionen.Freeware
            End Get
        End Property

        Public Sub Load()
            ' Resetting to the default first means a missing or failed load leaves a known license
            ' and listeners see the change.
            Me.LicenseFile = Default_LicenseFile.LoadLicense()

            If FPLX_LicenseFile.CanLoadLicense() OrElse Lizenzierung.CanLoadLicense() Then
                Try
                    ' The XML file wins when both exist; the binary file is used only when
                    ' license.fplx is missing.
                    LicenseFile = If(Not FPLX_LicenseFile.CanLoadLicense, Lizenzierung.LoadLicense(), FPLX_LicenseFile.LoadLicense())

                    Demo_LicenseFile.TryDeleteDemoLicense()

                    If LicenseFile.EndDate.HasValue Then
                        ' Remaining days are clamped at 0, so an end date three days ahead gives 3
                        ' and any past date gives 0.
                        Dim diff As Integer = Math.Max(((LicenseFile.EndDate.Value - Date.Today).Days), 0)
                        If diff < 7 Then
                            If Me.LicenseFile.LicenseType = Licensefile.LicenseTypes.LimitedToPayment Then
                                ' For payment-limited licenses the license form may fetch a newer
                                ' license; if it does, Load starts over and this call exits
                                ' without setting _IsLoaded itself.
                                If FormPrinter.Gui_FP.Gui.FPWindows.LicenseForm.TryGetNewerLicense(LicenseFile.Key, diff) Then
                                    ' Nochmal Versuchen
                                    Load()
                                    Exit Sub
                                End If
                            Else
                                MsgBox("Ihre Lizenz läuft in " & diff.ToString & If(diff <> 1, " Tagen ", " Tag ") & "ab. Bestellen Sie unter shop.example eine neue Lizenz.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
                            End If
                            ' A diff of 0 covers both expiry today and an end date already passed,
                            ' and End terminates the process immediately.
                            If diff = 0 Then
                                MsgBox("Die Lizenz ist abgelaufen.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                                End
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' Any exception in the block, including one from a nested Load or from the
                    ' license form, ends the program after this message.
                    MsgBox("Ungültige Lizenzdatei - FormPrinter kann nicht gestartet werden. Wenden Sie sich an den Support.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                    End
                End Try
            Else
                ' The empty Catch below swallows any failure in the demo branch, so the program
                ' continues with the default license or with whatever was assigned before the
                ' failure.
                Try
                    If Demo_LicenseFile.CanLoadLicense() Then
                        LicenseFile = Demo_LicenseFile.LoadLicense()
                        If LicenseFile.EndDate.HasValue Then
                            Dim diff As Integer = Math.Max(((LicenseFile.EndDate.Value - Date.Today).Days), 0)
                            ' A True answer reruns Load from the start, so a newly provided
                            ' license is picked up in place of the demo.
                            If Me.userInteraction.ShowApplicationDemoNotification(diff, Me.GetBuyURL.ToString, Me.Edition) Then
                                Load()
                                Exit Sub
                            End If
                        End If
                        If LicenseFile.EndDate.HasValue Then
                            ' An expired demo ends the program without a message; the end date is
                            ' compared against the current time, not today's date.
                            If LicenseFile.EndDate.Value < Date.Now Then End
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If

            ' Reached only when Load neither restarted itself nor ended the program.
            _IsLoaded = True
        End Sub

        Public Function GetEditionName() As String
            Select Case Me.Edition
                Case Licensefile.Editionen.Freeware
                    Return "Free"
                Case Licensefile.Editionen.Professional
                    Return "Professional"
                Case Licensefile.Editionen.Business
                    Return "Business"
                Case Else : Throw New Exception("Unbekannte Edition")
            End Select
        End Function

        Public Function GetEditionCode() As Integer
            Return CInt(Edition)
        End Function

        Public Function GetBuyURL() As String
            If Edition = Licensefile.Editionen.Professional Then
                Return Network.Weblinks.URL_Kaufen_Professional
            ElseIf Edition = Licensefile.Editionen.Business Then
                Return Network.Weblinks.URL_Kaufen_Business
            Else
                ' Freeware, and any edition not listed, has no purchase link and gets an empty
                ' string.
                Return ""
            End If
        End Function

        Public Function GetUpdateFileName() As String
            Select Case Edition
                Case Licensefile.Editionen.Freeware
                    Return "log_free.xml"
                Case Licensefile.Editionen.Professional
                    Return "log_pay.xml"
                Case Licensefile.Editionen.Business
                    Return "log_business.xml"
                ' An unknown edition gives Nothing here rather than throwing as GetEditionName
                ' does.
                Case Else : Return Nothing
            End Select
        End Function

        Public Function getRemainingDays() As Integer
            ' The end day itself counts: ending today gives 0+1=1, tomorrow 2, any past date
            ' clamps to -1 and becomes 0, and no end date returns -1.
            Dim diff As Integer = If(LicenseFile.EndDate.HasValue, Math.Max(((LicenseFile.EndDate.Value - Date.Today).Days), -1) + 1, -1)
            Return diff
        End Function

#End Region

        Public Event LicenseChanged As EventHandler(Of EventArgs)
        Protected Sub OnLicenseChanged()
            RaiseEvent LicenseChanged(Me, New EventArgs)
        End Sub

    End Class
End Namespace
