' Describes the entries of the new-element list and two enums used by the main window. Each
' toolbox entry pairs a display title, an icon and a description with an element type. ToString
' supplies the title that the list shows, and CreateInstance builds an element through that type's
' parameterless constructor. Equality compares only the element type, so the empty entry and
' Nothing compare equal.
Namespace Gui_FP.Gui.FPWindows.MainForm
    Partial Public NotInheritable Class MainWorkspaceForm
        Inherits System.Windows.Forms.Form

#Region "Werkzeugkasten neue Elemente"

        ''' <summary>
        ''' Eintrag der Liste "Neue Elemente": ein SelControl-Typ mit Titel, Symbol und Beschreibung.
        ''' </summary>
        Public Class SelControlToolboxEntry
            Private ReadOnly _title As String
            Private ReadOnly _elementType As Type
            Private ReadOnly _icon As Image
            Private ReadOnly _description As String

            ''' <summary>
            ''' Leerer Eintrag (kein Element gewählt).
            ''' </summary>
            Public Sub New()
            End Sub

            ''' <summary>
            ''' The description defaults to an empty string. The parameterless constructor leaves
            ''' every field Nothing, and Empty relies on that.
            ''' </summary>
            Public Sub New(title As String, elementType As Type, icon As Image, Optional description As String = "")
                _title = title
                _elementType = elementType
                _icon = icon
                _description = description
            End Sub

            Public ReadOnly Property Title As String
                Get
                    Return _title
                End Get
            End Property

            Public ReadOnly Property ElementType As Type
                Get
                    Return _elementType
                End Get
            End Property

            Public ReadOnly Property Icon As Image
                Get
                    Return _icon
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return _description
                End Get
            End Property

            ''' <summary>
            ''' Erzeugt ein neues Element des Typs (argumentloser Konstruktor).
            ''' </summary>
            Public Function CreateInstance() As Object
                ' Activator needs a public parameterless constructor on the type. On the empty
                ' entry _elementType is Nothing, and the call throws ArgumentNullException.
                Return Activator.CreateInstance(_elementType)
            End Function

            Public Overrides Function ToString() As String
                Return Title
            End Function

            Public Shared Function Empty() As SelControlToolboxEntry
                Return New SelControlToolboxEntry
            End Function

            ''' <summary>
            ''' Gleich sind Einträge desselben Element-Typs; Nothing gleicht dem leeren Eintrag.
            ''' </summary>
            Public Shared Operator =(a As SelControlToolboxEntry, b As SelControlToolboxEntry) As Boolean
                ' Is compares Type references. For example, two SelLabel entries with different
                ' titles are equal.
                Return If(a Is Nothing, Nothing, a.ElementType) Is If(b Is Nothing, Nothing, b.ElementType)
            End Operator

            Public Shared Operator <>(a As SelControlToolboxEntry, b As SelControlToolboxEntry) As Boolean
                Return Not a = b
            End Operator

            Public Overrides Function Equals(obj As Object) As Boolean
                ' Returns False for Nothing and for objects of other types; otherwise it defers to
                ' the = operator.
                Return TypeOf obj Is SelControlToolboxEntry AndAlso Me = DirectCast(obj, SelControlToolboxEntry)
            End Function

            Public Overrides Function GetHashCode() As Integer
                ' Keeps the hash consistent with =. Equal element types give equal hashes, and the
                ' empty entry hashes to 0.
                Return If(_elementType Is Nothing, 0, _elementType.GetHashCode())
            End Function
        End Class

        ''' <summary>
        ''' None = -1 marks that no tab is selected. ProcessShortCuts compares GP_NE_SelectedTab
        ''' with AutoDetection.
        ''' </summary>
        Private Enum NEAT_Tab As Integer
            None = -1
            NewElement = 0
            AutoDetection = 1
        End Enum

        ''' <summary>
        ''' Values are assigned through SelectedTool. In ProcessShortCuts, Ctrl+1, Ctrl+2 and Ctrl+3
        ''' map to Cursor, Split and Merge in that order.
        ''' </summary>
        Public Enum Tool As Integer
            Cursor = 0
            Split = 1
            Merge = 2
        End Enum

#End Region

    End Class
End Namespace
