' Finds the serial number of the physical disk that holds the Windows system directory, and uses
' it as a machine identification value. The work runs through three chained WMI queries: first the
' disk drives, then each drive's partitions, then each partition's logical drives. The first disk
' with a logical drive that matches the system drive letter supplies its SerialNumber. Matching
' compares stored and current values without regard to case.
Imports System.Management
Imports System.IO
Imports System.Security.Cryptography

Namespace App.Core.License
    Public Class DriveIdentificator
        Implements IMachineIdentificator

        Public ReadOnly Property IdentificatorKey As String Implements IMachineIdentificator.IdentificatorKey
            Get
                ' This key is what MachineIdentificationService matches against the keys of
                ' incoming identification tuples.
                Return "SystemHardDisc"
            End Get
        End Property

        Public Function IsIdenticMachine(currentIdentificationValue As String,
                                         identificationValueToVerify As String) As Boolean Implements IMachineIdentificator.IsIdenticMachine
            Try
                ' A null current value always yields False. If both values are null, this still
                ' yields False, although String.Equals alone would report them equal.
                Return currentIdentificationValue IsNot Nothing And
                        String.Equals(identificationValueToVerify,
                                      currentIdentificationValue,
                                      StringComparison.OrdinalIgnoreCase)
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Function GetIdentificationValue() As String Implements IMachineIdentificator.GetIdentificationValue
            ' For example, a system directory of "C:\Windows\system32" gives the root "C:\", which
            ' becomes "C:". That is the form in which Win32_LogicalDisk reports its DeviceID.
            Dim rootDrive As String = Path.GetPathRoot(Environment.SystemDirectory).Replace("\", "")
            Return GetPhysicalDeviceSerialNumberOfLogicalDrive(rootDrive)
        End Function

        Private Shared Function GetPhysicalDeviceSerialNumberOfLogicalDrive(logicalDriveLetter As String) As String
            ' The search walks from disk, to partition, to logical drive. The serial number lives
            ' on the disk object, but the drive letter is only reachable through these
            ' associations.
            Using diskSearcher As New ManagementObjectSearcher("SELECT DeviceID, SerialNumber FROM Win32_DiskDrive")

                For Each diskObject As ManagementBaseObject In diskSearcher.Get()
                    Dim physicalDiskName As String = diskObject("DeviceID").ToString()

                    Using partitionSearcher As _
                        New ManagementObjectSearcher(
                            "ASSOCIATORS OF {Win32_DiskDrive.DeviceID='" & physicalDiskName &
                            "'} WHERE AssocClass = Win32_DiskDriveToDiskPartition")
                        For Each partitionObject As ManagementBaseObject In partitionSearcher.Get()
                            Dim partitionDeviceId As String = partitionObject("DeviceID").ToString()
                            Using logicalDriveSearcher As New ManagementObjectSearcher(
                                "ASSOCIATORS OF {Win32_DiskPartition.DeviceID='" & partitionDeviceId &
                                "'} WHERE AssocClass = Win32_LogicalDiskToPartition")

                                For Each logicalDriveObject As ManagementBaseObject In logicalDriveSearcher.Get()
                                    Dim currentLogicalDeviceName = logicalDriveObject("DeviceID")
                                    Dim result =
                                        String.Equals(currentLogicalDeviceName.ToString(),
                                                      logicalDriveLetter,
                                                      StringComparison.InvariantCultureIgnoreCase)
                                    If result Then
                                        ' The return exits every enclosing Using block, so all
                                        ' three searchers are disposed.
                                        Return diskObject("SerialNumber").ToString()
                                    End If
                                Next
                            End Using

                        Next
                    End Using
                Next
            End Using

            ' Nothing is returned when no disk has a logical drive matching the letter, for
            ' example when WMI lists no disks at all.
            Return Nothing
        End Function
    End Class
End Namespace
