''' <summary>
''' Drives frmMain's estimate panel through its grid, toolbar and menus, and through the frmItog,
''' frmAddKf and frmSpr windows, then checks the rows of mdsSm, the texts shown and the files
''' written under Est/Мои сметы. Each test runs inside UI.Run on a fresh main form from UI.NewMain
''' and usually creates and opens an estimate with OpenNew before typing lines with TypeLine or
''' TypeCells. Windows and message boxes are answered by handlers queued with UI.Answer before the
''' click that opens them, taken in the order queued. UI.Messages collects the message texts shown,
''' so tests can assert that there were none or check the last one.
''' </summary>
Public Class EstimatePanelTests
    ''' <summary>A new estimate in "Мои сметы", open in its panel.</summary>
    Private Function OpenNew(ByVal main As frmMain) As TreeNode
        ' The estimate goes under the tree's first node; tests later find its saved file in
        ' Est/Мои сметы by the node's Tag without its first character.
        Dim est As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета")
        Estimates.Open(main, est)
        Return est
    End Function

    ''' <summary>Types a line into the section's grid: name, quantity, work and materials.</summary>
    Private Sub TypeLine(ByVal main As frmMain, ByVal row As Integer, ByVal name As String, ByVal k As Double, ByVal e2 As Double, ByVal e3 As Double)
        ' Moving the current cell first and letting the message loop run puts the grid on that row
        ' before values go in through its indexer.
        main.DgLsm.CurrentCell = New DataGridCell(row, 3)
        Application.DoEvents()
        main.DgLsm(row, 3) = name
        ' The name is committed on its own, so the row is in the bound list before the numbers are
        ' written to it.
        main.BindingContext(main.DgLsm.DataSource).EndCurrentEdit()
        ' Column 5 is the quantity column that the grid's table style keys as "k"; the test for a
        ' refused quantity reaches it under that key.
        main.DgLsm(row, 5) = k
        main.DgLsm(row, 7) = e2
        main.DgLsm(row, 8) = e3
        ' The second commit lets the form compute the line's costs and totals, which the tests
        ' read straight after this returns.
        main.BindingContext(main.DgLsm.DataSource).EndCurrentEdit()
    End Sub

    ''' <summary>Types into a line as a user does: a click in its name cell, then each text and Tab.</summary>
    Private Sub TypeCells(ByVal main As frmMain, ByVal row As Integer, ByVal ParamArray texts As String())
        UI.Click(main.DgLsm, row, 3)
        For Each text As String In texts
            ' After the click, ActiveControl is the cell's editor, and Tab moves on to the next
            ' column, so texts fill columns 3, 4, 5 and so on in turn; an empty text only steps
            ' past a cell.
            UI.Type(main.ActiveControl, text)
            UI.Key(main.ActiveControl, Keys.Tab)
        Next
    End Sub

    ''' <summary>The next charges window is answered with the charge named ticked, then Ok.</summary>
    Private Sub AnswerTicking(ByVal charge As String)
        UI.Answer(Sub(f)
                      Dim add As frmAddKf = CType(f, frmAddKf)
                      ' The charge must be listed under exactly this text for the index to point
                      ' at it.
                      Dim item As Integer = add.ChLB.FindStringExact(charge)
                      add.ChLB.SelectedIndex = item
                      add.ChLB.SetItemChecked(item, True)
                      add.BtnOkAdd.PerformClick()
                  End Sub)
    End Sub

    <Fact>
    Public Sub OpenShowsTheEstimateAndHidesTheTree()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim est As TreeNode = OpenNew(main)
                   ' Opened again, it lists each section name once.
                   UI.Press(main.tBar, main.BtnClose)
                   Estimates.Open(main, est)
                   ' Five names after the second open means the list was not filled again on top
                   ' of the first open's items.
                   Assert.Equal(5, main.RNaim.Items.Count)
                   Assert.True(main.PanLsm.Visible)
                   Assert.False(main.TreeDB.Visible)
                   Assert.Equal("Смета", main.TNaimLsm.Text)
                   Assert.Equal("Подрядные работы", main.Vid.Text)
                   Assert.Equal("Новый раздел", main.Razdel.Text)
                   ' A new estimate has no lines, so its total shows as "0".
                   Assert.Equal("0", main.Sum1.Text)
                   Assert.Equal(New Date(2008, 12, 31), main.DT1R.MaxDate)
               End Sub)
    End Sub

    <Fact>
    Public Sub TypedLineIsComputedAndTotalled()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   OpenNew(main)
                   TypeLine(main, 0, "Кладка стен", 2, 100, 50)
                   Dim line As DataRow = main.mdsSm.Tables("sm").Rows(0)
                   ' With quantity 2, work 100 and materials 50: e1 = 100 + 50 = 150, s2 = 2 × 100
                   ' = 200, s3 = 2 × 50 = 100, and s1 = 200 + 100 = 300, numbered 1 in section 1.
                   Assert.Equal({CObj(1S), 1S, 150.0, 200L, 100L, 300L}, {line("nom"), line("R"), line("e1"), line("s2"), line("s3"), line("s1")})
                   Assert.Equal("300", main.Sum1.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub QuantityThatIsNotANumberIsRefusedWhenLeft()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   OpenNew(main)
                   TypeLine(main, 0, "Кладка стен", 2, 100, 50)
                   UI.Click(main.DgLsm, 0, 5)
                   ' The text box belongs to the column style for k, so typing into it goes
                   ' through the same check as a user's edit.
                   Dim box As TextBox = CType(main.DgLsm.TableStyles("sm").GridColumnStyles("k"), DataGridTextBoxColumn).TextBox
                   UI.Type(box, "12abc")
                   UI.Key(box, Keys.Tab)
                   Assert.StartsWith("Значение количества неверно.", UI.Messages.Last())
                   ' The refused text leaves the quantity at the 2 typed by TypeLine.
                   Assert.Equal(2.0, CDbl(main.mdsSm.Tables("sm").Rows(0)("k")))
                   ' A point stands for the decimal comma.
                   UI.Click(main.DgLsm, 0, 5)
                   UI.Type(box, "12.5")
                   UI.Key(box, Keys.Tab)
                   Assert.Equal(12.5, CDbl(main.mdsSm.Tables("sm").Rows(0)("k")))
                   ' Only the refusal of "12abc" produced a message; "12.5" passed without one.
                   Assert.Equal(1, UI.Messages.Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub SecondEstimateOpenedShowsAndSavesItsOwnNameAndKind()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim first As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Общестроительные работы", 0)
                   Dim second As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Оборудование школы", 1)
                   Estimates.Open(main, first)
                   ' Focus is moved into TNomerLsm and away again so the typed number is taken as
                   ' when a user leaves the box.
                   main.TNomerLsm.Focus()
                   UI.Type(main.TNomerLsm, "01")
                   main.TNaimLsm.Focus()
                   UI.Press(main.tBar, main.BtnSave)
                   UI.Press(main.tBar, main.BtnClose)
                   Estimates.Open(main, second)
                   main.TNomerLsm.Focus()
                   main.TNaimLsm.Focus()
                   ' The second estimate must show its own name, no number and its own kind, not
                   ' the "01" typed into the first.
                   Assert.Equal({"Оборудование школы", "без номера", "Оборудование"}, {main.TNaimLsm.Text, main.TNomerLsm.Text, main.Vid.Text})
                   UI.Press(main.tBar, main.BtnSave)
                   Dim ds As New DataSet
                   ' The saved file is named by the node's Tag without its first character, with
                   ' ".0" appended.
                   ds.ReadXml("Est/Мои сметы/" & Mid(CStr(second.Tag), 2) & ".0")
                   Assert.Equal({CObj("Оборудование школы"), "1"}, {ds.Tables("Lsm").Rows(0)("Naim"), ds.Tables("Lsm").Rows(0)("Vid")})
                   ' If the file has a Nomer column at all, it must not hold the first estimate's
                   ' "01".
                   Assert.False(ds.Tables("Lsm").Columns.Contains("Nomer") AndAlso CStr(ds.Tables("Lsm").Rows(0)("Nomer")) = "01")
               End Sub)
    End Sub

    <Fact>
    Public Sub FirstSectionChangeAfterOpeningShowsThatSectionsLines()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim est As TreeNode = OpenNew(main)
                   TypeLine(main, 0, "Кладка стен", 2, 100, 50)
                   UI.Press(main.tBar, main.BtnNew)
                   ' Yes accepts the new section with its default values.
                   main.BtnYes.PerformClick()
                   main.Razdel.SelectedIndex = 1
                   TypeLine(main, 0, "Фундамент", 1, 10, 5)
                   UI.Press(main.tBar, main.BtnSave)
                   UI.Press(main.tBar, main.BtnClose)
                   Estimates.Open(main, est)
                   ' The first section change after reopening must rebind the grid, so only the
                   ' second section's "Фундамент" shows and not section 1's line.
                   main.Razdel.SelectedIndex = 1
                   Assert.Equal({"Фундамент"}, CType(main.DgLsm.DataSource, DataView).Cast(Of DataRowView).Select(Function(r) CStr(r("n"))).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub OtherWorksAreAddedAndTheWindowReopensWithItsBuildings()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   OpenNew(main)
                   TypeLine(main, 0, "Кладка стен", 2, 100, 50)
                   Dim title As String = Nothing
                   ' The totals window is answered first: it picks the second temporary-buildings
                   ' entry, and BtnPr opens the charges window answered next.
                   UI.Answer(Sub(f)
                                 Dim itog As frmItog = CType(f, frmItog)
                                 itog.Vrem.SelectedIndex = 1
                                 itog.BtnPr.Focus()
                                 itog.BtnPr.PerformClick()
                                 itog.BtnOk.PerformClick()
                             End Sub)
                   UI.Answer(Sub(f)
                                 Dim add As frmAddKf = CType(f, frmAddKf)
                                 title = add.Text
                                 add.ChLB.SelectedIndex = 0
                                 add.ChLB.SetItemChecked(0, True)
                                 add.Tkr.Focus()
                                 ' The 500 typed in Tkr becomes the sum of the added charge.
                                 UI.Type(add.Tkr, "500")
                                 add.BtnOkAdd.Focus()
                                 add.BtnOkAdd.PerformClick()
                             End Sub)
                   main.BtnKfSm.PerformClick()
                   ' The window title starts with a space, and the check keeps it.
                   Assert.Equal(" Добавление прочих работ и затрат", title)
                   ' The charge added from this window is the one row stored with kk=1.
                   Dim other As DataRow = main.mdsSm.Tables("dn").Select("kk=1").Single()
                   Assert.Equal(500L, other("s"))
                   ' Opened again, it shows the chosen temporary buildings and closes cleanly.
                   Dim shown As String = Nothing
                   UI.Answer(Sub(f)
                                 shown = CType(f, frmItog).Vrem.Text
                                 CType(f, frmItog).BtnOk.PerformClick()
                             End Sub)
                   main.BtnKfSm.PerformClick()
                   ' Index 1 chosen in the first visit is shown again as "Промышленные здания".
                   Assert.Equal("Промышленные здания", shown)
                   Assert.Empty(UI.Messages)
                   ' No error message and a re-enabled main form show the second visit closed
                   ' without leaving the form locked.
                   Assert.True(main.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub NewSectionTakesTheNextNumberAndItsIndex()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   OpenNew(main)
                   UI.Press(main.tBar, main.BtnNew)
                   ' The first section holds number 1, so the new one is offered 2.
                   Assert.Equal("2", main.RNomer.Text)
                   main.RNaim.SelectedIndex = 1
                   main.DT1R.Value = New Date(2008, 1, 1)
                   main.DT2R.Value = New Date(2008, 3, 1)
                   main.BtnYes.PerformClick()
                   Dim added As DataRow = main.mdsSm.Tables("rr").Rows.Cast(Of DataRow).Single(Function(r) CInt(r("R")) = 2)
                   Assert.Equal("Фундаменты", added("Rn"))
                   ' The precision argument of 3 compares the section's index to three decimal
                   ' places.
                   Assert.Equal(1.01, CDbl(added("i")), 3)
                   ' The estimate's period is written as the sections' months are, and the first
                   ' section keeps its own.
                   Assert.Equal({"январь 2008", "март 2008"}, {main.DT1Lsm.Text, main.DT2Lsm.Text})
                   Dim first As DataRow = main.mdsSm.Tables("rr").Rows.Cast(Of DataRow).Single(Function(r) CInt(r("R")) = 1)
                   Assert.Equal({CObj("январь 2008"), "январь 2008"}, {first("SS"), first("FS")})
                   ' A section number that is taken is refused.
                   main.Razdel.SelectedIndex = 1
                   ' Selecting the new section loads its own end month back into DT2R.
                   Assert.Equal(New Date(2008, 3, 1), main.DT2R.Value)
                   UI.Press(main.tBar, main.BtnEdit)
                   main.RNomer.Text = "1"
                   ' Number 1 belongs to the first section, so the edit is refused with a message.
                   main.BtnYes.PerformClick()
                   Assert.StartsWith("Раздел с таким номером уже есть!", UI.Messages.Last())
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveWritesTheEstimateAndItsTotalIntoTheFolder()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   OpenNew(main)
                   ' Name, unit, quantity, the computed cost, work and materials.
                   TypeCells(main, 0, "Кладка стен", "", "2", "", "100", "50")
                   UI.Press(main.tBar, main.BtnSave)
                   ' Saving leaves S1 and the panel's Sum1 both at the single line's 300.
                   Assert.Equal({"300", "300"}, {main.S1.Text, main.Sum1.Text})
                   UI.Press(main.tBar, main.BtnClose)
                   Assert.Empty(UI.Messages)
                   Dim ds As New DataSet
                   ' The first estimate created in a fresh folder is written as 1.0; its sm table
                   ' holds the lines and Lsm holds the estimate's header with its total.
                   ds.ReadXml("Est/Мои сметы/1.0")
                   Assert.Equal("Кладка стен", ds.Tables("sm").Rows(0)("n"))
                   Assert.Equal("300", ds.Tables("Lsm").Rows(0)("S1"))
                   Dim info As New DataSet
                   ' info.x keeps the folder's list, where the estimate's row carries the same
                   ' total.
                   info.ReadXml("Est/Мои сметы/info.x")
                   Assert.Equal("300", info.Tables(0).Rows(0)("S1"))
               End Sub)
    End Sub

    <Fact>
    Public Sub CloseWithChangesAsksAndCancelStays()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   OpenNew(main)
                   TypeLine(main, 0, "Кладка стен", 2, 100, 50)
                   ' Cancel is queued for the save question, so the panel stays open with its
                   ' changes.
                   UI.Answer(DialogResult.Cancel)
                   UI.Press(main.tBar, main.BtnClose)
                   Assert.Equal("Сохранить изменения в смете?", UI.Messages.Last())
                   Assert.True(main.PanLsm.Visible)
                   UI.Answer(DialogResult.No)
                   UI.Press(main.tBar, main.BtnClose)
                   Assert.False(main.PanLsm.Visible)
                   Dim ds As New DataSet
                   ds.ReadXml("Est/Мои сметы/1.0")
                   ' After No, nothing was saved, so the file has no table of lines.
                   Assert.False(ds.Tables.Contains("sm"))
               End Sub)
    End Sub

    <Fact>
    Public Sub TotalsWindowOpenedAgainShowsTheFirstItemsBuildingsAndTotal()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   OpenNew(main)
                   TypeLine(main, 0, "Кладка", 10, 500, 200)
                   UI.Answer(Sub(f)
                                 CType(f, frmItog).Vrem.SelectedIndex = 0
                                 CType(f, frmItog).BtnOk.PerformClick()
                             End Sub)
                   main.BtnKfSm.PerformClick()
                   Dim shown As String() = Nothing
                   UI.Answer(Sub(f)
                                 Dim itog As frmItog = CType(f, frmItog)
                                 shown = {itog.Vrem.Text, itog.ProcVr.Text, itog.SumVR.Text, itog.TItVr.Text, itog.TIt.Text}
                                 itog.BtnOk.PerformClick()
                             End Sub)
                   main.BtnKfSm.PerformClick()
                   Assert.Equal({"Жилые и общественные здания", "1,8", "126", "7126", "7126"}, shown)
               End Sub)
    End Sub

    <Fact>
    Public Sub TotalsWindowAddsTemporaryBuildingsAndVatIntoTheCharges()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   OpenNew(main)
                   TypeLine(main, 0, "Кладка стен", 2, 100, 50)
                   Dim total As String = Nothing
                   ' The totals window takes the first queued answer; BtnDop inside it opens the
                   ' charges window, which takes the one from AnswerTicking queued after it.
                   UI.Answer(Sub(f)
                                 Dim itog As frmItog = CType(f, frmItog)
                                 itog.Vrem.SelectedIndex = 0
                                 itog.BtnDop.PerformClick()
                                 total = itog.TIt.Text
                                 ' OK's handler is called by name on the window.
                                 UI.Handle(itog, "BtnOk_Click")
                             End Sub)
                   AnswerTicking("НДС")
                   main.BtnKfSm.PerformClick()
                   ' 300 with 1.8 % for temporary buildings is 305, and 18 % VAT on it 55 more.
                   Assert.Equal("360", total)
                   Dim dn As DataRow() = main.mdsSm.Tables("dn").Select("", "kk")
                   ' Rows sorted by kk: the temporary buildings row at 1.8 % of 300 = 5.4 is
                   ' stored as 5, and the VAT row at 18 % of 305 = 54.9 as 55.
                   Assert.Equal({CObj(0S), 1S, "Жилые и общественные здания", 1.8, 5L}, {dn(0)("kk"), dn(0)("k"), dn(0)("n"), dn(0)("pr"), dn(0)("s")})
                   Assert.Equal({CObj(2S), 4S, "НДС", 18.0, 55L}, {dn(1)("kk"), dn(1)("k"), dn(1)("n"), dn(1)("pr"), dn(1)("s")})
               End Sub)
    End Sub
    <Fact>
    Public Sub DeletingSectionsRemovesTheirLinesAndResetsTheLast()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   OpenNew(main)
                   TypeLine(main, 0, "Кладка стен", 2, 100, 50)
                   UI.Press(main.tBar, main.BtnNew)
                   main.RNaim.SelectedIndex = 1
                   main.BtnYes.PerformClick()
                   ' Section numbers are Short, so the selected value is given as 2S.
                   main.Razdel.SelectedValue = 2S
                   TypeLine(main, 0, "Бетонирование", 1, 10, 0)
                   main.Razdel.SelectedValue = 1S
                   UI.Answer(DialogResult.Yes)
                   ' Yes confirms deleting the selected section 1 together with its line.
                   main.MDelR.PerformClick()
                   ' Select("") skips deleted rows, so both lists show only what remains.
                   Dim sections As Func(Of String()) = Function() main.mdsSm.Tables("rr").Select("").Select(Function(r) String.Join(" ", r("R"), r("Rn"))).ToArray()
                   Dim lines As Func(Of String()) = Function() main.mdsSm.Tables("sm").Select("").Select(Function(r) CStr(r("n"))).ToArray()
                   Assert.Equal({"2 Фундаменты"}, sections())
                   Assert.Equal({"Бетонирование"}, lines())
                   ' The last section is reset instead of deleted.
                   UI.Answer(DialogResult.Yes)
                   main.MSmDelR.PerformClick()
                   Assert.Equal({"1 Новый раздел"}, sections())
                   Assert.Empty(lines())
               End Sub)
    End Sub

    <Fact>
    Public Sub InsertedLineMovesTheNumbersAboveAndRenumberingClosesGaps()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   OpenNew(main)
                   TypeLine(main, 0, "Кладка стен", 2, 100, 50)
                   TypeLine(main, 1, "Штукатурка", 1, 10, 5)
                   main.DgLsm.CurrentRowIndex = 0
                   ' The inserted line takes number 2 and the line that had 2 moves up to 3.
                   main.MSmIns.PerformClick()
                   Dim numbers As Func(Of String()) = Function() main.mdsSm.Tables("sm").Select("", "nom").Select(Function(r) String.Join(" ", r("nom"), r("n"))).ToArray()
                   Assert.Equal({"1 Кладка стен", "2 ", "3 Штукатурка"}, numbers())
                   ' Column 1 holds the line number; setting the third row to 7 opens a gap that
                   ' renumbering must close back to 3.
                   main.DgLsm(2, 1) = 7
                   main.BindingContext(main.DgLsm.DataSource).EndCurrentEdit()
                   main.MSmNom.PerformClick()
                   Assert.Equal({"1 Кладка стен", "2 ", "3 Штукатурка"}, numbers())
               End Sub)
    End Sub
    <Fact>
    Public Sub TotalsWindowMenuAddsAndDeletesACharge()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   OpenNew(main)
                   TypeLine(main, 0, "Кладка стен", 2, 100, 50)
                   Dim totals As New List(Of String)
                   ' Inside the totals window, MAdd2 opens the charges window answered below, and
                   ' the Yes queued next confirms MDel2's delete question.
                   UI.Answer(Sub(f)
                                 Dim itog As frmItog = CType(f, frmItog)
                                 itog.MAdd2.PerformClick()
                                 totals.Add(itog.TIt.Text)
                                 itog.dgDop.CurrentRowIndex = 0
                                 UI.Answer(DialogResult.Yes)
                                 itog.MDel2.PerformClick()
                                 totals.Add(itog.TIt.Text)
                                 UI.Handle(itog, "BtnOk_Click")
                             End Sub)
                   UI.Answer(Sub(f)
                                 Dim add As frmAddKf = CType(f, frmAddKf)
                                 add.ChLB.SelectedIndex = 0
                                 add.ChLB.SetItemChecked(0, True)
                                 add.BtnOkAdd.PerformClick()
                             End Sub)
                   main.BtnKfSm.PerformClick()
                   Assert.Equal("Удалить выделенные записи?", UI.Messages.Last())
                   Assert.NotEqual("300", totals(0))
                   ' The added charge raised the total above 300, and deleting it brings it back.
                   Assert.Equal("300", totals(1))
               End Sub)
    End Sub
    <Fact>
    Public Sub EditedSectionRenumbersAndRecomputesItsLines()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   OpenNew(main)
                   TypeLine(main, 0, "Кладка стен", 2, 100, 50)
                   UI.Press(main.tBar, main.BtnNew)
                   main.BtnYes.PerformClick()
                   main.Razdel.SelectedIndex = 1
                   TypeLine(main, 0, "Фундамент", 1, 10, 5)
                   main.Razdel.SelectedIndex = 0
                   UI.Press(main.tBar, main.BtnEdit)
                   main.RNomer.Text = "3"
                   ' The factor is typed with a decimal comma.
                   main.TKoef.Text = "1,5"
                   main.BtnYes.PerformClick()
                   Dim line As DataRow = main.mdsSm.Tables("sm").Rows(0)
                   ' The section's new number 3 reaches the line, and factor 1.5 scales work only:
                   ' s2 = 2 × 100 × 1.5 = 300, s3 stays 100, s1 = 400.
                   Assert.Equal({CObj(3S), 1.5, 300L, 100L, 400L}, {line("R"), line("kr"), line("s2"), line("s3"), line("s1")})
                   ' The list item with the renumbered section's name shows its lines.
                   main.Razdel.SelectedIndex = Enumerable.Range(0, 2).Single(Function(i) main.Razdel.GetItemText(main.Razdel.Items(i)) = "Новый раздел")
                   Assert.Equal({"Кладка стен"}, CType(main.DgLsm.DataSource, DataView).Cast(Of DataRowView).Select(Function(r) CStr(r("n"))).ToArray())
               End Sub)
    End Sub
    <Fact>
    Public Sub VatLineThatIsNotLastIsWarnedAboutOnClosing()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   OpenNew(main)
                   TypeLine(main, 0, "Кладка стен", 2, 100, 50)
                   UI.Answer(Sub(f)
                                 Dim itog As frmItog = CType(f, frmItog)
                                 For Each charge As String In {"НДС", "Непредвиденные"}
                                     ' Each charges window is answered just before the BtnDop
                                     ' click that opens it; items are matched by how their text
                                     ' begins.
                                     UI.Answer(Sub(a)
                                                   Dim add As frmAddKf = CType(a, frmAddKf)
                                                   Dim item As Integer = Enumerable.Range(0, add.ChLB.Items.Count).First(Function(i) add.ChLB.GetItemText(add.ChLB.Items(i)).StartsWith(charge))
                                                   add.ChLB.SelectedIndex = item
                                                   add.ChLB.SetItemChecked(item, True)
                                                   add.BtnOkAdd.PerformClick()
                                               End Sub)
                                     itog.BtnDop.PerformClick()
                                 Next
                                 UI.Handle(itog, "BtnOk_Click")
                             End Sub)
                   main.BtnKfSm.PerformClick()
                   ' VAT added before "Непредвиденные" is not last, and closing the totals window
                   ' warns about it.
                   Assert.StartsWith("Строка НДС должна быть последней!", UI.Messages.Last())
               End Sub)
    End Sub
    <Fact>
    Public Sub SavingAnEstimateOfAnObjectUpdatesTheObjectsLine()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   ' The helper leaves an estimate open, so it is closed before the object's
                   ' estimate is opened from its node.
                   Dim obj As TreeNode = Estimates.ObjectWithTwoEstimates(main)
                   UI.Press(main.tBar, main.BtnClose)
                   Dim est As TreeNode = obj.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Общестроительные работы")
                   Estimates.Open(main, est)
                   TypeLine(main, 0, "Кладка стен", 2, 100, 50)
                   UI.Press(main.tBar, main.BtnSave)
                   Dim ds As New DataSet
                   ' The object's own file is named like an estimate's, but ends in ".O".
                   ds.ReadXml("Est/Мои сметы/" & Mid(obj.Tag, 2) & ".O")
                   Dim line As DataRow = ds.Tables("OsmStroki").Select("Naim='Общестроительные работы'").Single()
                   ' The saved estimate's 300 goes into the object's line for it, with SumOB left
                   ' at 0.
                   Assert.Equal({"300", "0"}, {CStr(line("SumSMR")), CStr(line("SumOB"))})
               End Sub)
    End Sub

    <Fact>
    Public Sub ClosingRightAfterASaveAsksNothing()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   OpenNew(main)
                   main.TNaimLsm.Focus()
                   UI.Type(main.TNaimLsm, "Смета 2")
                   UI.Click(main.tBar, main.BtnSave)
                   UI.Click(main.tBar, main.BtnClose)
                   ' Right after a save there is nothing to ask on closing.
                   Assert.Empty(UI.Messages)
                   Assert.False(main.PanLsm.Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub SectionStaysSelectedAfterOkAndSaveAndTakesTheInsertedLine()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   OpenNew(main)
                   TypeCells(main, 0, "Кладка стен", "", "2", "", "100", "50")
                   UI.Click(main.tBar, main.BtnNew)
                   main.BtnYes.PerformClick()
                   Assert.Equal("Новый раздел", main.Razdel.Text)
                   UI.Click(main.tBar, main.BtnSave)
                   ' Saving keeps section 1 selected instead of moving to the section just added.
                   Assert.Equal(1S, main.Razdel.SelectedValue)
                   Dim lines As DataView = CType(main.DgLsm.DataSource, DataView)
                   Dim count As Integer = lines.Count
                   UI.Click(main.DgLsm, 0, 3)
                   main.MSmIns.PerformClick()
                   ' The insert adds to the lines of the section the grid shows.
                   Assert.Equal(count + 1, lines.Count)
               End Sub)
    End Sub

    ''' <summary>The control as it shows on the screen.</summary>
    Private Function Shot(ByVal c As Control) As Byte()
        ' Pending painting is let through first, since CopyFromScreen takes whatever pixels are on
        ' screen at the control's place.
        Application.DoEvents()
        Using bmp As New Drawing.Bitmap(c.Width, c.Height), g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp), png As New MemoryStream
            g.CopyFromScreen(c.PointToScreen(Drawing.Point.Empty), Drawing.Point.Empty, c.Size)
            bmp.Save(png, Drawing.Imaging.ImageFormat.Png)
            ' The array is taken before Using disposes the stream, bitmap and graphics.
            Return png.ToArray()
        End Using
    End Function

    <Fact>
    Public Sub ClickedSectionShowsItsOwnLinesBesideOneOfEqualLength()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim est As TreeNode = OpenNew(main)
                   TypeCells(main, 0, "Кладка стен", "", "2", "", "100", "50")
                   UI.Click(main.tBar, main.BtnNew)
                   main.BtnYes.PerformClick()
                   ' The second item's rectangle is taken once and used for both clicks on it.
                   Dim second As Drawing.Rectangle = main.Razdel.GetItemRectangle(1)
                   UI.ClickAt(main.Razdel, second.X + 5, second.Y + 5)
                   TypeCells(main, 0, "Фундамент", "", "1", "", "10", "5")
                   UI.Click(main.tBar, main.BtnSave)
                   UI.Click(main.tBar, main.BtnClose)
                   Estimates.Open(main, est)
                   ' The grid on the screen changes with the section, as the lines it holds do.
                   Dim first As Byte() = Shot(main.DgLsm)
                   UI.ClickAt(main.Razdel, second.X + 5, second.Y + 5)
                   Assert.NotEqual(first, Shot(main.DgLsm))
               End Sub)
    End Sub
    <Fact>
    Public Sub SecondEstimateShowsNoCellEditorOrNameOfTheFirst()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim first As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета А")
                   Dim second As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета Б")
                   Estimates.Open(main, first)
                   TypeCells(main, 0, "Первая строка")
                   TypeCells(main, 1, "Вторая строка")
                   UI.Click(main.DgLsm, 0, 3)
                   UI.Press(main.tBar, main.BtnSave)
                   UI.Press(main.tBar, main.BtnClose)
                   ' The click on the tree takes the focus from the closed panel's grid.
                   UI.ClickOn(main.TreeDB, second.Bounds.X + 5, second.Bounds.Y + 5)
                   UI.Click(main.tBar, main.BtnOpen)
                   Application.DoEvents()
                   Assert.Equal("Смета Б", main.TNaimLsm.Text)
                   ' No visible cell editor may still hold text from the first estimate's grid.
                   Assert.Empty(main.DgLsm.Controls.OfType(Of TextBox)().Where(Function(b) b.Visible AndAlso b.Text <> ""))
                   Assert.Equal("", main.TNamer.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub HomeAndADigitInTheTotalsWindowMoveNoLineToAnotherGrid()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   OpenNew(main)
                   TypeLine(main, 0, "Кладка стен", 2, 100, 50)
                   UI.Answer(Sub(f)
                                 Dim itog As frmItog = CType(f, frmItog)
                                 UI.Answer(Sub(a)
                                               Dim add As frmAddKf = CType(a, frmAddKf)
                                               For i As Integer = 0 To 1
                                                   add.ChLB.SelectedIndex = i
                                                   add.ChLB.SetItemChecked(i, True)
                                               Next
                                               add.BtnOkAdd.PerformClick()
                                           End Sub)
                                 ' MAdd adds the two charges ticked in the inner answer, both with
                                 ' kk=1.
                                 itog.MAdd.PerformClick()
                                 UI.Click(itog.dgPr, 1, 1)
                                 ' Home and a digit are typed into the second line's cell, and the
                                 ' click on the first line commits the edit.
                                 UI.Key(itog.ActiveControl, Keys.Home)
                                 UI.Type(itog.ActiveControl, "2")
                                 UI.Click(itog.dgPr, 0, 1)
                                 itog.BtnOk.PerformClick()
                             End Sub)
                   main.BtnKfSm.PerformClick()
                   ' Both charges must still be kk=1 lines.
                   Assert.Equal(2, main.mdsSm.Tables("dn").Select("kk=1").Length)
               End Sub)
    End Sub

    <Fact>
    Public Sub ClosingTheProgramKeepsTheNamesTypedInTheGrid()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim est As TreeNode = OpenNew(main)
                   TypeCells(main, 0, "Кладка", "м2", "100")
                   UI.Answer(DialogResult.No)
                   main.Close()
                   ' After the close answered No, the typed name is still in the grid.
                   Assert.Equal("Кладка", main.DgLsm(0, 3))
                   ' A line renamed in the grid is saved with its new name.
                   TypeCells(main, 0, "Газон")
                   UI.Answer(DialogResult.Yes)
                   ' The second close asks twice, and both are answered Yes so the renamed line is
                   ' saved.
                   UI.Answer(DialogResult.Yes)
                   main.Close()
                   Dim ds As New DataSet
                   ds.ReadXml("Est/Мои сметы/" & Mid(CStr(est.Tag), 2) & ".0")
                   ' Only rows with a non-zero nom are compared, and the one left must have the
                   ' new name.
                   Assert.Equal({"Газон"}, ds.Tables("sm").Rows.Cast(Of DataRow).Where(Function(r) CStr(r("nom")) <> "0").Select(Function(r) CStr(r("n"))).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub HomeAndDigitsInTheNewLineChangeNoLinesKind()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim est As TreeNode = OpenNew(main)
                   TypeCells(main, 0, "Кладка", "м2", "10")
                   ' The quantity cell of the empty row below the typed line is edited with Home,
                   ' "12" and Enter.
                   UI.Click(main.DgLsm, 1, 5)
                   UI.Key(main.ActiveControl, Keys.Home)
                   UI.Type(main.ActiveControl, "12")
                   UI.Key(main.ActiveControl, Keys.Enter)
                   UI.Click(main.tBar, main.BtnSave)
                   Dim ds As New DataSet
                   ds.ReadXml("Est/Мои сметы/" & Mid(CStr(est.Tag), 2) & ".0")
                   ' Only the typed line is saved with a non-zero nom, and its m stays 0.
                   Assert.Equal({"Кладка 0"}, ds.Tables("sm").Rows.Cast(Of DataRow).Where(Function(r) CStr(r("nom")) <> "0").Select(Function(r) r("n") & " " & r("m")).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub ListRowTypedWithoutAPercentCountsAsZeroInTheTotalsWindow()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   ' A name typed into each list's new row, its % left as the 0,00 shown, then Ok.
                   For Each item As MenuItem In {main.MenuVrem, main.MenuRezerv}
                       UI.Answer(Sub(f)
                                     Dim spr As frmSpr = CType(f, frmSpr)
                                     ' A row index equal to the list's count is the grid's new
                                     ' row; the click on row 0 commits the typed name.
                                     UI.Click(spr.dg, CType(spr.dg.DataSource, DataView).Count, 1)
                                     UI.Type(spr.ActiveControl, "Без процента")
                                     UI.Click(spr.dg, 0, 1)
                                     spr.BtnOk.Focus()
                                     spr.BtnOk.PerformClick()
                                 End Sub)
                       item.PerformClick()
                   Next
                   Dim est As TreeNode = OpenNew(main)
                   TypeLine(main, 0, "Кладка стен", 2, 100, 50)
                   Dim shown As String() = Nothing
                   UI.Answer(Sub(f)
                                 Dim itog As frmItog = CType(f, frmItog)
                                 itog.Vrem.SelectedIndex = itog.Vrem.FindStringExact("Без процента")
                                 ' Queued inside the handler so it answers the charges window that
                                 ' BtnDop opens next.
                                 AnswerTicking("Без процента")
                                 itog.BtnDop.PerformClick()
                                 shown = {itog.ProcVr.Text, itog.SumVR.Text, itog.TIt.Text}
                                 UI.Handle(itog, "BtnOk_Click")
                             End Sub)
                   main.BtnKfSm.PerformClick()
                   ' The row saved without a percent counts as 0 %, so the total stays the lines'
                   ' 300.
                   Assert.Equal({"0", "0", "300"}, shown)
                   UI.Press(main.tBar, main.BtnSave)
                   UI.Press(main.tBar, main.BtnClose)
                   Estimates.Open(main, est)
                   UI.Answer(Sub(f)
                                 Dim itog As frmItog = CType(f, frmItog)
                                 shown = {itog.Vrem.Text, itog.dgDop(0, 3), itog.TIt.Text}
                                 itog.BtnOk.PerformClick()
                             End Sub)
                   main.BtnKfSm.PerformClick()
                   ' Reopened, the window shows the same entry and charge and the same total, with
                   ' no message.
                   Assert.Equal({"Без процента", "Без процента", "300"}, shown)
                   Assert.Empty(UI.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub TotalsWindowTakesASumTypedAsZero()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   OpenNew(main)
                   TypeLine(main, 0, "Кладка стен", 2, 100, 50)
                   Dim totals As New List(Of String)
                   UI.Answer(Sub(f)
                                 Dim itog As frmItog = CType(f, frmItog)
                                 UI.Answer(Sub(a)
                                               Dim add As frmAddKf = CType(a, frmAddKf)
                                               add.ChLB.SelectedIndex = 0
                                               add.ChLB.SetItemChecked(0, True)
                                               add.Tkr.Focus()
                                               UI.Type(add.Tkr, "500")
                                               add.BtnOkAdd.Focus()
                                               add.BtnOkAdd.PerformClick()
                                           End Sub)
                                 itog.MAdd.PerformClick()
                                 totals.Add(itog.TIt.Text)
                                 UI.Click(itog.dgPr, 0, 4)
                                 ' End and three Backspaces erase the "500" in the sum cell before
                                 ' "0" is typed; the click on column 3 commits it.
                                 UI.Key(itog.ActiveControl, Keys.End)
                                 For i As Integer = 1 To 3
                                     UI.Key(itog.ActiveControl, Keys.Back)
                                 Next
                                 UI.Type(itog.ActiveControl, "0")
                                 UI.Click(itog.dgPr, 0, 3)
                                 totals.Add(itog.TIt.Text)
                                 itog.BtnOk.PerformClick()
                             End Sub)
                   main.BtnKfSm.PerformClick()
                   ' 300 + 500 = 800 with the charge, then 300 once its sum is 0.
                   Assert.Equal({"800", "300"}, totals.ToArray())
                   Assert.Equal(0L, main.mdsSm.Tables("dn").Select("kk=1").Single()("s"))
                   Assert.Empty(UI.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub TotalsWindowOfAnEstimateWithoutTemporaryBuildingsSaysSoAndCloses()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim est As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета")
                   Dim file As String = "Est/Мои сметы/" & Mid(CStr(est.Tag), 2) & ".0"
                   Dim ds As New DataSet
                   ds.ReadXml(file)
                   ' The file is saved again with its charges table empty before the estimate is
                   ' opened.
                   ds.Tables("dn").Rows.Clear()
                   ds.WriteXml(file)
                   Estimates.Open(main, est)
                   UI.Answer(Sub(f) CType(f, frmItog).BtnOk.PerformClick())
                   main.BtnKfSm.PerformClick()
                   ' The totals window reports the missing data as its only message.
                   Assert.Equal({"Произошла ошибка." & vbLf & "Данные отсутствуют."}, UI.Messages.ToArray())
                   ' GetChanges returns Nothing, so the charges table was left unchanged.
                   Assert.Null(main.mdsSm.Tables("dn").GetChanges())
               End Sub)
    End Sub
End Class
