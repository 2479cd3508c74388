Imports System.Data.Common
Imports Microsoft.Office.Interop.Outlook
Imports Application = System.Windows.Forms.Application

''' <summary>
''' Loads the add-in as Outlook does (its ProgID, OnConnection with its COMAddIn), on a database
''' made from src/TorreVia.sql in a temp folder, with the settings written beside TorreVia.dll.
''' Every message box the add-in shows is closed from a timer and its text kept in Messages.
''' </summary>
Public Class AddInHost
    Implements IDisposable

    Public ReadOnly App As New Microsoft.Office.Interop.Outlook.Application
    Public ReadOnly Explorer As Explorer
    Public ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "torrevia-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly addIn As Object
    Private ReadOnly db As DbConnection
    Private ReadOnly previousDirectory As String = Environment.CurrentDirectory
    Private WithEvents closer As New Timer With {.Interval = 30}

    ''' <summary>settings are name=value lines that replace the defaults; data is SQL run on the
    ''' new database before the add-in loads.</summary>
    Public Sub New(Optional ByVal data As String = "", Optional ByVal settings As String = "")
        IO.Directory.CreateDirectory(Folder)
        ' Paths the add-in names (C:\masig\...) land in the temp folder.
        Environment.CurrentDirectory = Folder
        db = DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection()
        db.ConnectionString = "Data Source=" & IO.Path.Combine(Folder, "TorreVia.db")
        db.Open()
        Execute(IO.File.ReadAllText(IO.Path.Combine(BinFolder, "TorreVia.sql")))
        Execute("INSERT INTO TPA020 (ID, Word_Dir, Simuchin, Office_Name, New020_3, Compatibale, DocCount, MustDocType, MustSubject, MustSubsubject, MustDescription, MustOfficeName, Mehiron_B_M) " &
                "VALUES ('00001', '" & Folder & "/docs', '3', 'משרד', '0', '0', '3', 0, 0, 0, 0, 0, '1')")
        If data <> "" Then Execute(data)
        Dim ini As New Dictionary(Of String, String) From {
            {"currSys", "00001"}, {"SystemName", "ראשית"}, {"currAccountNo", "0000000000000001"},
            {"AccDataPath", IO.Path.Combine(Folder, "TorreVia.db")}, {"codbc", "False"}, {"win4group", "0"},
            {"win4groupdir", ""}, {"sulam", "0"}, {"TatFlag", "False"}, {"BMCustNo", "False"}, {"BMFileNo", "False"}}
        For Each line As String In settings.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            ini(line.Split("="c)(0).Trim()) = line.Substring(line.IndexOf("=") + 1).Trim()
        Next
        IO.File.WriteAllLines(IO.Path.Combine(BinFolder, "TorreVia.ini"), ini.Select(Function(kv) kv.Key & "=" & kv.Value))

        Explorer = App.Explorers.Add()
        closer.Start()
        addIn = CreateObject("TorreVia.Connect")
        Dim custom As System.Array = New Object() {}
        addIn.OnConnection(App, Extensibility.ext_ConnectMode.ext_cm_Startup, App.COMAddIns.Add("TorreVia.Connect"), custom)
    End Sub

    ''' <summary>The add-in's core, as Connect hands it out.</summary>
    Public ReadOnly Property Core As TorreVia.OutAddIn
        Get
            Return CType(addIn, TorreVia.Connect).GetAddin()
        End Get
    End Property

    Public Shared ReadOnly Property BinFolder As String
        Get
            Return IO.Path.GetDirectoryName(GetType(AddInHost).Assembly.Location)
        End Get
    End Property

    Public Sub Execute(ByVal sql As String)
        Using cmd As DbCommand = db.CreateCommand()
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>The rows of a query, each as its values' text joined by "|".</summary>
    Public Function Rows(ByVal sql As String) As List(Of String)
        Dim result As New List(Of String)
        Using cmd As DbCommand = db.CreateCommand()
            cmd.CommandText = sql
            Using reader As DbDataReader = cmd.ExecuteReader()
                While reader.Read()
                    Dim values(reader.FieldCount - 1) As Object
                    reader.GetValues(values)
                    result.Add(String.Join("|", values.Select(Function(v) Convert.ToString(v))))
                End While
            End Using
        End Using
        Return result
    End Function

    ''' <summary>Opens the item in an item window: NewInspector, then the item's Open.</summary>
    Public Function Open(ByVal item As ItemBase) As Inspector
        Dim insp As Inspector = App.Inspectors.Add(item)
        insp.Display()
        Return insp
    End Function

    Public Shared Function VisibleButtons(ByVal bars As Microsoft.Office.Core.CommandBars) As List(Of String)
        Dim tags As New List(Of String)
        For Each button As Microsoft.Office.Core.CommandBarButton In bars("Standard").Controls
            If button.Visible Then tags.Add(button.Tag)
        Next
        Return tags
    End Function

    ''' <summary>Clicks the visible button whose tag starts with tagStart and returns the form it
    ''' opened.</summary>
    Public Function Click(ByVal bars As Microsoft.Office.Core.CommandBars, ByVal tagStart As String) As Form
        Dim before As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        For Each button As Microsoft.Office.Core.CommandBarButton In bars("Standard").Controls
            If button.Visible AndAlso button.Tag.StartsWith(tagStart) Then button.Execute()
        Next
        Pump()
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) Not before.Contains(f))
    End Function

    ''' <summary>The control of the form with this name.</summary>
    Public Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Raises an event of a control as Windows Forms does (OnKeyDown, OnClick, OnGotFocus ...).</summary>
    Public Shared Sub Raise(ByVal ctl As Control, ByVal onEvent As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(onEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ctl, {e})
        Pump(50)
    End Sub

    ''' <summary>Types text into the control and presses Enter. As on the keyboard, the KeyPress
    ''' (carriage return) follows unless KeyDown suppressed it, in a list on the list's own text
    ''' box, where Mono's ComboBox drops its selected index.</summary>
    Public Shared Sub Enter(ByVal ctl As Control, ByVal text As String)
        ctl.Text = text
        Dim key As New KeyEventArgs(Keys.Enter)
        Raise(ctl, "OnKeyDown", key)
        If key.SuppressKeyPress Then Exit Sub
        Dim box As Control = ctl
        If TypeOf ctl Is ComboBox Then box = GetType(ComboBox).GetField("textbox_ctrl", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(ctl)
        Raise(box, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
    End Sub

    ''' <summary>The texts a list shows.</summary>
    Public Shared Function Items(ByVal list As ComboBox) As String()
        Return list.Items.Cast(Of Object)().Select(Function(i) list.GetItemText(i)).ToArray()
    End Function

    ''' <summary>Lets the message loop run for a while.</summary>
    Public Shared Sub Pump(Optional ByVal milliseconds As Integer = 300)
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        While Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    Private Sub closer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles closer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                f.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
        Pump(100)
        Dim custom As System.Array = New Object() {}
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_UserClosed, custom)
        closer.Stop()
        db.Close()
        Environment.CurrentDirectory = previousDirectory
        IO.Directory.Delete(Folder, True)
    End Sub
End Class
