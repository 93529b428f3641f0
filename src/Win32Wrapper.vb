Imports System.Management
''' <summary>
''' Reads system information through WMI.
''' </summary>
Public Class Win32Wrapper

    ''' <summary>
    ''' Returns the volume name, serial number and file system of a drive such as "C:\", or an
    ''' empty array when WMI has no such logical disk.
    ''' </summary>
    Public Shared Function GetInformations(ByVal drive As String) As String()
        Dim mc As New ManagementClass("Win32_LogicalDisk")
        For Each disk As ManagementObject In mc.GetInstances()
            If CStr(disk("DeviceID")) = drive.TrimEnd("\"c) Then
                Return New String() {CStr(disk("VolumeName")), CStr(disk("VolumeSerialNumber")), CStr(disk("FileSystem"))}
            End If
        Next
        Return New String() {}
    End Function

End Class
