' Stand-in for Interop.Scripting.dll, the interop assembly of the Windows Scripting Runtime
' (scrrun.dll), which cannot be had here. Only the members the kit calls, doing their work
' through System.IO.
Imports System.IO

Namespace Global.Scripting

    Public Enum IOMode
        ForReading = 1
        ForWriting = 2
        ForAppending = 8
    End Enum

    Public Enum Tristate
        TristateUseDefault = -2
        TristateMixed = -2
        TristateTrue = -1
        TristateFalse = 0
    End Enum

    Public Class FileSystemObject

        ' The drive part of a path: "D:" for "D:\Export", the root folder for a path of this machine.
        Public Function GetDriveName(ByVal path As String) As String
            If path.Length >= 2 AndAlso path(1) = ":"c Then Return path.Substring(0, 2)
            Return System.IO.Path.GetPathRoot(System.IO.Path.GetFullPath(path))
        End Function

        Public Function GetDrive(ByVal driveSpec As String) As Drive
            Return New Drive(New DriveInfo(driveSpec))
        End Function

        ' Only reading is called: a missing file fails as it does in the COM library.
        Public Function OpenTextFile(ByVal fileName As String, Optional ByVal ioMode As IOMode = IOMode.ForReading, Optional ByVal create As Boolean = False, Optional ByVal format As Tristate = Tristate.TristateFalse) As TextStream
            If Not File.Exists(fileName) Then Throw New FileNotFoundException("File not found", fileName)
            Return New TextStream(fileName)
        End Function

    End Class

    Public Class FileSystemObjectClass
        Inherits FileSystemObject
    End Class

    Public Class Drive
        Private ReadOnly m_drive As DriveInfo

        Friend Sub New(ByVal drive As DriveInfo)
            m_drive = drive
        End Sub

        Public ReadOnly Property FreeSpace() As Object
            Get
                Return CDbl(m_drive.AvailableFreeSpace)
            End Get
        End Property
    End Class

    Public Class TextStream
        Private ReadOnly m_reader As StreamReader

        Friend Sub New(ByVal fileName As String)
            m_reader = New StreamReader(fileName)
        End Sub

        Public Sub Close()
            m_reader.Close()
        End Sub
    End Class

End Namespace
