' Stand-in for the COM class Scripting.FileSystemObject (scrrun.dll), which subPurge
' (frmMain.7.vb) makes with CreateObject("Scripting.FileSystemObject") and calls late bound.
' Only the members subPurge calls are here: FileExists, GetFile, File.Delete and File.Move,
' doing the real file operations. Mono's CreateObject finds this class by its ProgId in the
' assemblies beside the program.
Imports System.Runtime.InteropServices

Namespace Scripting

    <ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject

        Public Function FileExists(ByVal FileSpec As String) As Boolean
            Return System.IO.File.Exists(FileSpec)
        End Function

        ''' <summary>
        ''' Like the COM call, a missing file is an error.
        ''' </summary>
        Public Function GetFile(ByVal FilePath As String) As File
            If Not System.IO.File.Exists(FilePath) Then Throw New System.IO.FileNotFoundException("File not found", FilePath)
            Return New File(FilePath)
        End Function

    End Class

    Public Class File

        Private strPath As String

        Friend Sub New(ByVal path As String)
            strPath = path
        End Sub

        Public Sub Delete()
            System.IO.File.Delete(strPath)
        End Sub

        ''' <summary>
        ''' Like the COM call, an existing destination is an error (IO.File.Move throws then).
        ''' </summary>
        Public Sub Move(ByVal Destination As String)
            System.IO.File.Move(strPath, Destination)
            strPath = Destination
        End Sub

    End Class

End Namespace
