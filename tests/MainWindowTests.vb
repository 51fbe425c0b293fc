Public Class MainWindowTests
    <Fact>
    Public Sub MainWindowLoadsWithFoldersAndRegion()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Assert.Equal({"Мои сметы", "Корзина"}, main.TreeDB.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
                   Assert.EndsWith("(регион: 65 - Сахалинская область)", main.Text)
                   Assert.True(Directory.Exists("Est/Корзина"))
                   Assert.True(File.Exists("Est/Мои сметы/info.x"))
                   Assert.True(File.Exists("Est/SprKoef.x"))
               End Sub)
    End Sub
End Class
