' Exports page-and-record content as PDF or image files by giving ExportTask two things: a chain
' that turns a sequence of PageWithContent into a stream, and a PathBuilder that names the files.
' PDF output runs through the given renderer into a PdfDocumentProducer drawing on PdfSharp pages,
' then into PdfFileWriter. Image output runs through an ImageProducer drawing on Graphics, then
' into ImageFileWriterDelegator in the chosen format. Both path builders use "_{0}" as
' DuplicationWrapper.
Imports System.Drawing.Imaging
Imports System.IO
Imports AppWorkspace.AppWorkspace
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Utils.Extensions
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.OutputTasks
Imports PdfSharp.Pdf

Namespace Gui_FP.GuiLogic
Friend Class PdfExportTask
    Inherits ExportTask

    ''' <summary>
    ''' Either a full target file path or a folder-plus-prefix pattern ending in {{0}}.pdf, passed
    ''' unchanged to PathBuilder.
    ''' </summary>
    Private ReadOnly _filePathPattern As String

    Private Sub New(filePathPattern As String)
        _filePathPattern = filePathPattern
    End Sub

    Public Shared Function CreateForExportPdfAllDataInOneFile(pathToPdf As String) As PdfExportTask
        Dim pdfExport = New PdfExportTask(pathToPdf)
        pdfExport.Grouping = GroupingBehaviour.OneFileForAll
        ' The caller picks the single target file, so no overwrite prompt is set here; the
        ' per-record factory keeps the inherited behaviour.
        pdfExport._askForOverrideBehaviour = OverrideAskBehaviour.DontAsk
        Return pdfExport
    End Function

    Public Shared Function CreateForExportPdfPerRecord(folderPath As String, filePatternWithoutExtension As String) As PdfExportTask
        ' Only the first part is interpolated, so "{{0}}" stays as literal doubled braces: folder
        ' C:\out and prefix Invoice give C:\out\Invoice{{0}}.pdf.
        Dim pathWithPattern = $"{folderPath}\{filePatternWithoutExtension}" & "{{0}}.pdf"
        Dim pdfExport = New PdfExportTask(pathWithPattern)
        pdfExport.Grouping = GroupingBehaviour.OneFileForEachRecord
        Return pdfExport
    End Function
    
    Protected Overrides Function BuildOutputProducer(renderer As IChainTask(Of PageWithContent, IRenderable, VoidValue)) As  _
                IChainTask(Of IEnumerable(Of PageWithContent), Stream, VoidValue)
        ' Each PdfPage the producer creates is wrapped in a RenderPdf so the renderer can draw
        ' onto it.
        Dim pdfProducer = New PdfDocumentProducer(Of PageWithContent)(
            renderer, 
            Function(p As PdfPage) New RenderPdf(p))
        Return New PdfFileWriter(Of IEnumerable(Of PageWithContent))(pdfProducer)
    End Function

    Protected Overrides Function BuildPathBuilder(data As IEnumerable(Of PageWithContent)) As PathBuilder
        Return New PathBuilder(_filePathPattern) With {
            .DuplicationWrapper = "_{0}"
        }
    End Function
End Class

Friend Class ImageExportTask 
    Inherits ExportTask

    Private ReadOnly format As ImageFormat
    Private ReadOnly _basePath As String

    Private ReadOnly Property ImageFormatIsMultiPageReady As Boolean
        Get
            ' This is a reference comparison, so only the ImageFormat.Tiff instance counts as
            ' multi-page capable.
            Return format Is System.Drawing.Imaging.ImageFormat.Tiff
        End Get
    End Property

    Public Overrides Property Grouping As GroupingBehaviour
        Get
            Return MyBase.Grouping
        End Get
        Set(value As GroupingBehaviour)
            ' For non-TIFF formats every grouping except OneFileForEachPageAndRecord throws, so
            ' each image file holds one page of one record.
            If value <> GroupingBehaviour.OneFileForEachPageAndRecord AndAlso Not ImageFormatIsMultiPageReady Then Throw New InvalidOperationException("Der gewählte Output unterstützt nur das OneFileForEachPageAndRecord-Grouping")
            MyBase.Grouping = value
        End Set
    End Property

    Public Sub New(basePath As String, format As ImageFormat)
        If basePath Is Nothing Then Throw New ArgumentNullException(NameOf(basePath))
        Me._basePath = basePath
        If format Is Nothing Then Throw New ArgumentNullException(NameOf(format))
        Me.format = format
    End Sub

    Public Shared Function CreateImageExport(basePath As String, format As ImageFormat) As ExportTask
        Return New ImageExportTask(basePath, format)
    End Function
    
    Protected Overrides Function BuildOutputProducer(renderer As IChainTask(Of PageWithContent, IRenderable, VoidValue)) As  _
        IChainTask(Of IEnumerable(Of PageWithContent), Stream, VoidValue)
        Dim producer = New ImageProducer(Of PageWithContent)(
            renderer,
            Function(g As Graphics) New RenderGraphics(g))
        ' The writer gets the constructor's format, so produced images are saved in it.
        Return New ImageFileWriterDelegator(Of PageWithContent)(producer, format)
    End Function

    Protected Overrides Function BuildPathBuilder(data As IEnumerable(Of PageWithContent)) As PathBuilder
        Dim baseFolder = Path.GetDirectoryName(_basePath)
        Dim baseName = Path.GetFileNameWithoutExtension(_basePath)
        ' Example: C:\out\scan.png gives folder C:\out, base name scan and extension .png, which
        ' leads to C:\out\scan{{0}} {0} ({1}).png. The extension comes from basePath, not from the
        ' format.
        Dim pathWithou = baseFolder + "\" + baseName
        Dim fileNamePart = GetGenericFileNamePartPattern(data)
        Dim extension = Path.GetExtension(_basePath)
        Dim filePit = $"{pathWithou}{fileNamePart}{extension}"
        Return New PathBuilder(filePit) With {
            .DuplicationWrapper = "_{0}"
        }
    End Function

    Private Function GetGenericFileNamePartPattern(data As IEnumerable(Of PageWithContent)) As String
        Dim uniquePages = data.Select(Function(d) d.Page).Distinct
        Dim uniqueRecords = data.Select(Function(d) d.Content).Distinct
        ' This is false only when the distinct records reduce to a single Nothing, and in that
        ' case no {0} record placeholder is added.
        Dim dataIsNotSingleNull = Not uniqueRecords.IsSingle OrElse uniqueRecords.First IsNot Nothing
        Dim builder = New Text.StringBuilder("")
        ' The literal doubled braces always lead the pattern, ahead of any record or page
        ' placeholder.
        builder.Append("{{0}}")
        If dataIsNotSingleNull Then builder.Append(" {0}")
        ' A page placeholder is needed only when several distinct pages go to separate files; for
        ' example, two pages of one record give "{{0}} {0} ({1})".
        Dim gruppingDifferent = (uniquePages.MoreThanOne) And (Grouping = GroupingBehaviour.OneFileForEachPageAndRecord)
        If gruppingDifferent Then builder.Append(" ({1})")
        Return builder.ToString
    End Function
End Class

End Namespace
