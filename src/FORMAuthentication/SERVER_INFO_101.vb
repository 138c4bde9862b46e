Imports System.Runtime.InteropServices

Namespace FORMAuthentication

    ''' <summary>
    ''' The SERVER_INFO_101 record that NetServerEnum fills at level 101 for each server found.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure SERVER_INFO_101
        Public PlatformId As Integer
        <MarshalAs(UnmanagedType.LPWStr)> Public Name As String
        Public VersionMajor As Integer
        Public VersionMinor As Integer
        Public Type As Integer
        <MarshalAs(UnmanagedType.LPWStr)> Public Comment As String
    End Structure

End Namespace
