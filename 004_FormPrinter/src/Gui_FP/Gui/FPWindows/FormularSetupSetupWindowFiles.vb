' Supplies the data objects behind the setup wizard of a FormularProject: each class names the
' setup window type to open, lists its setup pages in display order, holds the values edited on
' them, and writes those values to the project or a page in CompleteSetup. Two abstract bases keep
' a read-only reference to either a whole FormularProject or one AppWorkspacePage.
' SetupWindowFile_Format copies the project format in and out. SetupWindowFile_Formularschablone
' edits one page's background. SetupWindowFile_NewFormular combines both and rebuilds the
' project's pages from the chosen renderers.
Imports AppWorkspace.AppWorkspace
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.Gui_FP.Gui.Controls
Imports FormPrinter.Gui_FP.Gui.SetupWindow

Namespace Gui_FP.Gui.FPWindows
''' <summary>
''' Base for setup files that act on a whole FormularProject; the reference is fixed at construction
''' and exposed only to subclasses.
''' </summary>
Public MustInherit Class FormularSetupWindowFile
    Inherits SetupWindowFile

    Private ReadOnly _FormularReference As FormularProject
    Public Sub New(title As String, formularReference As FormularProject)
        MyBase.New(title)
        _FormularReference = formularReference
    End Sub


    Protected ReadOnly Property FormularReference As FormularProject
        Get
            Return _FormularReference
        End Get
    End Property
