' Stand-in for the COM object Scripting.FileSystemObject (there is no COM here). Only what the program
' calls: GetDriveName, GetDrive and the drive's IsReady and SerialNumber, which the licence keys are
' bound to. CreateObject("Scripting.FileSystemObject") finds this class by its ProgId/full name.
' The serial is the real identifier of the file system holding the path (statvfs f_fsid).
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Global.Scripting

    <ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject

        ''' <summary>The mount point that holds the path (the "drive" of a Unix path).</summary>
        Public Function GetDriveName(Percorso As String) As String
            Dim Pieno As String = Path.GetFullPath(Percorso.Replace("\", "/"))
            Dim Migliore As String = "/"
            Try
                For Each Riga As String In File.ReadAllLines("/proc/mounts")
                    Dim Punto As String = Riga.Split(" "c)(1).Replace("\040", " ")
                    If (Pieno & "/").StartsWith(Punto.TrimEnd("/"c) & "/") AndAlso Punto.Length > Migliore.Length Then Migliore = Punto
                Next
            Catch ex As IOException
            End Try
            Return Migliore
        End Function

        Public Function GetDrive(Nome As String) As Drive
            Return New Drive(Nome)
        End Function

    End Class

    Public Class Drive
        Private ReadOnly Punto As String

        Public Sub New(Nome As String)
            Punto = Nome
        End Sub

        Public ReadOnly Property IsReady As Boolean
            Get
                Dim Info As Mono.Unix.Native.Statvfs = Nothing
                Return Mono.Unix.Native.Syscall.statvfs(Punto, Info) = 0
            End Get
        End Property

        ''' <summary>The low 32 bits of the file system's id, as a volume serial is 32 bits.</summary>
        Public ReadOnly Property SerialNumber As Integer
            Get
                Dim Info As Mono.Unix.Native.Statvfs = Nothing
                If Mono.Unix.Native.Syscall.statvfs(Punto, Info) <> 0 Then Return 0
                Return BitConverter.ToInt32(BitConverter.GetBytes(Info.f_fsid), 0)
            End Get
        End Property
    End Class

End Namespace
