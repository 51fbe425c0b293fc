''' <summary>
''' Checks export and print for an object and for one of its estimates. Export goes through
''' ExportedSheet, which presses BtnEx and reads the file whose path the press writes out. Print
''' goes through Printed, which presses BtnPrint and reads the newest open form's texts and data
''' set. Two tests set the dn charges themselves and compare what frmSvod shows with what the
''' printed data set holds, so both must build the same groups from the same rows.
''' </summary>
Public Class PrintExportTests
    Private Function ExportedSheet(ByVal main As frmMain) As String
        ' Estimates.Output gives what the press writes out, trimmed to the exported file's path.
        ' The button must still be enabled afterwards.
        Dim path As String = Estimates.Output(Sub() UI.Press(main.tBar, main.BtnEx)).Trim()
        Assert.True(main.BtnEx.Enabled)
        Return File.ReadAllText(path)
    End Function

    <Fact>
    Public Sub ExportOfAnObjectListsItsEstimatesAndTotals()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim obj As TreeNode = Estimates.ObjectWithTwoEstimates(main)
                   Assert.True(main.PanSm.Visible)
                   Dim sheet As String = ExportedSheet(main)
                   ' The object's sheet starts with its name and names the region. Each estimate
                   ' sits between tabs, and the total row has two empty leading cells before
                   ' "Итого".
                   Assert.StartsWith("Школа", sheet)
                   Assert.Contains("Регион РФ: 65 - Сахалинская область", sheet)
                   Assert.Contains(vbTab & "Общестроительные работы" & vbTab, sheet)
                   Assert.Contains(vbTab & "Оборудование школы" & vbTab, sheet)
                   Assert.Contains(vbTab & vbTab & "Итого" & vbTab, sheet)
               End Sub)
    End Sub

    <Fact>
    Public Sub ExportOfAnEstimateInsideAnObjectNamesTheObject()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim obj As TreeNode = Estimates.ObjectWithTwoEstimates(main)
                   ' The object is closed first, so its first estimate opens on its own in PanLsm,
                   ' and the sheet then names the object it belongs to.
                   UI.Press(main.tBar, main.BtnClose)
                   Estimates.Open(main, obj.Nodes(0))
                   Assert.True(main.PanLsm.Visible)
                   Dim sheet As String = ExportedSheet(main)
                   Assert.StartsWith("Общестроительные работы", sheet)
                   Assert.Contains("Объект: Школа", sheet)
                   Assert.Contains("Раздел 1. Новый раздел", sheet)
                   Assert.Contains("Итого по смете", sheet)
               End Sub)
    End Sub

    ''' <summary>The stand-in's report window: its texts and the data it was given.</summary>
    Private Function Printed(ByVal main As frmMain, ByRef data As DataSet) As String()
        UI.Press(main.tBar, main.BtnPrint)
        Assert.True(main.BtnPrint.Enabled)
        ' The report is taken as the last open form. Its grid's DataSet is handed back through
        ' data, and the lines of its list box are followed by the window's caption.
        Dim report As Form = Application.OpenForms.Cast(Of Form).Last()
        data = CType(report.Controls.OfType(Of DataGrid).Single().DataSource, DataSet)
        Return report.Controls.OfType(Of ListBox).Single().Items.Cast(Of String).Concat({report.Text}).ToArray()
    End Function

    <Fact>
    Public Sub PrintOfAnEstimateGivesTheReportItsTexts()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim obj As TreeNode = Estimates.ObjectWithTwoEstimates(main)
                   UI.Press(main.tBar, main.BtnClose)
                   Estimates.Open(main, obj.Nodes(0))
                   Dim data As DataSet = Nothing
                   Dim texts As String() = Printed(main, data)
                   ' The last text is the report's caption, which here is the estimate's name. The
                   ' others come from the list box, in order.
                   Assert.Equal({"РСС-2008", "Регион РФ: 65 - Сахалинская область", "Наименование объекта: Школа", "Вид сметы: Подрядные работы", "Общестроительные работы"}, texts)
                   Assert.Equal("Lsm", data.Tables(0).TableName)
               End Sub)
    End Sub

    <Fact>
    Public Sub PrintOfAnObjectGroupsItsChargesByKind()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Estimates.ObjectWithTwoEstimates(main)
                   ' The charge of each estimate, as its totals window would have set it.
                   For Each dr As DataRow In main.mdsSm.Tables("dn").Rows
                       ' These are the same charges as in the summary test: 100 for rows whose v
                       ' ends in 0 and 50 for the rest.
                       dr("s") = If(CInt(dr("v")) Mod 10 = 0, 100, 50)
                   Next
                   Dim data As DataSet = Nothing
                   Dim texts As String() = Printed(main, data)
                   Assert.Equal({"Регион РФ: 65 - Сахалинская область", "Школа"}, texts)
                   Dim dn As DataRow = data.Tables("dn").Rows.Cast(Of DataRow).Single()
                   ' The printed dn table has a single row, named "Отсутствует", which carries
                   ' both sums, 100 and 50, side by side as Long values.
                   Assert.Equal({CObj(0S), 1S, 0S, "Отсутствует", 100L, 50L, 0L}, dn.ItemArray)
               End Sub)
    End Sub

    <Fact>
    Public Sub SummaryAndPrintStartEachBuildingsGroupFromItsOwnSums()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Estimates.ObjectWithTwoEstimates(main, 2)
                   ' Contract works' temporary buildings, then those of other works, as their totals
                   ' windows would have set them: the second group has no column of its own.
                   For Each dr As DataRow In main.mdsSm.Tables("dn").Rows
                       ' Rows whose v ends in 2 are moved to group k 1, named "Промышленные
                       ' здания". Every row also gets the 100 or 50 charge.
                       If CInt(dr("v")) Mod 10 = 2 Then
                           dr("k") = 1
                           dr("n") = "Промышленные здания"
                       End If
                       dr("s") = If(CInt(dr("v")) Mod 10 = 0, 100, 50)
                   Next
                   Dim shown As String() = Nothing
                   UI.Answer(Sub(f)
                                 shown = CType(CType(f, frmSvod).dgVr.DataSource, DataView).Cast(Of DataRowView).Select(Function(r) String.Join(" ", r("n"), r("s0"), r("s1"))).ToArray()
                                 f.Close()
                             End Sub)
                   main.BtnKf.PerformClick()
                   ' The summary window and the printed dn rows with kk 0, ordered by k, must give
                   ' the same lines: 100 and 0 for the first group, and zeros in both columns for
                   ' the moved group.
                   Dim expected As String() = {"Отсутствует 100 0", "Промышленные здания 0 0"}
                   Assert.Equal(expected, shown)
                   Dim data As DataSet = Nothing
                   Printed(main, data)
                   Assert.Equal(expected, data.Tables("dn").Select("kk=0", "k").Select(Function(r) String.Join(" ", r("n"), r("s0"), r("s1"))).ToArray())
               End Sub)
    End Sub
End Class
