' Identifies a machine by the ProcessorId values that WMI reports for Win32_Processor, joined by
' commas. A match requires the whole stored string to equal the current one, ignoring case. A
' change in processor count or order therefore gives a mismatch.
Imports System.Management

Namespace App.Core.License
    Public Class ProcessorIdentificator
        Implements IMachineIdentificator

        Public ReadOnly Property IdentificatorKey As String Implements IMachineIdentificator.IdentificatorKey
            Get
                Return "Processor"
            End Get
        End Property

        Public Function IsIdenticMachine(currentIdentificationValue As String, identificationValueToVerify As String) As Boolean Implements IMachineIdentificator.IsIdenticMachine
            Try
                ' And does not short-circuit, but String.Equals accepts Nothing, so a Nothing
                ' current value simply returns False.
                Return currentIdentificationValue IsNot Nothing And String.Equals(identificationValueToVerify, currentIdentificationValue, StringComparison.OrdinalIgnoreCase)
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Function GetIdentificationValue() As String Implements IMachineIdentificator.GetIdentificationValue
            Return String.Join(",", GetProcessorIds())
        End Function

        Private Shared Function GetProcessorIds() As IReadOnlyCollection(Of String)
            Dim processorIds As New List(Of String)()
            Using searcher = New ManagementObjectSearcher("SELECT ProcessorId FROM Win32_Processor")
                For Each queryObj In searcher.Get()
                    ' Adds one entry per processor object, in the order WMI returns them.
                    processorIds.Add(queryObj("ProcessorId").ToString())
                Next
            End Using
            Return processorIds
        End Function
    End Class
End Namespace
