''' <summary>
''' Carries a cell's row, column and new Boolean value to an event's handlers; the row and column
''' can be changed afterwards, but the value cannot.
''' </summary>
Public Class BoolValueChangedEventArgs
    Inherits EventArgs
    Private columnVal As Integer
    Private rowVal As Integer
    Private boolVal As Boolean
    ''' <summary>
    ''' The arguments come row first, then column, which is not the order of the fields above.
    ''' </summary>
    Public Sub New(ByVal row As Integer, ByVal col As Integer, ByVal val As Boolean)
        rowVal = row
        columnVal = col
        boolVal = val
    End Sub
    Public Property Column() As Integer
        Get
            Return columnVal
        End Get
        Set(ByVal value As Integer)
            columnVal = value
        End Set
    End Property
    Public Property Row() As Integer
        Get
            Return rowVal
        End Get
        Set(ByVal value As Integer)
            rowVal = value
        End Set
    End Property
    Public ReadOnly Property BoolValue() As Boolean
        Get
            Return boolVal
        End Get
    End Property
End Class
