' Dialog that gathers PDF export options: one file per record with a name pattern, or all records
' in one file; the target folder or file; and whether to open the result afterwards.
' LoadFromConfig fills the controls from the settings and the form project. Export validates the
' pattern and then asks for a folder or a file name, depending on the mode. On success it stores
' the target folder and closes with OK, so the caller can read the properties and write them back
' with SaveToConfig.
Imports FormPrinter.App.Common
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.App.Core.DataModel
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports System.IO

Namespace Gui_FP.Gui.FPWindows
Public Class ExportToPdf
    Inherits Form

    ''' <summary>
    ''' Placeholder for the record name in the file name pattern; it is the only placeholder the
    ''' pattern accepts.
    ''' </summary>
    Public Const DatensatznamePlatzhalter As String = "{Datensatzname}"

    ''' <summary>
    ''' Assigned only in single-file mode, and then holds Nothing if that dialog was cancelled.
    ''' </summary>
    Private _selectedFilePath As String = Nothing


    Public Sub New()

        ' Dieser Aufruf ist für Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        UpdateOpenFolderCheckboxName()

    End Sub

    Public Property EinDatensatzProDatei As Boolean
        Get
            Return CB_EineDateiProDatensatz.Checked
        End Get
        Set(value As Boolean)
            CB_EineDateiProDatensatz.Checked = value
        End Set
    End Property

    Public Property FilePattern As String
        Get
            Return TB_Namensvergabe.Text
        End Get
        Set(value As String)
            TB_Namensvergabe.Text = value
        End Set
    End Property

    Public Property OpenFolderAfterExport As Boolean
        Get
            Return CB_OpenFolderAfterExport.Checked
        End Get
        Set(value As Boolean)
            CB_OpenFolderAfterExport.Checked = value
        End Set
    End Property

    Public Property FormularName As String

    Public Property SelectedFolderPath As String

    Public ReadOnly Property SelectedFilePath As String
        Get
            Return _selectedFilePath
        End Get
    End Property

    Private Sub CB_EineDateiProDatensatz_CheckedChanged(sender As Object, e As EventArgs) Handles CB_EineDateiProDatensatz.CheckedChanged

        ' The pattern only names files in per-record mode, since single-file mode takes its name
        ' from the save dialog.
        TB_Namensvergabe.Enabled = CB_EineDateiProDatensatz.Checked
        UpdateOpenFolderCheckboxName()

    End Sub

    Private Sub UpdateOpenFolderCheckboxName()

        ' The caption follows the mode: per-record export offers to open the folder, single-file
        ' export offers to open the PDF.
        CB_OpenFolderAfterExport.Text = IIf(EinDatensatzProDatei, "Ordner nach dem Export öffnen", "PDF nach dem Export öffnen")

    End Sub


    Private Sub B_Export_Click(sender As Object, e As EventArgs) Handles B_Export.Click

        Dim path As String = Nothing

        If EinDatensatzProDatei Then

            If ValidateFilePattern() Then

                path = GetPathByBrowserFolderDialog()

            End If

        Else

            path = GetPathBySaveFileDialog()
            _selectedFilePath = path

        End If

        ' Nothing means validation failed or a dialog was cancelled; the form then stays open.
        If path IsNot Nothing Then
            SetSelectedFolder(path)
            DialogResult = DialogResult.OK
        End If

    End Sub

    Private Sub SetSelectedFolder(pfad As String)
        ' A trailing backslash makes GetDirectoryName return the folder itself, e.g. "C:\Out"
        ' becomes "C:\Out\" and yields "C:\Out"; a file "C:\Out\a.pdf" also yields "C:\Out".
        SelectedFolderPath = Path.GetDirectoryName(IIf(EinDatensatzProDatei, pfad & "\", pfad))
    End Sub

    Private Function GetPathByBrowserFolderDialog() As String

        Dim selectedPath As String = Nothing

        Using folderDialog As New FolderBrowserDialog()

            ' Preselects the last used folder.
            folderDialog.SelectedPath = SelectedFolderPath
            folderDialog.Description = "Ordner für die exportierten PDF-Dateien"
            Dim result As DialogResult = folderDialog.ShowDialog(Me)

            If result = DialogResult.OK Then

                selectedPath = folderDialog.SelectedPath

            End If

        End Using

        Return selectedPath

    End Function

    Private Function GetPathBySaveFileDialog() As String

        Using save As New SaveFileDialog()

            save.Filter = "PDF (*.pdf)|*.pdf"
            save.Title = "Formular als PDF exportieren"
            save.InitialDirectory = SelectedFolderPath
            ' Proposes the form's name as the file name.
            save.FileName = FormularName

            Dim result As DialogResult = save.ShowDialog(Me)

            If result = DialogResult.OK Then

                Return save.FileName

            End If

        End Using

        Return Nothing

    End Function

    Private Function ValidateFilePattern() As Boolean

        Dim pattern = TB_Namensvergabe.Text
        ' The known placeholder is removed first, so its braces count neither as an unknown
        ' placeholder nor as invalid characters.
        Dim removedDatensatzname = pattern.Replace(DatensatznamePlatzhalter, "")

        Dim valid = True
        ' Finds the first remaining brace pair, e.g. "Brief_{Datensatzname}_{Datum}" reduces to
        ' "Brief__{Datum}" and matches "{Datum}".
        Dim unknownPlaceholderMatch = Regex.Match(removedDatensatzname, "\{[^\}]*\}")
        ' Intersect yields each offending character once, however often it occurs.
        Dim invalidFileChars = removedDatensatzname.Intersect(
                Path.GetInvalidFileNameChars()).ToArray()

        ' The checks run in a fixed order, so only the first failing rule is reported.
        If Not pattern.Contains(DatensatznamePlatzhalter) Then

            Context.Interactions.InformUser(
                    $"Das Schema der Datensatzvergabe muss den Platzhalter ""{DatensatznamePlatzhalter}"" enthalten.",
                    App.Common.Interactions.NotificationLevel.Warning)

            valid = False

        ElseIf unknownPlaceholderMatch.Success Then

            Context.Interactions.InformUser($"Unbekannter Platzhalter ""{unknownPlaceholderMatch.Value}"".", App.Common.Interactions.NotificationLevel.Warning)
            valid = False

        ElseIf invalidFileChars.Any() Then

            Context.Interactions.InformUser(
                    $"Folgende Zeichen sind im Schema ungültige: {String.Join(" ", invalidFileChars.Select(Function(x) x.ToString()))}",
                    App.Common.Interactions.NotificationLevel.Warning)
            valid = False

        End If

        If Not valid Then
            ' Selects the pattern so the user can correct it right away.
            TB_Namensvergabe.SelectAll()
        End If
        Return valid

    End Function

    Private Sub Abbrechen() Handles B_Abbrechen.Click
        DialogResult = DialogResult.Cancel
    End Sub

    Public Sub LoadFromConfig(config As Settings, formular As FormularProject)

        OpenFolderAfterExport = config(Settings.FlagProperties.ShowFolderAfterImageExport)
        ' The stored flag means all records in one file, so its value is the inverse of per-record
        ' mode.
        EinDatensatzProDatei = Not config(Settings.FlagProperties.ExportAllRecordsInOneFile)
        SelectedFolderPath = config.PdfExportLastFolderPath
        ' An empty stored pattern leaves the text box's current pattern in place.
        If Not String.IsNullOrEmpty(formular.PdfExportLastFilePatternNonPersistent) Then
            FilePattern = formular.PdfExportLastFilePatternNonPersistent
        End If

    End Sub

    Public Sub SaveToConfig(config As Settings, formular As FormularProject)
        config(Settings.FlagProperties.ShowFolderAfterImageExport) = OpenFolderAfterExport
        ' Inverted back to the stored meaning, matching LoadFromConfig.
        config(Settings.FlagProperties.ExportAllRecordsInOneFile) = Not EinDatensatzProDatei
        config.PdfExportLastFolderPath = SelectedFolderPath
        formular.PdfExportLastFilePatternNonPersistent = FilePattern
    End Sub

End Class
End Namespace
