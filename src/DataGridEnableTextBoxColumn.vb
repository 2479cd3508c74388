' Paints a DataGrid text column with a row background chosen from the same cells as the Boolean
' column: column 0, then column 8, then column 10, each compared with the text "False". Before
' painting, it raises SetCellFormat with the row, this column's index in the table style and the
' cell value.
Imports Microsoft.Office.Interop.Outlook
Imports System.Windows.Forms
Imports System.Drawing

Public Class DataGridEnableTextBoxColumn
    Inherits DataGridTextBoxColumn

    Dim _col As Integer
    Dim _dg As DataGrid

    Event SetCellFormat As FormatCellEventHandler

    Sub New(ByVal column As Integer, ByRef dg As DataGrid)
        MyBase.New()

        Me._col = column
        Me._dg = dg

    End Sub
    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)


        Dim Enabled As Boolean = True

        Dim args As DataGridFormatCellEventArgs = Nothing

        Dim colNum As Integer = Me.DataGridTableStyle.GridColumnStyles.IndexOf(Me)

        'raise the SetCellFormat event as row, column, value
        args = New DataGridFormatCellEventArgs(rowNum, colNum, MyBase.GetColumnValueAtRow(source, rowNum))
        RaiseEvent SetCellFormat(Me, args)

        ' Example: column 0 "True" gives (198,238,115); column 0 and column 8 both "False" give
        ' (241,251,221). Only the column-10 lookup is guarded, so a failure there keeps
        ' (231,248,194).
        If _dg.Item(rowNum, 0).ToString = "False" Then
            If _dg.Item(rowNum, 8).ToString() = "False" Then
                backBrush = New SolidBrush(Color.FromArgb(241, 251, 221))

            Else
                backBrush = New SolidBrush(Color.FromArgb(231, 248, 194))
                Try
                    If _dg.Item(rowNum, 10).ToString() = "False" Then
                        backBrush = New SolidBrush(Color.FromArgb(241, 251, 221))
                    Else
                        backBrush = New SolidBrush(Color.FromArgb(231, 248, 194))
                    End If
                Catch ex As System.Exception
                End Try
            End If

        Else
            backBrush = New SolidBrush(Color.FromArgb(198, 238, 115))
        End If
        MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
        ' The brush disposed is always the one created above, never the one the grid passed in.
        backBrush.Dispose()
    End Sub
End Class
