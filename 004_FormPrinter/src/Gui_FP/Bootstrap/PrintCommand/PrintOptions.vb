' Options of the "print" verb, filled by CommandLineParser and read by PrintCommandHandler; only
' the form path is required.
Option Explicit On

Imports CommandLine

Namespace Gui_FP.Bootstrap.PrintCommand
    <Verb("print")>
    Public Class PrintOptions

        Public Sub New()
            ' An omitted --print-records arrives as "" rather than Nothing; the other string
            ' options stay Nothing, which the handler treats as "not given".
            PrintRecords = ""
        End Sub

        <[Option]("path", HelpText:="Der Pfad zum Formular", Required:=True)>
        Public Property FormularFilePath As String

        <[Option]("show-printsettings")>
        Public Property ShowPrintSettings As Boolean

        <[Option]("show-printpreview")>
        Public Property ShowPrintPreview As Boolean

        <[Option]("keep-printpreview-open")>
        Public Property KeepPrintPreviewOpen As Boolean

        <[Option]("print-records")>
        Public Property PrintRecords As String

        <[Option]("print-range")>
        Public Property PrintRange As String

        <[Option]("printer-name")>
        Public Property PrinterName As String

        <[Option]("paper-source")>
        Public Property PaperSource As String

    End Class

End Namespace
