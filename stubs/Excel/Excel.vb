' Stand-in for Excel, which cannot be had here. It keeps only the members ExportSm calls:
' the values put into each sheet's cells are kept, and when Excel is made visible each sheet
' is written as tab-separated text to a file in the temporary folder, whose path is printed.
Namespace Global.Microsoft.Office.Interop.Excel
    <Global.System.Runtime.InteropServices.ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Workbooks As New Workbooks
        Private shown As Boolean

        Public Property Visible() As Boolean
            Get
                Return shown
            End Get
            Set(ByVal value As Boolean)
                shown = value
                If Not value Then Exit Property
                For Each book As Workbook In Workbooks
                    For Each sheet As Worksheet In book.Worksheets
                        Console.WriteLine(sheet.Save())
                    Next
                Next
            End Set
        End Property
    End Class

    Public Class Workbooks
        Inherits Generic.List(Of Workbook)

        Public Overloads Function Add() As Workbook
            Dim book As New Workbook
            MyBase.Add(book)
            Return book
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Worksheets As New Sheets
    End Class

    ''' <summary>Sheets numbered from 1, as in Excel; a new workbook has one.</summary>
    Public Class Sheets
        Inherits ObjectModel.Collection(Of Worksheet)

        Public Sub New()
            Add(New Worksheet)
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As Worksheet
            Get
                Return MyBase.Item(index - 1)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Private ReadOnly values As New Generic.Dictionary(Of Drawing.Point, Object)

        Public ReadOnly Property Cells(ByVal row As Integer, ByVal column As Integer) As Range
            Get
                Return New Range(values, New Drawing.Point(column, row))
            End Get
        End Property

        ''' <summary>Writes the sheet as tab-separated text and returns the file's path.</summary>
        Public Function Save() As String
            Dim rows, cols As Integer
            For Each p As Drawing.Point In values.Keys
                rows = Math.Max(rows, p.Y) : cols = Math.Max(cols, p.X)
            Next
            Dim sb As New Text.StringBuilder
            For r As Integer = 1 To rows
                For c As Integer = 1 To cols
                    If c > 1 Then sb.Append(vbTab)
                    Dim v As Object = Nothing
                    If values.TryGetValue(New Drawing.Point(c, r), v) AndAlso Not v Is Nothing Then sb.Append(v.ToString)
                Next
                sb.AppendLine()
            Next
            Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "excel-" & Guid.NewGuid().ToString("N") & ".txt")
            IO.File.WriteAllText(file, sb.ToString)
            Return file
        End Function
    End Class

    Public Class Range
        Private ReadOnly values As Generic.Dictionary(Of Drawing.Point, Object)
        Private ReadOnly cell As Drawing.Point

        Public Sub New(ByVal values As Generic.Dictionary(Of Drawing.Point, Object), ByVal cell As Drawing.Point)
            Me.values = values
            Me.cell = cell
        End Sub

        Public Property Value() As Object
            Get
                Dim v As Object = Nothing
                values.TryGetValue(cell, v)
                Return v
            End Get
            Set(ByVal v As Object)
                values(cell) = v
            End Set
        End Property
    End Class
End Namespace
