Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Объявление ресурсов"

#End Region
End Class
