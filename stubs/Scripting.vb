' Stand-in for the Windows Script Runtime's COM object Scripting.FileSystemObject, which this
' machine does not have: only the members Form1 calls. Drive c: is the file system that holds "/".
Imports System.Runtime.InteropServices

Namespace Scripting

    <ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject

        Public Function GetDriveName(ByVal path As String) As String
            If path.Length >= 2 AndAlso path(1) = ":"c Then Return path.Substring(0, 2)
            Return ""
        End Function

        Public Function GetDrive(ByVal driveName As String) As Drive
            Return New Drive
        End Function

    End Class

    Public Class Drive

        ' struct statvfs: eleven 8-byte fields, then six ints; f_fsid is the ninth field.
        <DllImport("libc")>
        Private Shared Function statvfs(ByVal path As String, <Out> ByVal buf As Integer()) As Integer
        End Function

        Private ReadOnly buf(27) As Integer
        Private ReadOnly status As Integer = statvfs("/", buf)

        Public ReadOnly Property IsReady As Boolean
            Get
                Return status = 0
            End Get
        End Property

        ' The low 32 bits of f_fsid (the system is little-endian).
        Public ReadOnly Property SerialNumber As Integer
            Get
                Return buf(16)
            End Get
        End Property

    End Class

End Namespace