End Class
''' <summary>
''' Base for setup files that act on one AppWorkspacePage instead of the whole project.
''' </summary>
Public MustInherit Class FormularPageSetupWindowFile
    Inherits SetupWindowFile

    Private ReadOnly _PageReference As AppWorkspacePage
    Protected ReadOnly Property PageReference As AppWorkspacePage
        Get
            Return _PageReference
        End Get
    End Property

    Public Sub New(title As String, pageReference As AppWorkspacePage)
        MyBase.New(title)
        _PageReference = pageReference
    End Sub

End Class

Public Class SetupWindowFile_Format
    Inherits FormularSetupWindowFile
    Implements ISetupWindowContainsFormat

    Public Overrides ReadOnly Property SetupWindowClass As Type
        Get
            Return GetType(SetupWindowFormular)
        End Get
    End Property

    ''' <summary>
    ''' Seeds Format from the project, so the format page starts with the current value; the project
    ''' changes only in CompleteSetup.
    ''' </summary>
    Public Sub New(formularReference As FormularProject)
        MyBase.New("Format", formularReference)
        Format = FormularReference.Format
    End Sub
    ''' <summary>
    ''' Leaves Format at Nothing instead of copying the project format, for subclasses that pick the
    ''' format themselves.
    ''' </summary>
    Protected Sub New(title As String, formularReference As FormularProject)
        MyBase.New(title, formularReference)
    End Sub
    ''' <summary>
    ''' The DirectCast throws InvalidCastException if the setup window is not a SetupWindowFormular,
    ''' the type reported by SetupWindowClass.
    ''' </summary>
    Protected Overrides Function GetSetupPages() As IEnumerable(Of SetupPage)
        Dim setupWindowFormular = DirectCast(SetupWindow, SetupWindowFormular)
        Return {setupWindowFormular.SP_Format}
    End Function

    Public Property Format As USize? Implements ISetupWindowContainsFormat.Format
    Public Overrides Sub CompleteSetup()
        MyBase.CompleteSetup()
        ' Format is nullable, so a Nothing left here is written to the project as Nothing.
        FormularReference.Format = Format
    End Sub
End Class

Public Class SetupWindowFile_Formularschablone
    Inherits FormularPageSetupWindowFile
    Implements ISetupWindowContainsFormularschablone

    Public Overrides ReadOnly Property SetupWindowClass As Type
        Get
            Return GetType(SetupWindowFormular)
        End Get
    End Property

    ''' <summary>
    ''' Candidate renderers; only the first entry is applied to the page in CompleteSetup.
    ''' </summary>
    Private ReadOnly _Formularschablonen As New AutoDisposeList(Of TurboImageRenderer)
    Public Sub New(pageReference As AppWorkspacePage)
        MyBase.New("Formularschablone", pageReference)
        SaveCompressed = True
        SetInitialSchablone()
    End Sub

    Protected Overrides Function GetSetupPages() As IEnumerable(Of SetupPage)
        Dim setupWindowFormular = DirectCast(SetupWindow, SetupWindowFormular)
        Return {setupWindowFormular.SP_Formularschablone, setupWindowFormular.SP_BildDrehen}
    End Function

    Public Overrides ReadOnly Property CanGoOnButtonVisible As Boolean
        Get
            ' On SP_Formularschablone the go-on button is hidden; on every other page the base
            ' decides.
            If CurrentSetupPage Is DirectCast(SetupWindow, SetupWindowFormular).SP_Formularschablone Then Return False
            Return MyBase.CanGoOnButtonVisible
        End Get
    End Property


    Public ReadOnly Property Format As USize
        Get
            ' Derived from the page's canvas size, not from the project format.
            Return New USize(PageReference.CanvasSize)
        End Get
    End Property


    Public ReadOnly Property FormularSchablonen As IList(Of TurboImageRenderer) Implements ISetupWindowContainsFormularschablone.FormularSchablonen
        Get
            Return _Formularschablonen
        End Get
    End Property
    Public Property SaveCompressed As Boolean Implements ISetupWindowContainsFormularschablone.SaveCompressed
    Public ReadOnly Property CanModifySaveCompressed As Boolean Implements ISetupWindowContainsFormularschablone.CanModifySaveCompressed
        Get
            ' True once the first entry is no longer the object stored by SetInitialSchablone,
            ' meaning a different renderer was put in front; while the original stays first,
            ' compression cannot be changed.
            Return Not initialFormularSchablone Is _Formularschablonen.First
        End Get
    End Property
    Public ReadOnly Property ShowHelpForWrongScanAlign As Boolean Implements ISetupWindowContainsFormularschablone.ShowHelpForWrongScanAlign
        Get
            ' Requires both a scan as source and a replaced first entry.
            Return AddFormularSchabloneByScan AndAlso Not initialFormularSchablone Is _Formularschablonen.First
        End Get
    End Property
    Public Property AddFormularSchabloneByScan As Boolean Implements ISetupWindowContainsFormularschablone.AddFormularSchabloneByScan

    Public Overrides Sub MovePrevious()
        ' Going back discards everything added so far and restores the single entry built from the
        ' page's current background.
        MyBase.MovePrevious()
        SetInitialSchablone()
    End Sub
    Private initialFormularSchablone As TurboImageRenderer

    ''' <summary>
    ''' Wraps a clone, so work on the entry does not touch the image the page holds; a page without
    ''' background yields one Nothing entry, so the list always has exactly one element afterwards.
    ''' </summary>
    Private Sub SetInitialSchablone()
        FormularSchablonen.Clear()
        FormularSchablonen.Add(If(PageReference.BackgroundImage Is Nothing, Nothing, New TurboImageRenderer(DirectCast(PageReference.BackgroundImage.Clone(), Image))))
        initialFormularSchablone = FormularSchablonen.First
    End Sub

    Public Overrides Sub CompleteSetup()
        MyBase.CompleteSetup()
        ' The check compares object references, not pixels: the page's background is replaced when
        ' the first entry is Nothing or its Image is a different object.
        If FormularSchablonen(0) Is Nothing OrElse PageReference.BackgroundImage IsNot FormularSchablonen(0).Image Then PageReference.SetBackgroundImage(FormularSchablonen(0))
        ' Compression reaches the page only when the first entry was replaced, so an unchanged
        ' background keeps its stored setting.
        If CanModifySaveCompressed Then
            PageReference.SaveBGCompressed = SaveCompressed
        End If
    End Sub

    Public Overrides Sub AbortSetup()
        MyBase.AbortSetup()
        ' Releases the candidate list on abort; CompleteSetup does not dispose it.
        _Formularschablonen.Dispose()
    End Sub

End Class

