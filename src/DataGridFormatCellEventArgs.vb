''' <summary>
''' What DataGridEnableBoolColumn and DataGridEnableTextBoxColumn raise through SetCellFormat on
''' each paint of a cell: the row, the column's position and the cell value.
''' </summary>
Public Delegate Sub FormatCellEventHandler(ByVal sender As Object, ByVal e As DataGridFormatCellEventArgs)

Public Class DataGridFormatCellEventArgs
    Inherits System.EventArgs

    Dim _column As Integer
    Dim _row As Integer
    Dim _value As Object

    Sub New(ByVal row As Integer, ByVal col As Integer, ByVal val As Object)
        _row = row
        _column = col
        _value = val
    End Sub

    Public ReadOnly Property Column() As Integer
        Get
            Return _column
        End Get
    End Property

    Public ReadOnly Property Row() As Integer
        Get
            Return _row
        End Get
    End Property

    Public ReadOnly Property Value() As Object
        Get
            Return _value
        End Get
    End Property
End Class
