''' <summary>
''' Dialog that lists the entries of one reference table, SprRezerv or SprDop, that frmK's grid does
''' not already hold, and lets the user check them and enter a value for the current entry. The
''' rezerv field picks the table when the dialog is made. A check writes "0" into the row's added
''' column v and an uncheck writes "". OK hands the whole view to the caller through ResultValue and
''' hides the form, so it can still be read.
''' </summary>
Public Class frmAddKf
    Private moResultValue As Object
    Private dv As DataView
    Private dsSpr As New DataSet
    ' Read as the dialog is made: while it is shown, Mono reports every control of frmK as
    ' disabled. A disabled BtnDop selects the SprRezerv list, otherwise SprDop.
    Private ReadOnly rezerv As Boolean = Not frmK.BtnDop.Enabled

#Region "Methods"
    Public Property ResultValue() As Object
        Get
            Return moResultValue
        End Get
        Set(ByVal Value As Object)
            moResultValue = Value
        End Set
    End Property
#End Region

    Private Sub BtnEscAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEscAdd.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub BtnOkAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOkAdd.Click
        ' With nothing checked the dialog ends as Cancel, and ResultValue stays unset.
        If ChLB.CheckedItems.Count > 0 Then
            Me.DialogResult = DialogResult.OK
            ResultValue = dv
            Me.Hide()
        Else
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub frmAddKf_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dc As DataColumn
        dsSpr.Clear()
        dsSpr.ReadXmlSchema(fPath & "\dsSpr.xsd")
        If rezerv Then
            EncryptXml(dsSpr, fPath & "\SprRezerv.x")
            Me.Text = " Добавление дополнительных начислений"
        Else
            EncryptXml(dsSpr, fPath & "\SprDop.x")
            Me.Text = " Добавление прочих работ и затрат"
        End If
        ' Column v is added here, after loading, to mark checked rows. SprDop also gets an Int64
        ' column s with default 0, which holds the cost entered in Tkr.
        dc = New DataColumn()
        dc.ColumnName = "v"
        dc.DataType = System.Type.GetType("System.String")
        If rezerv Then
            dsSpr.Tables("SprRezerv").Columns.Add(dc)
            dv = New DataView(dsSpr.Tables("SprRezerv"))
        Else
            dsSpr.Tables("SprDop").Columns.Add(dc)
            dc = New DataColumn()
            dc.ColumnName = "s"
            dc.DefaultValue = 0
            dc.DataType = System.Type.GetType("System.Int64")
            dsSpr.Tables("SprDop").Columns.Add(dc)
            dv = New DataView(dsSpr.Tables("SprDop"))
        End If

        ' The grid shown in frmK for the same kind of entry, whose rows say which codes are
        ' already taken.
        Dim dt2 As DataView
        If rezerv Then
            dt2 = frmK.dgDop.DataSource
        Else
            dt2 = frmK.dgPr.DataSource
        End If

        ' Each grid row deletes the first list row with the same code. For example, a grid row
        ' with k = "5" removes the SprDop row whose Kod is "5", so only codes not yet added stay
        ' in the list.
        Dim i As Integer
        For i = 0 To dt2.Count - 1
            If rezerv Then
                dv.RowFilter = "NomerRezerv='" & dt2.Item(i).Item("k") & "'"
            Else
                dv.RowFilter = "Kod='" & dt2.Item(i).Item("k") & "'"
            End If
            If dv.Count > 0 Then dv.Item(0).Delete()
        Next
        ' With the filter cleared every remaining row shows again, while deleted rows stay out of
        ' the view.
        dv.RowFilter = ""
        ChLB.DataSource = dv
        If rezerv Then
            ChLB.DisplayMember = "NaimRezerv"
            ChLB.ValueMember = "NomerRezerv"
            ' For reserve entries Tkr edits the row's own RezervPr; for other entries it edits the
            ' added column s.
            Tkr.DataBindings.Add(New System.Windows.Forms.Binding("Text", dv, "RezervPr"))
        Else
            ChLB.DisplayMember = "NaimDop"
            ChLB.ValueMember = "Kod"
            Lkr.Text = "Сумма затрат"
            Tkr.DataBindings.Add(New System.Windows.Forms.Binding("Text", dv, "s"))
        End If
    End Sub

    ''' <summary>
    ''' Marks the row at the list's current position, from the state the item is about to take.
    ''' </summary>
    Private Sub ChLB_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ChLB.ItemCheck
        Dim bindingManBase As BindingManagerBase
        bindingManBase = ChLB.BindingContext(ChLB.DataSource)
        Dim aRowView As DataRowView
        aRowView = bindingManBase.Current
        aRowView.BeginEdit()
        If e.NewValue = CheckState.Checked Then
            aRowView("v") = "0"
        Else
            aRowView("v") = ""
        End If
        aRowView.EndEdit()
    End Sub

    Private Sub Tkr_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Tkr.Validating
        ' Swaps "," and "." to the culture's decimal separator before IsNumeric: with "," as
        ' separator, "1.5" becomes "1,5". A refused value cancels validation, so focus stays in
        ' Tkr.
        Dim ch As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        If ch = "." Then
            Tkr.Text = Tkr.Text.Replace(",", ".")
        ElseIf ch = "," Then
            Tkr.Text = Tkr.Text.Replace(".", ",")
        End If
        If Not IsNumeric(Tkr.Text) Then
            MessageBox.Show("Значение коэффициента неверно." & vbCrLf & "Допускается использование символов '0123456789" & ch & "'", "Ошибка!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End If
    End Sub


End Class
