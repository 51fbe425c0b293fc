' Shows the about box: on load it looks up the name of region RFreg in the regions table of the
' Jet database at rssPath and writes it to LReg, and its link label opens the link's data.
Imports System.Data.OleDb
Public Class frmAbout
    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dtz As New DataTable
        Dim dataAdapter As OleDbDataAdapter
        Dim sqlStr As String
        Try
            lnkWebSite.Links.Add(19, 16, "http://www.ests.example/est.php")
            ' CByte fails for a code outside 0 to 255, and Rows(0) fails when no row matches; the
            ' empty Catch then leaves LReg as it was.
            sqlStr = "Select * From regions Where kod=" & CByte(RFreg)
            dataAdapter = New OleDbDataAdapter(sqlStr, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & rssPath)
            dataAdapter.Fill(dtz)
            LReg.Text = "Регион РФ: " & RFreg & " - " & dtz.Rows(0).Item("naim")
        Catch : End Try
    End Sub

    Private Sub lnkWebSite_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkWebSite.LinkClicked
        e.Link.Visited = True
        System.Diagnostics.Process.Start(CStr(e.Link.LinkData))
    End Sub

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Me.Close()
    End Sub
End Class
