''' <summary>
''' Checks the database tree TreeDB. It covers creating folders, objects and estimates, deleting to
''' and restoring from the bin, deleting for good, copy and paste, search, renaming, and the details
''' shown for a selected node. Root nodes start with "Мои сметы" and end with the bin "Корзина".
''' Each node's Tag is a kind letter and a number, with "x" in front for binned items; for tags
''' without the x, Mid(tag, 2) gives the number used in file names. An estimate in a folder is
''' stored as number.0, and one inside an object uses the object's number as its extension; the
''' tests check those files on disk beside the tree.
''' </summary>
Public Class TreeTests
    Private Function Names(ByVal nodes As TreeNodeCollection) As String()
        ' These are the texts of the nodes in tree order, so whole levels can be compared at once.
        Return nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
    End Function

    <Fact>
    Public Sub CreateMakesFoldersObjectsAndEstimatesButNotInTheBin()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim folder As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbP", "Новая папка")
                   ' A second folder of the same name gets a 1 appended. New folders go before the
                   ' bin, which stays last.
                   Estimates.Create(main, main.TreeDB.Nodes(0), "rbP", "Новая папка")
                   Assert.Equal({"Мои сметы", "Новая папка", "Новая папка1", "Корзина"}, Names(main.TreeDB.Nodes))
                   Estimates.Create(main, folder, "rbOb", "Объект")
                   Dim est As TreeNode = Estimates.Create(main, folder, "rbLs", "Смета")
                   ' The object and the estimate are both tagged with number 1, so the two kinds
                   ' are numbered separately.
                   Assert.Equal({"O1", "L1"}, folder.Nodes.Cast(Of TreeNode).Select(Function(n) CStr(n.Tag)).ToArray())
                   Dim ds As New DataSet
                   ' An estimate in a folder is written to the folder's directory as its number
                   ' with the extension .0. It starts with one section, "Новый раздел", with i 1.
                   ds.ReadXml("Est/Новая папка/1.0")
                   Assert.Equal("Новый раздел", ds.Tables("rr").Rows(0)("Rn"))
                   Assert.Equal(1.0, ds.Tables("rr").Rows(0)("i"))
                   ' Nothing is created inside the bin.
                   main.TreeDB.SelectedNode = main.TreeDB.Nodes(3)
                   UI.Answer(Sub(f)
                                 CType(f, frmIns).BtnOkIns.PerformClick()
                             End Sub)
                   UI.Press(main.tBar, main.BtnNew)
                   Assert.Equal(0, main.TreeDB.Nodes(3).Nodes.Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub DeletedEstimateGoesToTheBinAndComesBack()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim est As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета")
                   main.TreeDB.SelectedNode = est
                   UI.Answer(DialogResult.Yes)
                   UI.Press(main.tBar, main.BtnDel)
                   ' After Yes, the estimate leaves the folder, appears in the bin with its Tag
                   ' prefixed by "x", and its file moves to the bin's directory. Restoring
                   ' reverses both.
                   Assert.Equal("Поместить - Смета в корзину?", UI.Messages.Last())
                   Assert.Empty(main.TreeDB.Nodes(0).Nodes)
                   Dim binned As TreeNode = main.TreeDB.Nodes(1).Nodes(0)
                   Assert.Equal("xL1", binned.Tag)
                   Assert.True(File.Exists("Est/Корзина/1.0"))
                   main.TreeDB.SelectedNode = binned
                   UI.Answer(DialogResult.Yes)
                   main.MUnDel.PerformClick()
                   Assert.Equal({"Смета"}, Names(main.TreeDB.Nodes(0).Nodes))
                   Assert.True(File.Exists("Est/Мои сметы/1.0"))
               End Sub)
    End Sub

    <Fact>
    Public Sub RestoreWhoseFileCannotMoveLeavesTheItemInTheBin()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   For Each kind As String In {"rbLs", "rbOb"}
                       main.TreeDB.SelectedNode = Estimates.Create(main, main.TreeDB.Nodes(0), kind, "Удаленная")
                       UI.Answer(DialogResult.Yes)
                       UI.Press(main.tBar, main.BtnDel)
                   Next
                   ' Both bin files are removed so that each restore fails. The message carries
                   ' FileNotFoundException, both nodes stay in the bin, and the bin's info.x keeps
                   ' its two rows.
                   File.Delete("Est/Корзина/1.0")
                   File.Delete("Est/Корзина/1.O")
                   For i As Integer = 0 To 1
                       main.TreeDB.SelectedNode = main.TreeDB.Nodes(1).Nodes(i)
                       UI.Answer(DialogResult.Yes)
                       main.MUnDel.PerformClick()
                       Assert.Contains("FileNotFoundException", UI.Messages.Last())
                   Next
                   Assert.Equal(2, main.TreeDB.Nodes(1).Nodes.Count)
                   Dim ds As New DataSet
                   ds.ReadXml("Est/Корзина/info.x")
                   Assert.Equal(2, ds.Tables(0).Rows.Count)
                   Assert.Empty(main.TreeDB.Nodes(0).Nodes)
               End Sub)
    End Sub

    <Fact>
    Public Sub CopyAndPasteMakesANumberedCopy()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim est As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета")
                   main.TreeDB.SelectedNode = est
                   main.MCopy.PerformClick()
                   main.TreeDB.SelectedNode = main.TreeDB.Nodes(0)
                   UI.Answer(DialogResult.Yes)
                   main.MPaste.PerformClick()
                   ' The pasted copy is prefixed with "(копия) " and its name ends in 2, and the
                   ' new file is 2.0.
                   Assert.Equal({"Смета", "(копия) Смета2"}, Names(main.TreeDB.Nodes(0).Nodes))
                   Assert.True(File.Exists("Est/Мои сметы/2.0"))
               End Sub)
    End Sub

    <Fact>
    Public Sub SearchFindsNodesByBothWordsToTheEnd()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Ремонт кровли")
                   Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Ремонт фасада")
                   UI.Press(main.tBar, main.BtnFind)
                   ' Words match regardless of case, so "ремонт" finds "Ремонт". With the default
                   ' condition both words must occur, so only "Ремонт фасада" matches, and the
                   ' next search reports the end of the list.
                   main.tNaim1.Text = "ремонт"
                   main.tNaim2.Text = "фасад"
                   main.BtnStart.PerformClick()
                   Assert.Equal("Ремонт фасада", main.TreeDB.SelectedNode.Text)
                   main.BtnStart.PerformClick()
                   Assert.Equal("Достигнут конец списка.", UI.Messages.Last())
                   ' With ИЛИ either word finds, and new words start again from the top.
                   main.usl.SelectedIndex = 1
                   main.tNaim1.Text = "кровли"
                   main.BtnStart.PerformClick()
                   Assert.Equal("Ремонт кровли", main.TreeDB.SelectedNode.Text)
                   main.BtnStart.PerformClick()
                   Assert.Equal("Ремонт фасада", main.TreeDB.SelectedNode.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub RecalculationStaysRefused()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   main.mReg.Checked = True
                   Assert.True(main.BtnDo.Visible)
                   ' BtnDo shows once mReg is checked. Pressing it gives the full-version message
                   ' and unchecks mReg again.
                   main.BtnDo.PerformClick()
                   Assert.Equal("Пересчет доступен только в полной версии!", UI.Messages.Last())
                   Assert.False(main.mReg.Checked)
               End Sub)
    End Sub

    <Fact>
    Public Sub RenamingAnEstimateAsksAndWritesTheNewName()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim est As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета")
                   main.TreeDB.SelectedNode = est
                   ' SelectAll and SelectedText replace the whole text, as typing would. Yes to
                   ' the question renames both the node and the Lsm row in 1.0.
                   main.TNaim.SelectAll()
                   main.TNaim.SelectedText = "Ремонт кровли"
                   UI.Answer(DialogResult.Yes)
                   main.BtnOk.PerformClick()
                   Assert.Equal("Переименовать смету?", UI.Messages.Last())
                   Assert.Equal("Ремонт кровли", est.Text)
                   Dim ds As New DataSet
                   ds.ReadXml("Est/Мои сметы/1.0")
                   Assert.Equal("Ремонт кровли", ds.Tables("Lsm").Rows(0)("Naim"))
               End Sub)
    End Sub

    <Fact>
    Public Sub TreeHidesAndShowsAndClosingAsks()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   ' Pushed is set before each press, and TreeDB's visibility follows it.
                   main.BtnTree.Pushed = False
                   UI.Press(main.tBar, main.BtnTree)
                   Assert.False(main.TreeDB.Visible)
                   main.BtnTree.Pushed = True
                   UI.Press(main.tBar, main.BtnTree)
                   Assert.True(main.TreeDB.Visible)
                   ' No at the exit question cancels closing, so the form stays visible.
                   UI.Answer(DialogResult.No)
                   main.Close()
                   Assert.Equal("Завершить работу?", UI.Messages.Last())
                   Assert.True(main.Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub SelectingAnEstimateShowsItsDetails()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   ' Selecting the folder first makes the later selection of the estimate a change
                   ' of node, after which the detail fields show its name, number text, kind,
                   ' region and date.
                   Dim est As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Оборудование школы", 1)
                   main.TreeDB.SelectedNode = main.TreeDB.Nodes(0)
                   main.TreeDB.SelectedNode = est
                   Assert.Equal({"Оборудование школы", "без номера", "Оборудование", "65 - Сахалинская область"}, {main.TNaim.Text, main.TNomer.Text, main.VidLsm.Text, main.Reg.Text})
                   Assert.Equal("январь 2008", main.DT1.Text)
               End Sub)
    End Sub
    <Fact>
    Public Sub DeletingFromTheBinAndAnEmptyFolderIsForGood()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim folder As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbP", "Архив")
                   main.TreeDB.SelectedNode = Estimates.Create(main, folder, "rbLs", "Смета")
                   UI.Answer(DialogResult.Yes)
                   UI.Press(main.tBar, main.BtnDel)
                   ' With the new folder Архив before it, the bin is Nodes(2).
                   Dim bin As TreeNode = main.TreeDB.Nodes(2)
                   main.TreeDB.SelectedNode = bin.Nodes(0)
                   UI.Answer(DialogResult.Yes)
                   ' MDel on a bin item deletes it for good, so the node and Est/Корзина/1.0 are
                   ' gone. The folder, empty by then, is removed along with its directory.
                   main.MDel.PerformClick()
                   Assert.Equal("Вы хотите удалить - Смета из корзины." & vbLf & "Продолжить?", UI.Messages.Last())
                   Assert.Empty(bin.Nodes)
                   Assert.False(File.Exists("Est/Корзина/1.0"))
                   main.TreeDB.SelectedNode = folder
                   UI.Answer(DialogResult.Yes)
                   UI.Press(main.tBar, main.BtnDel)
                   Assert.Equal({"Мои сметы", "Корзина"}, Names(main.TreeDB.Nodes))
                   Assert.False(Directory.Exists("Est/Архив"))
               End Sub)
    End Sub

    <Fact>
    Public Sub AFolderWithContentAndAnEstimateOfAnObjectAreNotDeleted()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim obj As TreeNode = Estimates.ObjectWithTwoEstimates(main)
                   UI.Press(main.tBar, main.BtnClose)
                   main.TreeDB.SelectedNode = obj.Nodes(0)
                   UI.Answer(DialogResult.Yes)
                   UI.Press(main.tBar, main.BtnDel)
                   ' Deleting an estimate that belongs to an object, and deleting a folder that
                   ' holds data, are both refused with a message. Neither the nodes nor the
                   ' directory change.
                   Assert.Equal("Удаление сметы - " & obj.Nodes(0).Text & " невозможно." & vbLf & "Смета используется в объекте", UI.Messages.Last())
                   main.TreeDB.SelectedNode = main.TreeDB.Nodes(0)
                   UI.Press(main.tBar, main.BtnDel)
                   Assert.Equal("Удаление папки - Мои сметы невозможно." & vbLf & "Папка содержит данные!", UI.Messages.Last())
                   Assert.Equal(2, obj.Nodes.Count)
                   Assert.True(Directory.Exists("Est/Мои сметы"))
               End Sub)
    End Sub

    <Fact>
    Public Sub PastedObjectTakesItsEstimatesAndItsEstimatePastesAlone()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim obj As TreeNode = Estimates.ObjectWithTwoEstimates(main)
                   UI.Press(main.tBar, main.BtnClose)
                   main.TreeDB.SelectedNode = obj
                   main.MCopy.PerformClick()
                   main.TreeDB.SelectedNode = main.TreeDB.Nodes(0)
                   UI.Answer(DialogResult.Yes)
                   main.MPaste.PerformClick()
                   ' The pasted object is found by its "(копия) Школа" prefix. Its estimates keep
                   ' the same names, and each file is named by the estimate's number with the
                   ' copy's number as extension.
                   Dim copy As TreeNode = main.TreeDB.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text.StartsWith("(копия) Школа"))
                   Assert.Equal(Names(obj.Nodes), Names(copy.Nodes))
                   For Each est As TreeNode In copy.Nodes
                       ' Mid drops each tag's kind letter, so an estimate tagged L3 in an object
                       ' tagged O2 would be file 3.2.
                       Assert.True(File.Exists("Est/Мои сметы/" & Mid(est.Tag, 2) & "." & Mid(copy.Tag, 2)))
                   Next
                   ' An estimate copied out of an object becomes an estimate of the folder.
                   main.TreeDB.SelectedNode = obj.Nodes(0)
                   main.MCopy.PerformClick()
                   main.TreeDB.SelectedNode = main.TreeDB.Nodes(0)
                   UI.Answer(DialogResult.Yes)
                   main.MPaste.PerformClick()
                   ' Its file therefore ends in .0 instead of carrying the object's number.
                   Dim copiedEstimate As TreeNode = main.TreeDB.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text.StartsWith("(копия) " & obj.Nodes(0).Text))
                   Assert.True(File.Exists("Est/Мои сметы/" & Mid(copiedEstimate.Tag, 2) & ".0"))
               End Sub)
    End Sub
    <Fact>
    Public Sub ObjectComesBackFromTheBinWholeNotByItsEstimates()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim obj As TreeNode = Estimates.ObjectWithTwoEstimates(main)
                   UI.Press(main.tBar, main.BtnClose)
                   Dim estimateNames As String() = Names(obj.Nodes)
                   main.TreeDB.SelectedNode = obj
                   UI.Answer(DialogResult.Yes)
                   UI.Press(main.tBar, main.BtnDel)
                   ' Deleting the object moves it, together with its estimates, into the bin as
                   ' one node.
                   Dim binned As TreeNode = main.TreeDB.Nodes(1).Nodes(0)
                   Assert.Equal(estimateNames, Names(binned.Nodes))
                   main.TreeDB.SelectedNode = binned.Nodes(0)
                   UI.Answer(DialogResult.Yes)
                   ' Restoring one of its estimates is refused with the whole-object message.
                   ' Restoring the object empties the bin and brings back the estimates and their
                   ' files.
                   main.MUnDel.PerformClick()
                   Assert.Equal("Необходимо восстановить весь объект - Школа", UI.Messages.Last())
                   main.TreeDB.SelectedNode = binned
                   UI.Answer(DialogResult.Yes)
                   main.MUnDel.PerformClick()
                   Assert.Empty(main.TreeDB.Nodes(1).Nodes)
                   Dim back As TreeNode = main.TreeDB.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Школа")
                   Assert.Equal(estimateNames, Names(back.Nodes))
                   For Each est As TreeNode In back.Nodes
                       Assert.True(File.Exists("Est/Мои сметы/" & Mid(est.Tag, 2) & "." & Mid(back.Tag, 2)))
                   Next
               End Sub)
    End Sub
    ''' <summary>Holds or releases Shift in Mono's keyboard state, as a user's key press does.</summary>
    Private Sub HoldShift(ByVal down As Boolean)
        ' XplatUIX11 and its static Keyboard field are non-public Mono members reached by
        ' reflection. key_state_table is that keyboard object's byte array of key states, indexed
        ' here by Keys.ShiftKey.
        Dim x11 As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11")
        Dim keyboard As Object = x11.GetField("Keyboard", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        Dim table As Byte() = CType(keyboard.GetType().GetField("key_state_table", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(keyboard), Byte())
        table(Keys.ShiftKey) = If(down, CByte(&H80), CByte(0))
    End Sub

    <Fact>
    Public Sub DeleteWithShiftIsForGood()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   main.TreeDB.SelectedNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета")
                   UI.Answer(DialogResult.Yes)
                   HoldShift(True)
                   ' Finally releases Shift even if the press throws. The keyboard object is
                   ' static, so a held Shift would otherwise carry into later tests.
                   Try
                       UI.Press(main.tBar, main.BtnDel)
                   Finally
                       HoldShift(False)
                   End Try
                   ' With Shift held, the question is the plain delete one. The estimate is gone
                   ' from both the folder and the bin, file included.
                   Assert.Equal("Вы хотите удалить - Смета" & vbLf & "Продолжить?", UI.Messages.Last())
                   Assert.Empty(main.TreeDB.Nodes(0).Nodes)
                   Assert.Empty(main.TreeDB.Nodes(1).Nodes)
                   Assert.False(File.Exists("Est/Мои сметы/1.0"))
               End Sub)
    End Sub
    <Fact>
    Public Sub RenamingAFolderMovesItsDirectoryAndAnEmptyNameIsUndone()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim folder As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbP", "Новая папка")
                   Estimates.Create(main, folder, "rbLs", "Смета")
                   main.TreeDB.SelectedNode = folder
                   main.TNaim.SelectAll()
                   main.TNaim.SelectedText = "Школы"
                   UI.Answer(DialogResult.Yes)
                   main.BtnOk.PerformClick()
                   Assert.Equal("Переименовать папку?", UI.Messages.Last())
                   Assert.Equal("Школы", folder.Text)
                   ' Renaming the folder moves its directory, so the estimate's file is now under
                   ' Est/Школы.
                   Assert.True(File.Exists("Est/Школы/1.0"))
                   Assert.False(Directory.Exists("Est/Новая папка"))
                   main.TNaim.SelectAll()
                   ' An empty name is not applied, and TNaim is set back to "Школы".
                   main.TNaim.SelectedText = ""
                   main.BtnOk.PerformClick()
                   Assert.Equal("Школы", main.TNaim.Text)
               End Sub)
    End Sub
End Class
