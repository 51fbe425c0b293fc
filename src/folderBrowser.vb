' Shows the shell folder picker, limited to file-system folders and opening at My Computer, and
' returns the chosen path, or Nothing unless the user confirms with OK.
Imports System.Windows.Forms.Design
Imports System.Windows.Forms.Design.FolderNameEditor

''' <summary>
''' Inheriting from FolderNameEditor gives access to its protected nested FolderBrowser dialog.
''' </summary>
Public Class folderBrowser : Inherits FolderNameEditor

    Public Function getFolder() As String
        Dim fbd As New FolderBrowser

        fbd.Description = "Выберите каталог"
        fbd.Style = FolderBrowserStyles.RestrictToFilesystem
        fbd.StartLocation = FolderBrowserFolder.MyComputer
        If fbd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return fbd.DirectoryPath
        Else
            Return Nothing
        End If
    End Function

End Class
