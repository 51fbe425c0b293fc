''' <summary>
''' Grid column whose per-cell brushes and font come from SetCellFormat handlers.
''' </summary>
Public Class FormattableTextBoxColumn : Inherits DataGridTextBoxColumn

#Region "Methods"
    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)

        Dim columnNum As Integer
        Dim e As DataGridFormatCellEventArgs = Nothing
        columnNum = Me.DataGridTableStyle.GridColumnStyles.IndexOf(Me)
        ' Row and column indices let a handler format single cells; the column index is this
        ' style's position in its table style.
        e = New DataGridFormatCellEventArgs(rowNum, columnNum, Me.GetColumnValueAtRow(source, rowNum), backBrush, foreBrush)

        ' Raise the event so it can be handled here or elsewhere
        RaiseEvent SetCellFormat(Me, e)

        If Not e.BackBrush Is Nothing Then
            backBrush = e.BackBrush
        End If
        If Not e.ForeBrush Is Nothing Then
            foreBrush = e.ForeBrush
        End If
        ' Only column "n" of table style "sm" gets base painting; other columns draw the raw value
        ' in the grid font, DBNull as empty text.
        If e.UseBaseClassDrawing Then
            If Me.MappingName = "n" And Me.DataGridTableStyle.MappingName = "sm" Then
                MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
            Else
                Dim bounds1 As Rectangle
                Dim str As String
                bounds1 = bounds
                If IsDBNull(Me.GetColumnValueAtRow(source, rowNum)) Then
                    str = ""
                Else
                    str = Me.GetColumnValueAtRow(source, rowNum)
                End If
                g.FillRectangle(backBrush, bounds1)
                g.DrawString(str, Me.DataGridTableStyle.DataGrid.Font, foreBrush, RectangleF.FromLTRB(bounds1.X, bounds1.Y, bounds1.Right, bounds1.Bottom))
            End If
        Else
            g.FillRectangle(backBrush, bounds)
            If Not e.TextFont Is Nothing Then
                Try
                    'Get the string
                    Dim it As String = Me.GetColumnValueAtRow(source, rowNum).ToString
                    'Count the maximum number of characters that will fit in the box
                    Dim justifiedWidth As Integer = Fix(Math.Ceiling(g.MeasureString("c", e.TextFont, 20, StringFormat.GenericTypographic).Width))
                    ' The width of "c" stands for one character; a 100 px cell with an 8 px "c"
                    ' gives 100/8 = 12.5, rounded to 12 characters on assignment to Integer.
                    Dim DrawLength As Integer = Math.Min(it.Length, bounds.Width / justifiedWidth)
                    Dim format As New StringFormat
                    'Draw the section of the string that will fit
                    Try
                        g.DrawString(it.Substring(0, DrawLength), e.TextFont, foreBrush, bounds.X, bounds.Y + 2)
                    Catch ex As Exception
                        Console.WriteLine(ex.Message.ToString)
                    End Try
                    format.Dispose()

                Catch ex As Exception
                    Console.WriteLine(ex.Message.ToString)
                End Try
            End If
        End If
        ' Brushes and font are disposed only when the handler sets the matching Dispose flag.
        If Not e Is Nothing Then
            If e.BackBrushDispose Then
                e.BackBrush.Dispose()
            End If
            If e.ForeBrushDispose Then
                e.ForeBrush.Dispose()
            End If
            If e.TextFontDispose Then
                e.TextFont.Dispose()
            End If
            If Not e.UseBaseClassDrawing Then
                e.UseBaseClassDrawing = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Raised for every cell at each repaint, so handlers should be cheap.
    ''' </summary>
    Public Event SetCellFormat As FormatCellEventHandler

    Protected Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal bounds As Rectangle, ByVal [readOnly] As Boolean, ByVal instantText As String, ByVal cellIsVisible As Boolean)
        ' Columns e1, s1, s2 and s3 never open an editor, whatever their ReadOnly setting.
        If Me.MappingName = "e1" Or Me.MappingName = "s1" Or Me.MappingName = "s2" Or Me.MappingName = "s3" Then Exit Sub
        MyBase.Edit(source, rowNum, bounds, [readOnly], instantText, cellIsVisible)
    End Sub

    ' Control.OnValidating, which raises a control's Validating event.
    Private Shared ReadOnly RaiseValidating As Reflection.MethodInfo = GetType(Control).GetMethod("OnValidating", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

    ''' <summary>
    ''' Mono's grid commits a cell before its editor's Validating runs: the editor is validated
    ''' first here, so that a check on it corrects or refuses the typed text. A refused text is
    ''' not committed, and the editor takes the cell's value back. A hidden editor holds no edit
    ''' of the cell: Mono's grid also commits a cell that it has not opened, from the text that the
    ''' editor kept of the last cell it edited. The editor of a hidden grid, as of a closed panel, is
    ''' hidden here: Mono's grid cannot hide it then, and it would come back with the grid.
    ''' </summary>
    Protected Overrides Function Commit(ByVal dataSource As CurrencyManager, ByVal rowNum As Integer) As Boolean
        If Not Me.DataGridTableStyle.DataGrid.Visible Then Me.TextBox.Visible = False
        If Not Me.TextBox.Visible Then Return True
        Dim check As New System.ComponentModel.CancelEventArgs
        RaiseValidating.Invoke(Me.TextBox, New Object() {check})
        If check.Cancel Then
            Me.TextBox.Text = Me.GetColumnValueAtRow(dataSource, rowNum).ToString
            Abort(rowNum)
            Return False
        End If
        Return MyBase.Commit(dataSource, rowNum)
    End Function
#End Region

End Class
