' Produces a text listing of the ChainTaskLink subclasses found in loaded assemblies whose
' manifest module is FormPrinter.exe, one line per type, sorted by name. Each line holds the type
' name and the six generic arguments of its ChainTaskLink(Of ,,,,,) base, separated by semicolons.
' Open generic parameters are written as Any and IEnumerable arguments as the element name plus "
' []". For example, WidenDataToIEnumerable gives "WidenDataToIEnumerable`3;Any;Any;Any;Any
' [];Any;Any".
Namespace App.Common.ChainTask
Public Class ChainTaskLinkStructureGenerator

    Public Shared Function ListAllChainTaskLinkImplementations() As String
        Dim chainTaskLinkType = GetType(ChainTaskLink(Of ,,,,,))
        Dim implementations = AppDomain.CurrentDomain.GetAssemblies().
            Where(Function(v) v.ManifestModule.Name = "FormPrinter.exe").
            SelectMany(Function(v) v.GetTypes()).
            Where(Function(v) IsSubclassOf(v, chainTaskLinkType))

        Dim result = ""
        For Each implementation In implementations.OrderBy(Function(v) v.Name)
            Dim argumentNames = GetBaseType(implementation, chainTaskLinkType).GetGenericArguments().Select(Function(v) GetGenericArgumentName(v)).ToArray()
            result = result & implementation.Name & ";" & String.Join(";", argumentNames) & vbCrLf
        Next
        Return result
    End Function

    ''' <summary>
    ''' A generic parameter has no FullName, which is how open arguments are recognized as Any.
    ''' </summary>
    Private Shared Function GetGenericArgumentName(argumentType As Type) As String
        If argumentType.IsGenericType AndAlso argumentType.GetGenericTypeDefinition() Is GetType(IEnumerable(Of )) Then
            Return GetGenericArgumentName(argumentType.GetGenericArguments()(0)) & " []"
        ElseIf argumentType.FullName Is Nothing Then
            Return "Any"
        Else
            Return argumentType.Name
        End If
    End Function

    ''' <summary>
    ''' Compares generic type definitions along the base chain, because Type.IsSubclassOf does not
    ''' match a closed generic base against an open definition. The parent itself returns False, so
    ''' ChainTaskLink(Of ,,,,,) is not listed.
    ''' </summary>
    Private Shared Function IsSubclassOf(candidate As Type, parentType As Type) As Boolean
        If candidate Is Nothing OrElse parentType Is Nothing OrElse candidate Is parentType Then
            Return False
        End If

        If Not parentType.IsGenericType Then
            If Not candidate.IsGenericType Then Return candidate.IsSubclassOf(parentType)
        Else
            parentType = parentType.GetGenericTypeDefinition()
        End If

        candidate = candidate.BaseType
        Dim objectType = GetType(Object)
        Do While candidate IsNot objectType AndAlso candidate IsNot Nothing
            Dim current = If(candidate.IsGenericType, candidate.GetGenericTypeDefinition(), candidate)
            If current Is parentType Then Return True
            candidate = candidate.BaseType
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Walks up the base types and returns the first base whose generic definition is searchBase,
    ''' or Nothing when the chain ends without one; callers only pass types that IsSubclassOf
    ''' accepted.
    ''' </summary>
    Private Shared Function GetBaseType(candidate As Type, searchBase As Type) As Type
        If candidate.BaseType Is Nothing Then
            Return Nothing
        Else
            Dim directBase = candidate.BaseType
            If If(directBase.IsGenericType, directBase.GetGenericTypeDefinition(), directBase) Is searchBase Then
                Return directBase
            Else
                Return GetBaseType(directBase, searchBase)
            End If
        End If
    End Function

End Class
End Namespace
