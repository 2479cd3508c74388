' Stand-in for ADODB (Microsoft ActiveX Data Objects) over the office's Access database: a small
' working replacement that hands on to SQLite through Mono's ADO.NET provider. The database file
' is the one the connection string's Data Source names. Recordsets load their rows, scroll, expose
' Fields by name and index, take AddNew, field writes and Update (an INSERT or UPDATE on the table
' the SELECT reads) and Close. Errors surface as ADO's do, as a COMException with HRESULT
' -2147467259. What Jet accepted and SQLite does not is translated here: #MM/dd/yyyy# literals in
' SQL text (month first, as Jet reads them, and day first when the first number is no month), and
' text (or a Date) written into a date column, which is stored as yyyy-MM-dd.
Imports System.Data.Common
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Namespace ADODB

    Public Enum CursorTypeEnum
        adOpenUnspecified = -1
        adOpenForwardOnly = 0
        adOpenDynamic = 2
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockUnspecified = -1
        adLockReadOnly = 1
        adLockOptimistic = 3
    End Enum

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Enum DataTypeEnum
        adVarWChar = 202
    End Enum

    Public Enum ParameterDirectionEnum
        adParamInput = 1
    End Enum

    Public Class Connection
        Friend db As DbConnection
        Private ReadOnly openSets As New List(Of Recordset)

        Public Property ConnectionString As String = ""

        Public ReadOnly Property State As ObjectStateEnum
            Get
                If db Is Nothing Then Return ObjectStateEnum.adStateClosed
                Return ObjectStateEnum.adStateOpen
            End Get
        End Property

        ''' <summary>Opens the SQLite file that the connection string's Data Source names. A
        ''' missing file fails, as Jet does.</summary>
        Public Sub Open(Optional ByVal ConnectionString As String = "", Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            If db IsNot Nothing Then Throw Fail("Operation is not allowed when the object is open.")
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            ' Only Data Source is read from the connection string. Provider, UserID, Password and
            ' Options are ignored here, whereas ADO chooses the provider from Provider and logs on
            ' with UserID and Password.
            Dim source As Match = Regex.Match(Me.ConnectionString, "Data Source\s*=\s*([^;]+)", RegexOptions.IgnoreCase)
            If Not source.Success Then Throw Fail("The connection string names no Data Source.")
            Try
                Dim conn As DbConnection = DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection()
                conn.ConnectionString = "Data Source=" & source.Groups(1).Value.Trim() & ";FailIfMissing=True"
                conn.Open()
                db = conn
            Catch ex As Exception
                Throw Fail(ex.Message)
            End Try
        End Sub

        ''' <summary>Closes the connection and, as ADO does, every recordset still open on it.</summary>
        Public Sub Close()
            If db Is Nothing Then Throw Fail("Operation is not allowed when the object is closed.")
            For Each rs As Recordset In openSets.ToArray()
                rs.Close()
            Next
            db.Close()
            db = Nothing
        End Sub

        ''' <summary>Runs a statement. A SELECT comes back as an open read-only recordset, anything
        ''' else as a closed one.</summary>
        Public Function Execute(ByVal CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional ByVal Options As Integer = -1) As Recordset
            Dim rs As New Recordset
            If CommandText.TrimStart().StartsWith("SELECT", StringComparison.OrdinalIgnoreCase) Then
                rs.Open(CommandText, Me)
            Else
                RecordsAffected = RunNonQuery(CommandText, New List(Of Object))
            End If
            Return rs
        End Function

        Friend Function RunNonQuery(ByVal sql As String, ByVal values As List(Of Object)) As Integer
            Using cmd As DbCommand = NewCommand(sql, values)
                Try
                    Return cmd.ExecuteNonQuery()
                Catch ex As Exception
                    Throw Fail(ex.Message)
                End Try
            End Using
        End Function

        ''' <summary>A command on the open connection, with Jet's #MM/dd/yyyy# literals made into
        ''' SQLite dates and the values bound as @p0, @p1, ... or to the ? marks in order.</summary>
        Friend Function NewCommand(ByVal sql As String, ByVal values As List(Of Object)) As DbCommand
            If db Is Nothing Then Throw Fail("Operation is not allowed when the object is closed.")
            Dim cmd As DbCommand = db.CreateCommand()
            cmd.CommandText = Regex.Replace(sql, "#(\d{1,2}/\d{1,2}/\d{4})#",
                Function(m) "'" & Date.ParseExact(m.Groups(1).Value, {"M/d/yyyy", "d/M/yyyy"}, CultureInfo.InvariantCulture, DateTimeStyles.None).ToString("yyyy-MM-dd") & "'")
            For i As Integer = 0 To values.Count - 1
                Dim p As DbParameter = cmd.CreateParameter()
                If sql.Contains("@p" & i) Then p.ParameterName = "@p" & i
                p.Value = If(values(i), DBNull.Value)
                cmd.Parameters.Add(p)
            Next
            Return cmd
        End Function

        Friend Sub Track(ByVal rs As Recordset, ByVal isOpen As Boolean)
            If isOpen Then openSets.Add(rs) Else openSets.Remove(rs)
        End Sub

        ''' <summary>
        ''' Every error here carries the same HRESULT. ADO reports each kind of error with its own
        ''' number, such as 3021 when BOF or EOF is true.
        ''' </summary>
        Friend Shared Function Fail(ByVal message As String) As COMException
            Return New COMException(message, -2147467259)
        End Function
    End Class

    ''' <summary>A statement with ? marks and the values that fill them, in order.</summary>
    Public Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String = ""
        Public ReadOnly Property Parameters As New Parameters

        ''' <summary>
        ''' Type, Direction and Size are ignored, so the value is bound exactly as given. ADO uses
        ''' these arguments to type and size the value it sends.
        ''' </summary>
        Public Function CreateParameter(Optional ByVal Name As String = "", Optional ByVal Type As DataTypeEnum = DataTypeEnum.adVarWChar, Optional ByVal Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput, Optional ByVal Size As Integer = 0, Optional ByVal Value As Object = Nothing) As Parameter
            Return New Parameter With {.Name = Name, .Value = Value}
        End Function
    End Class

    Public Class Parameters
        Friend ReadOnly list As New List(Of Parameter)

        Public Sub Append(ByVal [Object] As Parameter)
            list.Add([Object])
        End Sub
    End Class

    Public Class Parameter
        Public Property Name As String
        Public Property Value As Object
    End Class

    Public Class Recordset
        Private conn As Connection
        Private table As String
        Private readOnlyLock As Boolean
        Friend names As New List(Of String)
        Private rows As New List(Of Object())
        Private pos As Integer
        Private isOpen As Boolean
        Private buffer As Object()
        Private isNew As Boolean
        Private changed As New HashSet(Of Integer)

        ''' <summary>Source is the SELECT text or a Command. A forward-only cursor with no lock
        ''' given is read-only, as ADO's default.</summary>
        Public Sub Open(ByVal Source As Object, Optional ByVal ActiveConnection As Object = Nothing, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional ByVal Options As Integer = -1)
            If isOpen Then Throw Connection.Fail("Operation is not allowed when the object is open.")
            Dim sql As String
            Dim values As New List(Of Object)
            If TypeOf Source Is Command Then
                Dim cmd As Command = CType(Source, Command)
                sql = cmd.CommandText
                conn = If(ActiveConnection, cmd.ActiveConnection)
                For Each p As Parameter In cmd.Parameters.list
                    values.Add(p.Value)
                Next
            Else
                sql = CStr(Source)
                conn = CType(ActiveConnection, Connection)
            End If
            If conn Is Nothing Then Throw Connection.Fail("The connection cannot be used to perform this operation.")
            Dim fromTable As Match = Regex.Match(sql, "\bFROM\s+\[?(\w+)\]?", RegexOptions.IgnoreCase)
            table = If(fromTable.Success, fromTable.Groups(1).Value, "")
            readOnlyLock = (LockType = LockTypeEnum.adLockReadOnly OrElse LockType = LockTypeEnum.adLockUnspecified)
            names = New List(Of String)
            rows = New List(Of Object())
            ' All rows are loaded here whatever CursorType and Options are, and the recordset can
            ' move back afterwards. ADO's forward-only cursor only moves forward.
            Using cmd As DbCommand = conn.NewCommand(sql, values)
                Try
                    Using reader As DbDataReader = cmd.ExecuteReader()
                        For i As Integer = 0 To reader.FieldCount - 1
                            names.Add(reader.GetName(i))
                        Next
                        While reader.Read()
                            Dim row(reader.FieldCount - 1) As Object
                            reader.GetValues(row)
                            rows.Add(row)
                        End While
                    End Using
                Catch ex As Exception
                    Throw Connection.Fail(ex.Message)
                End Try
            End Using
            pos = 0
            buffer = Nothing
            isOpen = True
            conn.Track(Me, True)
        End Sub

        ''' <summary>
        ''' A pending AddNew or field edit is dropped without an error here. ADO raises an error
        ''' when Close is called while an edit is in progress.
        ''' </summary>
        Public Sub Close()
            CheckOpen()
            isOpen = False
            buffer = Nothing
            rows = New List(Of Object())
            conn.Track(Me, False)
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                CheckOpen()
                Return pos >= rows.Count
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                CheckOpen()
                Return pos < 0 OrElse rows.Count = 0
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                CheckOpen()
                ' This is always the number of loaded rows, even for a forward-only cursor. ADO
                ' gives -1 for such a cursor because it does not know the count.
                Return rows.Count
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        ''' <summary>rs!Name and rs("Name") read the field, as in ADO.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Return Fields(Index)
            End Get
        End Property

        Public Sub MoveFirst()
            CheckOpen()
            pos = 0
        End Sub

        Public Sub MoveLast()
            CheckOpen()
            pos = rows.Count - 1
        End Sub

        Public Sub MoveNext()
            If EOF Then Throw Connection.Fail("Either BOF or EOF is True, or the current record has been deleted.")
            pos += 1
        End Sub

        Public Sub AddNew()
            CheckWritable()
            buffer = New Object(names.Count - 1) {}
            For i As Integer = 0 To names.Count - 1
                buffer(i) = DBNull.Value
            Next
            isNew = True
            changed.Clear()
        End Sub

        ''' <summary>Writes the new or changed row to the table that the SELECT reads: an INSERT of
        ''' the fields set after AddNew, or an UPDATE of the changed fields of the row whose
        ''' values are as they were read.</summary>
        Public Sub Update()
            If buffer Is Nothing Then Return
            If changed.Count > 0 Then
                Dim dateColumns As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                Dim tableColumns As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                Using info As DbCommand = conn.NewCommand("PRAGMA table_info([" & table & "])", New List(Of Object))
                    Using reader As DbDataReader = info.ExecuteReader()
                        While reader.Read()
                            tableColumns.Add(reader("name").ToString())
                            If Regex.IsMatch(reader("type").ToString(), "DATE|TIME", RegexOptions.IgnoreCase) Then dateColumns.Add(reader("name").ToString())
                        End While
                    End Using
                End Using
                Dim values As New List(Of Object)
                Dim columnList As New List(Of String)
                For Each i As Integer In changed
                    If dateColumns.Contains(names(i)) Then buffer(i) = ToDateText(buffer(i))
                    columnList.Add("[" & names(i) & "]")
                    values.Add(buffer(i))
                Next
                Dim sql As String
                If isNew Then
                    sql = "INSERT INTO [" & table & "] (" & String.Join(", ", columnList) & ") VALUES (" &
                        String.Join(", ", Enumerable.Range(0, values.Count).Select(Function(i) "@p" & i)) & ")"
                Else
                    Dim sets As New List(Of String)
                    For i As Integer = 0 To columnList.Count - 1
                        sets.Add(columnList(i) & " = @p" & i)
                    Next
                    Dim keys As New List(Of String)
                    For i As Integer = 0 To names.Count - 1
                        If tableColumns.Contains(names(i)) Then
                            keys.Add("[" & names(i) & "] IS @p" & values.Count)
                            values.Add(rows(pos)(i))
                        End If
                    Next
                    sql = "UPDATE [" & table & "] SET " & String.Join(", ", sets) & " WHERE " & String.Join(" AND ", keys)
                End If
                conn.RunNonQuery(sql, values)
            End If
            If isNew Then
                rows.Add(buffer)
                pos = rows.Count - 1
            Else
                rows(pos) = buffer
            End If
            buffer = Nothing
            isNew = False
            changed.Clear()
        End Sub

        Private Shared Function ToDateText(ByVal value As Object) As Object
            If TypeOf value Is DBNull OrElse value Is Nothing Then Return value
            Dim d As Date
            If TypeOf value Is Date Then
                d = CDate(value)
            ElseIf Not Date.TryParse(value.ToString(), CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then
                Throw Connection.Fail("Data type mismatch in criteria expression.")
            End If
            Return If(d.TimeOfDay = TimeSpan.Zero, d.ToString("yyyy-MM-dd"), d.ToString("yyyy-MM-dd HH:mm:ss"))
        End Function

        Friend Function IndexOf(ByVal index As Object) As Integer
            CheckOpen()
            Dim i As Integer
            If TypeOf index Is String Then
                i = names.FindIndex(Function(n) String.Equals(n, CStr(index), StringComparison.OrdinalIgnoreCase))
            Else
                i = CInt(index)
            End If
            If i < 0 OrElse i >= names.Count Then Throw Connection.Fail("Item cannot be found in the collection corresponding to the requested name or ordinal.")
            Return i
        End Function

        Friend Function GetValue(ByVal i As Integer) As Object
            If buffer IsNot Nothing Then Return buffer(i)
            If BOF OrElse EOF Then Throw Connection.Fail("Either BOF or EOF is True, or the current record has been deleted.")
            Return rows(pos)(i)
        End Function

        Friend Sub SetValue(ByVal i As Integer, ByVal value As Object)
            CheckWritable()
            If buffer Is Nothing Then
                If BOF OrElse EOF Then Throw Connection.Fail("Either BOF or EOF is True, or the current record has been deleted.")
                buffer = CType(rows(pos).Clone(), Object())
                isNew = False
            End If
            buffer(i) = If(value, DBNull.Value)
            changed.Add(i)
        End Sub

        Private Sub CheckOpen()
            If Not isOpen Then Throw Connection.Fail("Operation is not allowed when the object is closed.")
        End Sub

        Private Sub CheckWritable()
            CheckOpen()
            If readOnlyLock OrElse table = "" Then Throw Connection.Fail("Current Recordset does not support updating.")
        End Sub
    End Class

    ''' <summary>The coclass name that Visual Basic code may also create.</summary>
    Public Class RecordsetClass
        Inherits Recordset
    End Class

    Public Class Fields
        Private ReadOnly rs As Recordset

        Friend Sub New(ByVal rs As Recordset)
            Me.rs = rs
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Return New Field(rs, rs.IndexOf(Index))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return rs.names.Count
            End Get
        End Property
    End Class

    Public Class Field
        Private ReadOnly rs As Recordset
        Private ReadOnly index As Integer

        Friend Sub New(ByVal rs As Recordset, ByVal index As Integer)
            Me.rs = rs
            Me.index = index
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return rs.names(index)
            End Get
        End Property

        Public Property Value As Object
            Get
                Return rs.GetValue(index)
            End Get
            Set(ByVal value As Object)
                rs.SetValue(index, value)
            End Set
        End Property
    End Class

End Namespace