Public Class SetupWindowFile_NewFormular
    Inherits SetupWindowFile_Format
    Implements ISetupWindowContainsFormularschablone

    Public Overrides ReadOnly Property SetupWindowClass As Type
        Get
            Return GetType(SetupWindowFormular)
        End Get
    End Property

    Private ReadOnly _Formularschablonen As New AutoDisposeList(Of TurboImageRenderer)
    Public Sub New(formularReference As FormularProject)
        ' Uses the protected base constructor, so Format is not copied from the project.
        MyBase.New("neues Formular", formularReference)
        SaveCompressed = True
        ' Undo/redo stays off until CompleteSetup or AbortSetup turns it back on.
        FormularReference.EnableUndoRedo = False
        MyBase.Format = Nothing
        ' SaveCompressed is already True here, so this page gets SaveBGCompressed = True; it has
        ' no background.
        AddPage(formularReference.Format)
    End Sub

    Protected Overrides Function GetSetupPages() As IEnumerable(Of SetupPage)
        Dim setupWindowFormular = DirectCast(SetupWindow, SetupWindowFormular)
        Return {setupWindowFormular.SP_Format, setupWindowFormular.SP_Formularschablone, setupWindowFormular.SP_BildDrehen}
    End Function

    Public Overrides ReadOnly Property CanGoOnButtonVisible As Boolean
        Get
            If CurrentSetupPage Is DirectCast(SetupWindow, SetupWindowFormular).SP_Formularschablone Then Return False
            Return MyBase.CanGoOnButtonVisible
        End Get
    End Property
    Public ReadOnly Property FormularSchablonen As IList(Of TurboImageRenderer) Implements ISetupWindowContainsFormularschablone.FormularSchablonen
        Get
            Return _Formularschablonen
        End Get
    End Property
    Public Overloads ReadOnly Property Format As USize
        Get
            ' Shadows the nullable base property; reading it while no format is chosen throws
            ' InvalidOperationException from Nullable.Value.
            Return MyBase.Format.Value
        End Get
    End Property
    Public Property SaveCompressed As Boolean Implements ISetupWindowContainsFormularschablone.SaveCompressed
    Public ReadOnly Property CanModifySaveCompressed As Boolean Implements ISetupWindowContainsFormularschablone.CanModifySaveCompressed
        Get
            ' Always True, since this setup starts with no existing background to protect.
            Return True
        End Get
    End Property
    Public ReadOnly Property ShowHelpForWrongScanAlign As Boolean Implements ISetupWindowContainsFormularschablone.ShowHelpForWrongScanAlign
        Get
            Return AddFormularSchabloneByScan
        End Get
    End Property
    Public Property AddFormularSchabloneByScan As Boolean Implements ISetupWindowContainsFormularschablone.AddFormularSchabloneByScan

    Public Overrides Sub CompleteSetup()
        ' The base call first stores the chosen format in the project; then all pages, including
        ' the one from the constructor, are replaced by one page per entry in list order. Three
        ' entries give three pages of the chosen size; an empty list leaves none, and Format.Value
        ' throws if no format was chosen.
        MyBase.CompleteSetup()
        FormularReference.Pages.Clear()
        For Each formularSchablone As TurboImageRenderer In FormularSchablonen
            AddPage(MyBase.Format.Value, formularSchablone)
        Next
        FormularReference.EnableUndoRedo = True
    End Sub

    Public Overrides Sub AbortSetup()
        MyBase.AbortSetup()
        _Formularschablonen.Dispose()
        ' Undo/redo is restored on abort as well, matching CompleteSetup.
        FormularReference.EnableUndoRedo = True
    End Sub


    ''' <summary>
    ''' The compression flag is read from SaveCompressed at call time; a Nothing renderer is passed
    ''' on to SetBackgroundImage unchanged, and the main form is refreshed once the page is in the
    ''' project.
    ''' </summary>
    Private Sub AddPage(pageFormat As Size, Optional formularSchablone As TurboImageRenderer = Nothing)

        Dim page = New AppWorkspacePage(pageFormat, Context.CanvasMargin) With {.SaveBGCompressed = SaveCompressed}
        page.SetBackgroundImage(formularSchablone)
        page.CanvasMargin = Context.CanvasMargin
        FormularReference.Pages.Add(page)
        Context.MainForm.Update()
    End Sub
End Class
End Namespace
