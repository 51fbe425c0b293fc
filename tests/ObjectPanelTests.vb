''' <summary>
''' Checks the object panel of the main form on an object that holds two estimates. It covers
''' freeing an estimate from the object, the summary window's totals, the save question on closing,
''' and editing the estimates grid's number cell. Each test runs its body through UI.Run on a main
''' form from UI.NewMain and builds the object with Estimates helpers. It queues the answer to each
''' dialog with UI.Answer before the action that raises that dialog. Results are read back from the
''' mdsSm data set, the tree under TreeDB and the files under Est, such as the folder's info.x and
''' the object's .O file.
''' </summary>
Public Class ObjectPanelTests
    <Fact>
    Public Sub FreedEstimateReturnsToTheFolderOnSaving()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Estimates.ObjectWithTwoEstimates(main)
                   ' Row 0 holds "Общестроительные работы", so freeing it leaves only the other
                   ' estimate in OsmStroki, as the assertion below checks.
                   main.DgSmeta.CurrentRowIndex = 0
                   ' The answer is queued before the press so that the confirmation shown by
                   ' BtnFree is met with Yes.
                   UI.Answer(DialogResult.Yes)
                   UI.Press(main.tBar, main.BtnFree)
                   Assert.Equal({"Оборудование школы"}, main.mdsSm.Tables("OsmStroki").Select().Select(Function(r) CStr(r("Naim"))).ToArray())
                   ' Saving writes the freed estimate back into the folder. Its node's Tag starts
                   ' with "L", its row in the folder's info.x has Tip 0, and its file is named by
                   ' its Nomer with the extension ".0".
                   UI.Press(main.tBar, main.BtnSave)
                   Dim folder As TreeNode = main.TreeDB.Nodes(0)
                   Assert.Contains("Общестроительные работы", folder.Nodes.Cast(Of TreeNode).Where(Function(n) CStr(n.Tag).StartsWith("L")).Select(Function(n) n.Text))
                   Dim info As New DataSet
                   info.ReadXmlSchema("Est/dsFol.xsd")
                   info.ReadXml("Est/Мои сметы/info.x")
                   Dim freed As DataRow = info.Tables(0).Rows.Cast(Of DataRow).Single(Function(r) r("Naim") = "Общестроительные работы")
                   Assert.Equal(0, CInt(freed("Tip")))
                   Assert.True(File.Exists("Est/Мои сметы/" & freed("Nomer").ToString & ".0"))
               End Sub)
    End Sub

    <Fact>
    Public Sub ClickedEstimateIsTheOneFreed()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Estimates.ObjectWithTwoEstimates(main)
                   ' A click on row 1 makes that row current, so this time the second estimate is
                   ' freed and the first one stays.
                   UI.Click(main.DgSmeta, 1, 2)
                   UI.Answer(DialogResult.Yes)
                   UI.Press(main.tBar, main.BtnFree)
                   Assert.Equal({"Общестроительные работы"}, main.mdsSm.Tables("OsmStroki").Select().Select(Function(r) CStr(r("Naim"))).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub SummaryEstimateAddsTheChargesToTheTotals()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Estimates.ObjectWithTwoEstimates(main)
                   For Each dr As DataRow In main.mdsSm.Tables("dn").Rows
                       ' Rows whose v ends in 0 get 100 and the others get 50. With one row of
                       ' each kind, 100 + 50 gives the "150" that frmSvod shows in TIt.
                       dr("s") = If(CInt(dr("v")) Mod 10 = 0, 100, 50)
                   Next
                   Dim total As String = Nothing
                   ' The handler reads the total while frmSvod is open and then closes the form
                   ' itself.
                   UI.Answer(Sub(f)
                                 total = CType(f, frmSvod).TIt.Text
                                 f.Close()
                             End Sub)
                   main.BtnKf.PerformClick()
                   Assert.Equal("150", total)
               End Sub)
    End Sub

    <Fact>
    Public Sub CloseWithChangesAsksAndCancelStays()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Estimates.ObjectWithTwoEstimates(main)
                   main.DgSmeta.CurrentRowIndex = 0
                   UI.Answer(DialogResult.Yes)
                   UI.Press(main.tBar, main.BtnFree)
                   ' Cancel at the save question keeps PanSm open. No then closes it without
                   ' writing, so 1.O still lists both estimates.
                   UI.Answer(DialogResult.Cancel)
                   UI.Press(main.tBar, main.BtnClose)
                   Assert.Equal("Сохранить изменения в объекте?", UI.Messages.Last())
                   Assert.True(main.PanSm.Visible)
                   UI.Answer(DialogResult.No)
                   UI.Press(main.tBar, main.BtnClose)
                   Assert.False(main.PanSm.Visible)
                   Dim ds As New DataSet
                   ds.ReadXml("Est/Мои сметы/1.O")
                   Assert.Equal(2, ds.Tables("OsmStroki").Rows.Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub ClosingRightAfterASaveAsksNothingAndAChangeIsAsked()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim obj As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbOb", "Школа")
                   Estimates.Open(main, obj)
                   main.TNaimSm.Focus()
                   UI.Type(main.TNaimSm, "Школа 2")
                   main.TNomerSm.Focus()
                   UI.Type(main.TNomerSm, "7")
                   ' Nothing is asked on Close because the save left no unsaved change. After a
                   ' new edit to the reopened object, Close asks exactly once.
                   UI.Click(main.tBar, main.BtnSave)
                   UI.Click(main.tBar, main.BtnClose)
                   Assert.Empty(UI.Messages)
                   Assert.False(main.PanSm.Visible)
                   Estimates.Open(main, main.TreeDB.Nodes(0).Nodes(0))
                   main.TNaimSm.Focus()
                   UI.Type(main.TNaimSm, "Школа 3")
                   UI.Answer(DialogResult.No)
                   UI.Click(main.tBar, main.BtnClose)
                   Assert.Equal({"Сохранить изменения в объекте?"}, UI.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub EndAndADigitInTheNumberCellKeepTheEstimateAttached()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim obj As TreeNode = Estimates.ObjectWithTwoEstimates(main)
                   Dim files As String() = Directory.GetFiles("Est/Мои сметы")
                   ' Cell (0, 0) is clicked, and End and a 7 are typed into its editor. The
                   ' directory listing taken before must match the one taken after, so no estimate
                   ' file is added, and the object keeps its rows numbered "1" and "2".
                   UI.Click(main.DgSmeta, 0, 0)
                   UI.Key(main.ActiveControl, Keys.End)
                   UI.Type(main.ActiveControl, "7")
                   UI.Click(main.DgSmeta, 0, 2)
                   ' The toolbar takes the focus and the grid ends the row's edit; the harness loses
                   ' that click, so the save is pressed after it.
                   UI.Click(main.tBar, main.BtnSave)
                   UI.Press(main.tBar, main.BtnSave)
                   Assert.Equal(files, Directory.GetFiles("Est/Мои сметы"))
                   Dim ds As New DataSet
                   ' Mid drops the tag's leading letter, so a tag of "O1" reads the file 1.O.
                   ds.ReadXml("Est/Мои сметы/" & Mid(obj.Tag, 2) & ".O")
                   Assert.Equal({"1", "2"}, ds.Tables("OsmStroki").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Nomer"))).ToArray())
               End Sub)
    End Sub
End Class
