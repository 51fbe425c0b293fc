Public Delegate Sub FormatCellEventHandler(ByVal sender As Object, ByVal e As DataGridFormatCellEventArgs)

''' <summary>
''' Carries one grid cell to the SetCellFormat handlers of FormattableTextBoxColumn, which may
''' change its brushes and font.
''' </summary>
Public Class DataGridFormatCellEventArgs
    Inherits EventArgs
    Public Row As Integer
    Public Column As Integer
    Public Value As Object
    Public BackBrush As Brush
    Public ForeBrush As Brush
    Public TextFont As Font
    Public UseBaseClassDrawing As Boolean = True
    Public BackBrushDispose As Boolean
    Public ForeBrushDispose As Boolean
    Public TextFontDispose As Boolean

    Public Sub New(ByVal row As Integer, ByVal column As Integer, ByVal value As Object, ByVal backBrush As Brush, ByVal foreBrush As Brush)
        Me.Row = row
        Me.Column = column
        Me.Value = value
        Me.BackBrush = backBrush
        Me.ForeBrush = foreBrush
    End Sub
End Class
