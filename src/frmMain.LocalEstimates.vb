' Keeps a local estimate's header, totals and sections consistent and stores them in encrypted XML
' files. Edits typed on the panels go into the first row of mdsSm, where its dn summary rows are
' recalculated. Saving writes mdsSm to its own file and copies the same header into the folder's
' info.x and, for a summary estimate, into its .O file with the widened date span. Each file is
' read with EncryptXml into a dataset built from an .xsd schema, changed through a filtered
' DataView and written back with CryptXml. Every such edit works on the first matching row, so
' that row must already exist.
Option Strict Off
Option Explicit On 
Partial Public Class frmMain
#Region "методы работы с ЛСМ"
	''' <summary>
	''' Saves the open local estimate; boss 0 stores it as "&lt;number&gt;.0" and its info.x row as
	''' Tip 0, while any other value gives the extension ".&lt;boss&gt;" and a Tip 2 row matched on
	''' Ext as well.
	''' </summary>
	Private Sub SaveLsm(ByVal selnode As System.Windows.Forms.TreeNode, ByVal tekfolder As String, ByVal boss As Short)
		Dim tmpds As New DataSet
		' Read before the grid and focus changes below, so the saved type is the one chosen on
		' screen.
		Dim tmpvid As Byte = Vid.SelectedValue
		'Сохраняем грида
		mdsSm.AcceptChanges()
		' Mono's list of sections loses its selection when the view is reset; its position stays.
		Razdel.SelectedIndex = BindingContext(mdvR).Position

		' Saving leaves the grid and the section add, edit and delete commands enabled, even if an
		' earlier step had disabled them.
		If Not DgLsm.Enabled Then
			'с гридом лок. смет. расчетов
			DgLsm.Enabled = True
			BtnDel.Enabled = True
			MDelR.Enabled = True
			MSmDelR.Enabled = True
			BtnNew.Enabled = True
			MNewR.Enabled = True
			MSmNewR.Enabled = True
			BtnEdit.Enabled = True
			MEditR.Enabled = True
			MSmEditR.Enabled = True
		End If
		DgLsm.Focus()


		'если полное зашифровывание
		If boss = 0 Then
			' The number is the tree node's tag without its first character, so a tag "x12" gives
			' the file "12.0".
			CryptXml(mdsSm, fPath & "\" & tekfolder & "\" & Mid(selnode.Tag, 2) & ".0")
		Else
			CryptXml(mdsSm, fPath & "\" & tekfolder & "\" & Mid(selnode.Tag, 2) & "." & boss.ToString)
		End If

		'теперь info.x
		tmpds.ReadXmlSchema(fPath & "\dsFol.xsd")
		' The dataset is filled from info.x, edited, then written back with CryptXml.
		EncryptXml(tmpds, fPath & "\" & tekfolder & "\info.x")

		'Перезаписываем в дереве
		selnode.Text = TNaimLsm.Text

		'Сохраняем в инфо
		Dim mydv As DataView
		mydv = New DataView(tmpds.Tables(0))
		If boss = 0 Then
			' Only the first row matching the filter is updated, and at least one must exist,
			' because indexing an empty view throws.
			mydv.RowFilter = "Tip=" & 0 & " and Nomer=" & Mid(selnode.Tag, 2)
		Else
			mydv.RowFilter = "Tip=" & 2 & " and Nomer=" & Mid(selnode.Tag, 2) & " and Ext=" & boss
		End If
		mydv(0).BeginEdit()
		mydv(0).Item("Naim") = TNaimLsm.Text
		mydv(0).Item("Nomm") = TNomerLsm.Text
		mydv(0).Item("SS") = DT1Lsm.Text
		mydv(0).Item("FS") = DT2Lsm.Text
		mydv(0).Item("Vid") = tmpvid
		' Only the column for the chosen type gets Sum1; for example, Vid 1 and Sum1 "5000" store
		' S1=0, S2=5000 and S3=0.
		mydv(0).Item("S1") = IIf(tmpvid = 0, Sum1.Text, 0)
		mydv(0).Item("S2") = IIf(tmpvid = 1, Sum1.Text, 0)
		mydv(0).Item("S3") = IIf(tmpvid = 2, Sum1.Text, 0)
		' RegSm text starting with "0" resets R.
		If Mid(RegSm.Text, 1, 1) = "0" Then mydv(0).Item("R") = 0
		mydv(0).EndEdit()
		tmpds.AcceptChanges()

		CryptXml(tmpds, fPath & "\" & tekfolder & "\info.x")
    End Sub

    '******************************************************************************
    'Сохраняем суммы в $.0 и info.x Для сводн смет расчета\
    '******************************************************************************
    Private Sub SumOsm(ByVal selnode As System.Windows.Forms.TreeNode, ByVal tekfolder As String)
        ' Updates the summary estimate file whose number is in selnode's tag, using the local
        ' estimate selected in TreeDB as the row to change.
        Dim mydv, smdv As DataView
        Dim tmprow As DataRowView
        Dim mySdv As New DataSet
        Dim tmpds As New DataSet
        tmpds.ReadXmlSchema(fPath & "\dsOsm.xsd")

        'расшифровываем Osm
        EncryptXml(tmpds, fPath & "\" & tekfolder & "\" & Mid(selnode.Tag, 2) & ".O")

        mydv = New DataView(tmpds.Tables("OsmStroki"))
        ' The row is found by the number of the selected tree node, not of selnode, which names
        ' the .O file.
        mydv.RowFilter = "Tip=" & 2 & " and Nomer=" & Mid(TreeDB.SelectedNode.Tag, 2)

        Dim tmpvid As Byte
        tmpvid = Vid.SelectedValue
        mydv(0).BeginEdit()
        'ту строку NumPos и Nim меняем  
        mydv(0).Item("Naim") = TNaimLsm.Text
        mydv(0).Item("Nomm") = TNomerLsm.Text
        mydv(0).Item("Vid") = tmpvid
        mydv(0).Item("SS") = DT1Lsm.Text
        mydv(0).Item("FS") = DT2Lsm.Text
        ' As in SaveLsm, Sum1 lands in only one of the three sum columns, chosen by the type.
        mydv(0).Item("SumSMR") = IIf(tmpvid = 0, Sum1.Text, 0)
        mydv(0).Item("SumOB") = IIf(tmpvid = 1, Sum1.Text, 0)
        mydv(0).Item("SumPR") = IIf(tmpvid = 2, Sum1.Text, 0)
        mydv(0).EndEdit()

		'Берем дату для ОСМ из даты ЛСМ
		Dim ssdate, fsdate As Date
		' With Option Strict Off, the text of the date fields is converted implicitly to Date.
		ssdate = CStr(DT1Lsm.Text)
		fsdate = CStr(DT2Lsm.Text)

		'теперь установим правильные даты для ОСМ и Info
		Dim i As Integer
		'собираем максимальные даты
		For i = 0 To tmpds.Tables("OsmStroki").Rows.Count - 1
			' The row edited above is part of this scan, so the result is the earliest start and
			' the latest finish over all rows.
			If ssdate > CDate(tmpds.Tables("OsmStroki").Rows(i)("SS")) Then
				ssdate = CDate(tmpds.Tables("OsmStroki").Rows(i)("SS"))
			End If
			If fsdate < CDate(tmpds.Tables("OsmStroki").Rows(i)("FS")) Then
				fsdate = CDate(tmpds.Tables("OsmStroki").Rows(i)("FS"))
			End If
		Next
		
        tmpds.Tables(0).Rows(0).BeginEdit()
        ' The "y" format keeps only month and year, so the header spans whole months.
        tmpds.Tables(0).Rows(0).Item("SS") = CStr(ssdate.ToString("y"))
        tmpds.Tables(0).Rows(0).Item("FS") = CStr(fsdate.ToString("y"))
        If Mid(RegSm.Text, 1, 1) = "0" Then tmpds.Tables(0).Rows(0).Item("R") = 0
        tmpds.Tables(0).Rows(0).EndEdit()

        'записываем дн
        mydv = New DataView(tmpds.Tables("dn"))
        mydv.RowFilter = "nsm=" & Mid(TreeDB.SelectedNode.Tag, 2)
        ' Deleted rows leave the view, so the loop ends once this estimate's old dn rows are gone.
        Do While mydv.Count > 0
            mydv(0).Delete()
        Loop

        smdv = New DataView(mdsSm.Tables("dn"))
        For i = 0 To smdv.Count - 1
            ' New rows carry the same nsm as the filter, so they stay in this view; each copy is
            ' also tagged with the estimate's type.
            tmprow = mydv.AddNew
            tmprow.Item("nsm") = Mid(TreeDB.SelectedNode.Tag, 2)
            tmprow.Item("v") = tmpvid
            tmprow.Item("kk") = smdv(i).Item("kk")
            tmprow.Item("kn") = smdv(i).Item("kn")
            tmprow.Item("k") = smdv(i).Item("k")
            tmprow.Item("n") = smdv(i).Item("n")
            tmprow.Item("pr") = smdv(i).Item("pr")
            tmprow.Item("s") = smdv(i).Item("s")
            tmprow.EndEdit()
        Next
        '**********************

        tmpds.AcceptChanges()

        'Зашифровываем
        CryptXml(tmpds, fPath & "\" & tekfolder & "\" & Mid(selnode.Tag, 2) & ".O")

        'теперь info.x
        mySdv.ReadXmlSchema(fPath & "\dsFol.xsd")
        EncryptXml(mySdv, fPath & "\" & tekfolder & "\info.x")

        'Сохраняем в инфо
        mydv = New DataView(mySdv.Tables(0))
        ' The info.x entry of the summary estimate is Tip 1, found by the number in selnode's tag.
        mydv.RowFilter = "Tip=" & 1 & " and Nomer=" & Mid(selnode.Tag, 2)
        mydv(0).BeginEdit()
        mydv(0).Item("SS") = CStr(ssdate.ToString("y"))
        mydv(0).Item("FS") = CStr(fsdate.ToString("y"))
		If Mid(RegSm.Text, 1, 1) = "0" Then mydv(0).Item("R") = 0
		mydv(0).EndEdit()
        mySdv.AcceptChanges()

        CryptXml(mySdv, fPath & "\" & tekfolder & "\info.x")

	End Sub
#End Region
#Region "метод вычисляет некоторые строки СМ"
	''' <summary>
	''' Moves pending edits from the visible panel into the header row of mdsSm and, when sums
	''' change, recalculates the dn summary rows.
	''' </summary>
	Private Sub ZapGL()
		Dim i As Integer
		Dim bloc As Boolean = True
		Dim mydv As DataView

		If PanSm.Visible And (TNaimSm.CanUndo Or TNomerSm.CanUndo) Then
			'Сводная смета
			mdsSm.Tables(0).Rows(0).BeginEdit()
			mdsSm.Tables(0).Rows(0).Item("Naim") = TNaimSm.Text
			mdsSm.Tables(0).Rows(0).Item("Nomer") = TNomerSm.Text
			mdsSm.Tables(0).Rows(0).EndEdit()
			' Clearing undo keeps CanUndo false until the next edit, so unchanged fields are not
			' rewritten.
			TNomerSm.ClearUndo()
			TNaimSm.ClearUndo()
		ElseIf PanLsm.Visible Then
			' The pending cell and the line typed into the grid's new row go into the table first,
			' so that the totals written below count them.
			If DgLsm.CurrentRowIndex <> -1 Then
				' The cell being edited is committed first so that the sums written below include
				' it.
				DgLsm.EndEdit(CurrentColumn(DgLsm), DgLsm.CurrentRowIndex, False)
				DgLsm.CurrentRowIndex = DgLsm.CurrentRowIndex
			End If
			If TNaimLsm.CanUndo Or TNomerLsm.CanUndo Or Vid.SelectedValue <> mdsSm.Tables(0).Rows(0).Item("Vid") Then
				mdsSm.Tables(0).Rows(0).BeginEdit()
				mdsSm.Tables(0).Rows(0).Item("Naim") = TNaimLsm.Text
				mdsSm.Tables(0).Rows(0).Item("Nomer") = TNomerLsm.Text
				mdsSm.Tables(0).Rows(0).Item("Vid") = Vid.SelectedValue
				mdsSm.Tables(0).Rows(0).EndEdit()

				TNomerLsm.ClearUndo()
				TNaimLsm.ClearUndo()
			End If
			' Dates and sums are compared with the text before writing, so a call with no changes
			' leaves the row unedited.
			If mdsSm.Tables(0).Rows(0).Item("SS") <> DT1Lsm.Text Or mdsSm.Tables(0).Rows(0).Item("FS") <> DT2Lsm.Text Then
				mdsSm.Tables(0).Rows(0).BeginEdit()
				mdsSm.Tables(0).Rows(0).Item("SS") = DT1Lsm.Text
				mdsSm.Tables(0).Rows(0).Item("FS") = DT2Lsm.Text
				mdsSm.Tables(0).Rows(0).EndEdit()
			End If
			If mdsSm.Tables(0).Rows(0).Item("S1") <> Sum1.Text Or mdsSm.Tables(0).Rows(0).Item("S2") <> Sum2.Text Or mdsSm.Tables(0).Rows(0).Item("S3") <> Sum3.Text Then
				mdsSm.Tables(0).Rows(0).BeginEdit()
				mdsSm.Tables(0).Rows(0).Item("S1") = Sum1.Text
				mdsSm.Tables(0).Rows(0).Item("S2") = Sum2.Text
				mdsSm.Tables(0).Rows(0).Item("S3") = Sum3.Text
				mdsSm.Tables(0).Rows(0).EndEdit()

				'Заполняем строки в итоге
				Dim dv As DataView
				dv = New DataView(mdsSm.Tables("dn"))
				dv.RowFilter = "kk=0"
				dv(0).BeginEdit()
				' Example: S1=1000 with pr 10 on the kk=0 row gives s=100, so the base s1 becomes
				' 1100.
				dv(0).Item("s") = Math.Round(mdsSm.Tables(0).Rows(0).Item("S1") * dv(0).Item("pr") / 100, 0)
				dv(0).EndEdit()

				Dim s1 As Long
				'Все остальные
				'сборка начала
				s1 = CLng(mdsSm.Tables(0).Rows(0).Item("S1") + dv(0).Item("s"))
				'собираем коэффициенты
				Dim dv1 As New DataView(mdsSm.Tables("dn"))
				' The s values on kk=1 rows are added as they stand, not recalculated; 50 there
				' makes s1=1150.
				dv1.RowFilter = "kk=1"
				For i = 0 To dv1.Count - 1
					s1 += dv1(i).Item("s")
				Next
				'собираем цены до пос НДС
				Dim s2 As Long
				s2 = s1
				'проверяем есть ли цена после НДС
				bloc = False

				mydv = New DataView(mdsSm.Tables("dn"))
				mydv.RowFilter = "kk=2"
				'сортируем чтобы все НДС в конце были
				mydv.Sort = "kn"
				' Ordinary kk=2 rows take pr percent of s1, so pr 2 gives 23 and s2=1173; a k "4"
				' row takes its percent of the running s2, so pr 20 gives 235 and s2 becomes 1408.
				For i = 0 To mydv.Count - 1
					If mydv(i).Item("k") = "4" Then
						s1 = s2
						mydv(i).BeginEdit()
						mydv(i).Item("s") = Math.Round(s1 * mydv(i).Item("pr") / 100, 0)
						mydv(i).EndEdit()
						s2 += mydv(i).Item("s")
						If i <> mydv.Count - 1 Then
							MessageBox.Show("Строка НДС должна быть последней!" & vbCrLf & "Сводный сметный расчет составлен неверно!", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
						End If
					Else
						mydv(i).BeginEdit()
						mydv(i).Item("s") = Math.Round(s1 * mydv(i).Item("pr") / 100, 0)
						mydv(i).EndEdit()
						s2 += mydv(i).Item("s")
					End If
				Next
			End If
			' bloc is still true only when the sums were not recalculated, so the order check
			' above and this one never both run.
			If bloc Then
				mydv = New DataView(mdsSm.Tables("dn"))
				mydv.RowFilter = "kk=2"
				'сортируем чтобы все НДС в конце были
				mydv.Sort = "kn"
				For i = 0 To mydv.Count - 1
					If mydv(i).Item("k") = "4" Then
						If Not i = mydv.Count - 1 Then
							MessageBox.Show("Строка НДС должна быть последней!" & vbCrLf & "Сводный сметный расчет составлен неверно!", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
						End If
					End If
				Next
			End If
			If Mid(RegSm.Text, 1, 1) = "0" Then
				mdsSm.Tables(0).Rows(0).BeginEdit()
				mdsSm.Tables(0).Rows(0).Item("R") = 0
				mdsSm.Tables(0).Rows(0).EndEdit()
			End If
		End If
	End Sub
#End Region
	Private Sub BtnKFSm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnKfSm.Click
		' Disabling the button keeps the dialog from being opened twice while it is showing.
		sender.Enabled = False
		frmK = New frmItog()
        frmK.ShowDialog()
        frmK.Dispose()

		' GetChanges is Nothing when dn has no changes since the last AcceptChanges, so totals are
		' recalculated only after the dialog edits dn.
		If mdsSm.Tables("dn").GetChanges Is Nothing = False Then
			LsmItog(Razdel.SelectedValue)
		End If

		sender.Enabled = True
	End Sub

	Private Sub BtnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnYes.Click
		DgLsm.Enabled = True
		BtnDel.Enabled = True
		MDelR.Enabled = True
		MSmDelR.Enabled = True
		BtnNew.Enabled = True
		MNewR.Enabled = True
		MSmNewR.Enabled = True
		BtnEdit.Enabled = True
		MEditR.Enabled = True
		MSmEditR.Enabled = True

		Dim drspr As DataRow
		Dim drr As DataRowView
		' Parsing the "y" text back drops the day, so these dates mark the start of their months.
		Dim DT1R1, DT2R1 As Date

        DT1R1 = DT1R.Value.ToString("y")
		DT2R1 = DT2R.Value.ToString("y")

		DT1Lsm.Text = DT1R.Value.ToString("y")
		DT2Lsm.Text = DT2R.Value.ToString("y")
		Dim koef1 As Single = 1
		Dim koef2 As Single = 1
		Dim tmpkoef As Single
		Dim tmppr As Single
		Dim tmpr As Byte

		' Coefficients default to 1 when their month is missing; if a month appears twice, the
		' last row wins.
		For Each drspr In mdsSpr.Tables(3).Rows
			If drspr("mes") = DT1R.Value.ToString("y") Then
				koef1 = drspr("koef")
			End If
			If drspr("mes") = DT2R.Value.ToString("y") Then
				koef2 = drspr("koef")
			End If
		Next

		Try
			'находим сумму
			If RNomer.Tag = "Sponser" Then
				drr = mdvR.AddNew
				tmppr = Math.Round((koef1 + koef2) / 2, 3)
				tmpkoef = TKoef.Text
				' tmpr is a Byte, so section numbers must lie from 0 to 255.
				tmpr = RNomer.Text
			Else
				drr = CType(Me.BindingContext(Razdel.DataSource).Current, DataRowView)
				tmppr = drr("i")
				tmpr = drr("R")
				tmpkoef = drr("kr")
				drr.BeginEdit()
			End If

			drr.Item("R") = RNomer.Text
			drr.Item("Rn") = RNaim.Text
			drr.Item("SS") = DT1R.Value.ToString("y")
			drr.Item("FS") = DT2R.Value.ToString("y")
			drr.Item("i") = Math.Round((koef1 + koef2) / 2, 3)
			drr.Item("kr") = TKoef.Text
			drr.EndEdit()
			Dim mydv As DataView
			mydv = New DataView(mdsSm.Tables("sm"))
			mydv.RowFilter = "R=" & tmpr
			Dim i As Short
			If tmpr <> drr.Item("R") Then
				' Changing R moves the row out of the filter, so the loop ends when every row of
				' the old number has been moved.
				Do While mydv.Count > 0
					mydv(0).Item("R") = drr.Item("R")
				Loop
				mydv.RowFilter = "R=" & drr.Item("R")
			End If

			If tmppr <> drr.Item("i") Or tmpkoef <> drr.Item("kr") Then
				For i = 0 To mydv.Count - 1
					mydv(i).BeginEdit()
					mydv(i).Item("i") = drr.Item("i")
					' Example: e2=100, k=2, i=1.05, kr=1.2 give s2=252; e3=50 gives s3=105; e4=10
					' adds 21, so s1=378.
					mydv(i).Item("s2") = mydv(i).Item("e2") * mydv(i).Item("k") * drr.Item("i") * drr.Item("kr")
					mydv(i).Item("s3") = mydv(i).Item("e3") * mydv(i).Item("k") * drr.Item("i")
					mydv(i).Item("kr") = drr.Item("kr")
					mydv(i).EndEdit()

					mydv(i).BeginEdit()
					mydv(i).Item("s1") = CLng(mydv(i).Item("e4") * mydv(i).Item("k") * drr.Item("i")) + mydv(i).Item("s2") + mydv(i).Item("s3")
					mydv(i).EndEdit()
				Next
			End If

			' The estimate's span widens to the earliest start and the latest finish of all
			' sections.
			For i = 0 To mdvR.Count - 1
				If CDate(mdvR(i).Item("SS")) < DT1R1 Then
					DT1Lsm.Text = mdvR(i).Item("SS")
					DT1R1 = CDate(mdvR(i).Item("SS"))
				End If
				If CDate(mdvR(i).Item("FS")) > DT2R1 Then
					DT2Lsm.Text = mdvR(i).Item("FS")
					DT2R1 = CDate(mdvR(i).Item("FS"))
				End If
			Next

			mdsSm.Tables(0).Rows(0).BeginEdit()
			mdsSm.Tables(0).Rows(0).Item("SS") = DT1Lsm.Text
			mdsSm.Tables(0).Rows(0).Item("FS") = DT2Lsm.Text
			mdsSm.Tables(0).Rows(0).EndEdit()
		Catch ex As ConstraintException
			MessageBox.Show("Раздел с таким номером уже есть!" & vbCrLf & "Сохранение невозможно!", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
			drr.CancelEdit()
		Catch ex1 As ArgumentException
			MessageBox.Show("ВНИМАНИЕ! Номер раздела отсутствует," & vbCrLf & "или введен неверно. Сохранение невозможно!", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
			drr.CancelEdit()
		Catch ex2 As Exception
			MessageBox.Show("Невозможно записать раздел!", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
			' The general handler cancels only when an edit is still open.
			If drr.IsEdit Then
				drr.CancelEdit()
			End If
		Finally
            BtnYes.Visible = False
            BtnNo.Visible = False
            RNaim.Visible = False
            RNomer.Visible = False
            TKoef.Visible = False
            LKoef.Visible = False
            LRazdel.Visible = False
            LNaim.Visible = False
            TNamer.Visible = True
            Razdel.Visible = True
			DT1R.Enabled = False
			DT2R.Enabled = False
			' The date pickers are bound to the section list again, so they follow the selected
			' section.
			DT1R.DataBindings.Add(New Binding("Value", mdvR, "SS"))
			DT2R.DataBindings.Add(New Binding("Value", mdvR, "FS"))
			' Clearing the tag means the next confirmation edits a section unless a new one is
			' started again.
			RNomer.Tag = ""
			' Mono's list keeps its items in their old order when a new number moves a section, and
			' loses its selection when refreshed; its position stays.
			CType(BindingContext(mdvR), CurrencyManager).Refresh()
			Razdel.SelectedIndex = BindingContext(mdvR).Position
			' Totals are recalculated for the section that is selected again after the refresh.
			LsmItog(Razdel.SelectedValue)
		End Try
	End Sub

End Class
