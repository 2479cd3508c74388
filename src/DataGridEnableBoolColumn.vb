' Provides a DataGrid Boolean column that colours each row's background from the text of grid
' columns 0, 8 and 10, and that tracks its own edit state so it can report check-box clicks. Edit
' records the row and its current value and locks; the next paint of that row unlocks. A later
' paint of that row, while the left button is held over the current cell of the focused grid,
' flips the saved value and raises BoolValueChanged. Outside code can also toggle column 0, either
' at once through setCheckValue or on the next paint of a row by setting oldRow to 0 and
' currentRow to that row. Two small EventArgs classes carry row, column and value.
Imports Microsoft.Office.Interop.Outlook
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices

Public Class DataGridEnableBoolColumn
    Inherits DataGridBoolColumn

    Dim _col As Integer
    Dim _dg As DataGrid
    Event BoolValueChanged(ByVal sender As Object, ByVal e As BoolValueChangedEventArgs)
    Event SetCellFormat As FormatCellEventHandler
    Event CheckCellEnabled As EnableCellEventHandler
    ''' <summary>
    ''' oldRow at 0 arms the column-0 toggle for the row in currentRow; -2 never equals a row
    ''' number, so the reset values disarm it.
    ''' </summary>
    Public oldRow As Integer = 1
    Public currentRow = -2
    Dim saveValue As Boolean = False
    Dim saveRow As Integer = -1
    Dim lockValue As Boolean = False
    Dim beingEdited As Boolean = False
    Public Const VK_SPACE = &H20

    Public Delegate Sub EnableCellEventHandler(ByVal sender As Object, ByVal e As DataGridEnableEventArgs)

    Sub New(ByVal column As Integer, ByRef dg As DataGrid)
        MyBase.New()

        Me._col = column
        Me._dg = dg
    End Sub


    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)


        Dim Enabled As Boolean

        ' colNum is this column's position within the table style, not the constructor's column
        ' argument.
        Dim colNum As Integer = Me.DataGridTableStyle.GridColumnStyles.IndexOf(Me)
        Dim args As DataGridFormatCellEventArgs = Nothing
        Enabled = True
        ' This runs each time a cell of this column is painted; BoolValueChanged fires only when
        ' the cell being edited is clicked.
        ManageBoolValueChanging(rowNum, colNum)

        ' Handlers receive the row, column index and cell value, while the brush chosen below
        ' depends only on the grid's own cells.
        args = New DataGridFormatCellEventArgs(rowNum, colNum, MyBase.GetColumnValueAtRow(source, rowNum))
        RaiseEvent SetCellFormat(Me, args)

        ' Cells are compared as text, so a DBNull in column 0 gives "" and takes the Else branch.
        ' Example: column 0 "False", column 8 "True" and column 10 "False" give (241,251,221); if
        ' reading column 10 throws, the colour stays (231,248,194).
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
        ' Every branch replaced backBrush with a new brush, so only the brush created here is
        ' disposed and the grid's own brush is left to its owner.
        backBrush.Dispose()
    End Sub

    Protected Overrides Sub Edit(ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal bounds As System.Drawing.Rectangle, ByVal [readOnly] As Boolean, ByVal instantText As String, ByVal cellIsVisible As Boolean)
        ' lockValue stops the paint that follows Edit from counting as a click;
        ' ManageBoolValueChanging releases it on the next paint of saveRow.
        lockValue = True
        beingEdited = True

        saveRow = rowNum
        saveValue = CBool(GetColumnValueAtRow(source, rowNum))
        MyBase.Edit(source, rowNum, bounds, [readOnly], instantText, cellIsVisible)

    End Sub

    ''' <summary>
    ''' Mono's DataGrid aborts the edit of the current cell whenever a table style changes, also
    ''' while the grid has no rows yet, and then fails to find that cell's bounds. There is no
    ''' edit to undo then.
    ''' </summary>
    Protected Overrides Sub Abort(ByVal rowNum As Integer)
        Try
            MyBase.Abort(rowNum)
        Catch ex As IndexOutOfRangeException
        End Try
    End Sub

    Protected Overloads Overrides Function Commit(ByVal dataSource As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer) As Boolean
        lockValue = True
        beingEdited = False

        ' Mono's DataGrid also commits the current cell of a grid that has no rows yet.
        If rowNum >= dataSource.Count Then Return True
        ' Returning True for a row past the end reports success without writing anything to the
        ' data source.
        Return MyBase.Commit(dataSource, rowNum)
    End Function

    Public Sub ManageBoolValueChanging(ByVal rowNum As Integer, ByVal colNum As Integer)
        ' The cursor is converted to grid client coordinates so it can be compared with
        ' GetCellBounds, which returns client-relative bounds.
        Dim mousePosition As Point = Me.DataGridTableStyle.DataGrid.PointToClient(Control.MousePosition)
        Dim thisDataGrid As DataGrid = Me.DataGridTableStyle.DataGrid
        ' The bounds checked are those of the grid's current cell, not of rowNum; the row is
        ' matched through saveRow below.
        Dim isClickInCell As Boolean = Control.MouseButtons = Windows.Forms.MouseButtons.Left AndAlso _
                thisDataGrid.GetCellBounds(thisDataGrid.CurrentCell).Contains(mousePosition)

        Dim isClickInFocusedGrid As Boolean = (thisDataGrid.Focused AndAlso isClickInCell)

        ' Only a click on the row being edited flips saveValue and reports the flipped value.
        If Not lockValue AndAlso beingEdited AndAlso isClickInFocusedGrid AndAlso saveRow = rowNum Then
            saveValue = Not saveValue
            lockValue = False
            RaiseEvent BoolValueChanged(Me, New BoolValueChangedEventArgs(rowNum, colNum, saveValue))
        End If
        ' Example: with oldRow 0 and currentRow 5, painting row 5 flips column 0 between True and
        ' False, then disarms the toggle.
        If (oldRow = 0) And (currentRow = rowNum) Then
            If (_dg.Item(rowNum, 0).ToString = "False") Then
                _dg.Item(rowNum, 0) = True
            Else
                _dg.Item(rowNum, 0) = False
            End If
            oldRow = 1
            currentRow = -2
        End If

        ' Unlocking only on a paint of the edited row means the first paint after Edit is skipped
        ' and later paints of that row can raise the event.
        If (saveRow = rowNum) Then
            lockValue = False
        End If
    End Sub

    ''' <summary>
    ''' Any value in column 0 other than the text "False", including a DBNull, becomes False;
    ''' "False" becomes True.
    ''' </summary>
    Public Sub setCheckValue(ByVal rownum As Integer)
        If (_dg.Item(rownum, 0).ToString = "False") Then
            _dg.Item(rownum, 0) = True
        Else
            _dg.Item(rownum, 0) = False
        End If
    End Sub

End Class

''' <summary>
''' Row and Column can be changed by handlers, but BoolValue keeps the value given to the
''' constructor.
''' </summary>
Public Class BoolValueChangedEventArgs
    Inherits System.EventArgs

    Dim columnVal As Integer
    Dim rowVal As Integer
    Dim boolVal As Boolean

    Sub New(ByVal row As Integer, ByVal col As Integer, ByVal val As Boolean)
        rowVal = row
        columnVal = col
        boolVal = val
    End Sub

    Public Property Column() As Integer
        Get
            Return columnVal
        End Get
        Set(ByVal Value As Integer)
            columnVal = Value
        End Set
    End Property

    Public Property Row() As Integer
        Get
            Return rowVal
        End Get
        Set(ByVal Value As Integer)
            rowVal = Value
        End Set
    End Property

    Public ReadOnly Property BoolValue() As Boolean
        Get
            Return boolVal
        End Get
    End Property
End Class

''' <summary>
''' Carries a row, column and enable flag, all settable, for CheckCellEnabled handlers.
''' </summary>
Public Class DataGridEnableEventArgs
    Inherits System.EventArgs

    Dim _column As Integer
    Dim _row As Integer
    Dim _enablevalue As Boolean

    Sub New(ByVal row As Integer, ByVal col As Integer, ByVal val As Boolean)
        _row = row
        _column = col
        _enablevalue = val
    End Sub

    Public Property Column() As Integer
        Get
            Return _column
        End Get
        Set(ByVal Value As Integer)
            _column = Value
        End Set
    End Property

    Public Property Row() As Integer
        Get
            Return _row
        End Get
        Set(ByVal Value As Integer)
            _row = Value
        End Set
    End Property

    Public Property EnableValue() As Boolean
        Get
            Return _enablevalue
        End Get
        Set(ByVal Value As Boolean)
            _enablevalue = Value
        End Set
    End Property
End Class
