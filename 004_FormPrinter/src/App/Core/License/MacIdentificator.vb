' Identifies a machine by the MAC addresses of its network adapters, stored as a comma-separated
' list. Two values count as the same machine when they share at least one address. Adding or
' removing an adapter therefore does not break a match as long as one address is still in common.
Imports System.Net.NetworkInformation

Namespace App.Core.License
    Public Class MacIdentificator
        Implements IMachineIdentificator

        Public ReadOnly Property IdentificatorKey As String Implements IMachineIdentificator.IdentificatorKey
            Get
                Return "MAC"
            End Get
        End Property

        Public Function IsIdenticMachine(currentIdentificationValue As String, identificationValueToVerify As String) As Boolean Implements IMachineIdentificator.IsIdenticMachine
            Try
                Dim verifyMacs = GetMacsFromString(identificationValueToVerify)
                Dim currentMacs = GetMacsFromString(currentIdentificationValue)

                ' Both lists are lowercased, so matching ignores case: "AA11,BB22" and "bb22"
                ' match. Any exception, such as one from a Nothing value, yields False.
                Return verifyMacs.Intersect(currentMacs).Any()
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Function GetIdentificationValue() As String Implements IMachineIdentificator.GetIdentificationValue
            Dim macs = GetAvailableMacAdresses()
            Return String.Join(",", macs)
        End Function

        Private Shared Function GetAvailableMacAdresses() As IEnumerable(Of String)
            Dim allNetworkInterfaces As NetworkInterface() = NetworkInterface.GetAllNetworkInterfaces()
            ' Only adapters that are up and are not loopback are counted, fastest first, so the
            ' order in the string depends on link speed.
            Dim activeNetworkInterfaces = allNetworkInterfaces.Where(Function(ni) ni.OperationalStatus = OperationalStatus.Up AndAlso Not ni.NetworkInterfaceType = NetworkInterfaceType.Loopback)
            Dim interfacesOrderedBySpeed = activeNetworkInterfaces.OrderByDescending(Function(ni) ni.Speed)
            Return interfacesOrderedBySpeed.Select(Function(network) network.GetPhysicalAddress().ToString())
        End Function

        Private Shared Function GetMacsFromString(identificationValue As String) As String()
            Dim parts = identificationValue.Split(","c)
            Return parts.Select(Function(v) v.ToLowerInvariant()).ToArray()
        End Function
    End Class
End Namespace
