' Produces a text dump of an XML tree in which every ASCII letter is masked, working on a deep
' copy made in the constructor. generateDump masks attribute and leaf text recursively, trims the
' tree to two levels, and then serialises it.
Imports System.Text.RegularExpressions
Imports System.Xml.Linq

Public Class XmlMaskDumpGenerator
    ''variables
    Private source As XElement
    Private dump As String

    ''constructor
    Public Sub New(ByVal source As XElement)
        Me.source = New XElement(source)
    End Sub

    ''methods
    Public Function generateDump() As String
        Me.MaskValues()
        Me.DeleteDeepElements()
        Return SourceToString()
    End Function

    Private Function SourceToString() As String
        Return source.ToString
    End Function


    Private Sub DeleteDeepElements()
        ' Only the root's direct children are checked; a child that has its own children loses
        ' them all and shows "[...]" instead.
        For Each elem As XElement In source.Elements()
            If elem.Elements.Any Then
                elem.Elements.Remove()
                elem.Value = "[...]"
            End If
        Next
    End Sub

    Private Sub MaskValues()
        Me.MaskValues(source)
    End Sub

    Private Sub MaskValues(ByVal elem As XElement)
        Me.MaskAttrValues(elem)
        Me.MaskElemValues(elem)

        For Each subelem In elem.Elements
            Me.MaskValues(subelem)
        Next
    End Sub

    Private Sub MaskAttrValues(ByVal elem As XElement)
        For Each attr As XAttribute In elem.Attributes
            attr.Value = MaskedValue(attr.Value)
        Next
    End Sub

    Private Sub MaskElemValues(ByVal elem As XElement)
        For Each emem In elem.Elements
            ' Elements with children are skipped, because setting Value would replace their
            ' children with plain text.
            If Not emem.HasElements Then
                emem.Value = MaskedValue(emem.Value)
            End If
        Next
    End Sub

    Private Function MaskedValue(ByVal val As String) As String
        ' Only the letters A to Z and a to z are replaced, so digits, punctuation and spaces stay
        ' in place; for example, "Ab-12" becomes "XX-12".
        Return Regex.Replace(val, "[A-Za-z]", "X")
    End Function
End Class
