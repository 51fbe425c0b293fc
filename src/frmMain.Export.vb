Imports excel = Microsoft.Office.Interop.Excel

Partial Public Class frmMain

    ''' <summary>
    ''' Puts the open estimate or object into a new Excel workbook and shows Excel. ns is the name
    ''' of the object a local estimate belongs to, or empty.
    ''' </summary>
    Private Sub ExportSm(ByVal ds As DataSet, ByVal ns As String)
        ' Excel is started by late binding and stays hidden until the sheet is filled; nothing is
        ' saved, and the user gets the open workbook.
        Dim xl As excel.Application = CreateObject("Excel.Application")
        Dim sh As excel.Worksheet = xl.Workbooks.Add().Worksheets(1)
        ' The header comes from the first row of table 0, so that table must hold at least one
        ' row.
        Dim hd As DataRow = ds.Tables(0).Rows(0)
        Dim r As Integer = 1, c As Integer
        Dim dv As DataView
        Dim cols As String(), heads As String()
        sh.Cells(r, 1).Value = hd("Naim") : r += 1
        sh.Cells(r, 1).Value = "Номер: " & hd("Nomer").ToString : r += 1
        sh.Cells(r, 1).Value = "Период: " & hd("SS").ToString & " - " & hd("FS").ToString : r += 1
        ' The name of table 0 picks the layout: "Lsm" gives sections with line items, and any
        ' other name gives a flat list of object rows.
        If ds.Tables(0).TableName = "Lsm" Then
            sh.Cells(r, 1).Value = "Вид сметы: " & Vid.Text : r += 1
            sh.Cells(r, 1).Value = "Регион РФ: " & RegSm.Text : r += 1
            ' Both statements after Then belong to the If, so the row advances only when an object
            ' name is written.
            If ns <> "" Then sh.Cells(r, 1).Value = "Объект: " & ns : r += 1
            ' cols and heads are parallel: the column named in cols(i) goes under heads(i), in
            ' sheet column i+1.
            cols = New String() {"nom", "p", "n", "izm", "k", "e1", "e2", "e3", "s1", "s2", "s3"}
            heads = New String() {"№", "Обоснование", "Наименование", "Ед.изм.", "Кол-во", "Стоимость", "Работа", "Материалы", "Всего", "Работа", "Материалы"}
            dv = New DataView(ds.Tables("rr"))
            dv.Sort = "R"
            For Each rv As DataRowView In dv
                r += 1
                sh.Cells(r, 1).Value = "Раздел " & rv("R").ToString & ". " & rv("Rn").ToString : r += 1
                PutRow(sh, r, heads)
                ' Only the lines whose R matches this section are written, in nom order.
                For Each lv As DataRowView In New DataView(ds.Tables("sm"), "R=" & rv("R").ToString, "nom", DataViewRowState.CurrentRows)
                    r += 1
                    PutRow(sh, r, Array.ConvertAll(cols, Function(col) lv(col)))
                Next
                r += 1
                sh.Cells(r, 3).Value = "Итого по разделу"
                For c = 1 To 3
                    ' The totals s1–s3 land in columns 9–11, under their own headings; c=1 writes
                    ' Sum(s1) to column 9.
                    sh.Cells(r, c + 8).Value = ds.Tables("sm").Compute("Sum(s" & c & ")", "R=" & rv("R").ToString)
                Next
                r += 1
            Next
            sh.Cells(r, 3).Value = "Итого по смете"
            For c = 1 To 3
                ' An empty filter sums every line of the estimate.
                sh.Cells(r, c + 8).Value = ds.Tables("sm").Compute("Sum(s" & c & ")", "")
            Next
        Else
            ' Adding 2 leaves a blank row before the headings.
            sh.Cells(r, 1).Value = "Регион РФ: " & RegOsm.Text : r += 2
            cols = New String() {"nom", "Nomm", "Naim", "SumSMR", "SumOB", "SumPR", "SS", "FS"}
            heads = New String() {"№", "Номер", "Наименование", "Подряд", "Оборудование", "Прочие", "Начало", "Окончание"}
            PutRow(sh, r, heads)
            dv = New DataView(ds.Tables("OsmStroki"))
            dv.Sort = "nom"
            For Each lv As DataRowView In dv
                r += 1
                PutRow(sh, r, Array.ConvertAll(cols, Function(col) lv(col)))
            Next
            r += 1
            sh.Cells(r, 3).Value = "Итого"
            ' cols(3)–cols(5) are the three sums, and c+1 matches PutRow's placement; cols(3)
            ' "SumSMR" goes to column 4.
            For c = 3 To 5
                sh.Cells(r, c + 1).Value = ds.Tables("OsmStroki").Compute("Sum(" & cols(c) & ")", "")
            Next
        End If
        ' The "dn" rows follow both layouts after a blank row, sorted by kk and then kn.
        r += 1
        dv = New DataView(ds.Tables("dn"))
        dv.Sort = "kk,kn"
        For Each lv As DataRowView In dv
            r += 1
            sh.Cells(r, 3).Value = lv("n")
            sh.Cells(r, 4).Value = lv("pr")
            sh.Cells(r, 5).Value = lv("s")
        Next
        xl.Visible = True
    End Sub

    ''' <summary>Writes the values into row r of the sheet, from its first column on.</summary>
    Private Shared Sub PutRow(ByVal sh As excel.Worksheet, ByVal r As Integer, ByVal values As Object())
        ' The array is zero-based but Excel cells start at 1, so values(0) goes to column 1.
        For c As Integer = 0 To values.Length - 1
            sh.Cells(r, c + 1).Value = values(c)
        Next
    End Sub

End Class
