' Stand-in for System.Design's FolderNameEditor, whose FolderBrowser cannot show its dialog on
' Mono (NotImplementedException). It keeps only the members folderBrowser calls and hands the
' choice on to FolderBrowserDialog.
Namespace Global.System.Windows.Forms.Design
    Public Class FolderNameEditor

        Protected Enum FolderBrowserStyles
            RestrictToFilesystem
        End Enum

        Protected Enum FolderBrowserFolder
            MyComputer
        End Enum

        Protected NotInheritable Class FolderBrowser
            Public Description As String = ""
            Public Style As FolderBrowserStyles
            Public StartLocation As FolderBrowserFolder
            Public DirectoryPath As String = ""

            Public Function ShowDialog() As DialogResult
                Using dialog As New FolderBrowserDialog
                    dialog.Description = Description
                    dialog.RootFolder = CType([Enum].Parse(GetType(Environment.SpecialFolder), StartLocation.ToString), Environment.SpecialFolder)
                    ShowDialog = dialog.ShowDialog()
                    If ShowDialog = DialogResult.OK Then DirectoryPath = dialog.SelectedPath
                End Using
            End Function
        End Class
    End Class
End Namespace
