' Declares part of a Windows Forms workspace form that implements a data-connect mapping tab
' interface. It holds a private rule-updating flag, a value type describing a creatable element, a
' private exception type, and two integer enums for tab indexes and tools.
Namespace Gui_FP.Gui.FPWindows
Partial Public Class MainWorkspaceForm
    Inherits System.Windows.Forms.Form
    Implements SetupWindow.IDataConnectMappingTab

#Region "Interfaces"

#Region "UpdateRuleInfo"

    Private sw_rule_updating As Boolean

#End Region

#Region "MaxCharLength"

#End Region

#End Region

#Region "Class NewElement"

    ''' <summary>
    ''' Instances are immutable: every field is set once in the constructor and exposed only through
    ''' read-only properties.
    ''' </summary>
    Public Structure NewElementItem
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private ReadOnly _Title As String
        Public ReadOnly Property Title() As String
            <DebuggerStepThrough()>
            Get
                Return _Title
            End Get
        End Property

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private ReadOnly _description As String
        Public ReadOnly Property Description() As String
            Get
                Return _description
            End Get
        End Property

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private ReadOnly _ElementType As Type
        Public ReadOnly Property ElementType() As Type
            <DebuggerStepThrough()>
            Get
                Return _ElementType
            End Get
        End Property

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private ReadOnly _Icon As Image
        Public ReadOnly Property Icon() As Image
            <DebuggerStepThrough()>
            Get
                Return _Icon
            End Get
        End Property

        <DebuggerStepThrough()>
        Public Sub New(ByVal Title As String, ByVal ElementType As Type, ByVal Icon As Image, Optional ByVal desciption As String = "")
            _Title = Title
            _ElementType = ElementType
            _Icon = Icon
            _description = desciption
        End Sub

        ''' <summary>
        ''' Returns the title when the item is shown as text, so an Empty item yields Nothing.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Title
        End Function

        ''' <summary>
        ''' All fields are Nothing except the description, which takes the optional default of an
        ''' empty string.
        ''' </summary>
        Public Shared Function Empty() As NewElementItem
            Return New NewElementItem(Nothing, Nothing, Nothing)
        End Function

        ''' <summary>
        ''' Equality looks only at ElementType, using reference identity, so items with different
        ''' titles or icons but the same Type are equal, and two Empty items are equal.
        ''' </summary>
        Public Shared Operator =(ByVal a As NewElementItem, ByVal b As NewElementItem)
            Return a.ElementType Is b.ElementType
        End Operator

        Public Shared Operator <>(ByVal a As NewElementItem, ByVal b As NewElementItem)
            Return Not (a = b)
        End Operator
    End Structure

#End Region

#Region "SetupTools_DataConnectMapping"

    ''' <summary>
    ''' Passes each of its three constructor forms straight to the matching Exception constructor.
    ''' </summary>
    Private Class InvalidLizenzOperationException
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub


    End Class

#End Region

    ''' <summary>
    ''' None uses -1 to mark that no tab applies, while the other members are 0 and 1.
    ''' </summary>
    Private Enum NEAT_Tab As Integer
        None = -1
        NewElement = 0
        AutoDetection = 1
    End Enum

    Public Enum Tool As Integer
        Cursor = 0
        Split = 1
        Merge = 2
    End Enum

End Class
End Namespace
