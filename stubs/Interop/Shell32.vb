' Stand-in for the COM library "Microsoft Shell Controls And Automation" (Shell32.Shell,
' Shell32.Folder). Only the members the program calls are here: Shell.BrowseForFolder and
' Folder.Items.Item.Path (frmMain.10.vb). The folder choice is handed on to FolderBrowserDialog.
Namespace Shell32

    Public Class Shell

        ''' <summary>
        ''' Shows the folder dialog with Title. Returns the chosen folder, or Nothing when the
        ''' user cancels, as the COM call does. Hwnd and Options are accepted and not used.
        ''' </summary>
        Public Function BrowseForFolder(ByVal Hwnd As Integer, ByVal Title As String, ByVal Options As Integer) As Folder
            Using dlg As New FolderBrowserDialog
                dlg.Description = Title
                If dlg.ShowDialog() <> DialogResult.OK Then Return Nothing
                Return New Folder(dlg.SelectedPath)
            End Using
        End Function

    End Class

    Public Class Folder

        Private ReadOnly strPath As String

        Friend Sub New(ByVal path As String)
            strPath = path
        End Sub

        Public Function Items() As FolderItems
            Return New FolderItems(strPath)
        End Function

    End Class

    Public Class FolderItems

        Private ReadOnly strPath As String

        Friend Sub New(ByVal path As String)
            strPath = path
        End Sub

        ''' <summary>
        ''' Without an index the COM call returns the item of the folder itself.
        ''' </summary>
        Public Function Item() As FolderItem
            Return New FolderItem(strPath)
        End Function

    End Class

    Public Class FolderItem

        Friend Sub New(ByVal path As String)
            Me.Path = path
        End Sub

        Public ReadOnly Property Path As String

    End Class

End Namespace
