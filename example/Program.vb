' The host's part: a small console program that plays Outlook for the add-in. It loads the add-in
' as Outlook does, opens the item given on the command line in an item window (or puts the mails
' into the main window's selection), prints the window's visible buttons, clicks the one named,
' runs the message loop until the add-in's forms close, prints the item(s) and unloads the add-in.
'
'   Example.exe [--select] [--click Tag] kind [Name=Value ...] [attachment files ...] [kind ...]
'
' kind is mail, contact, appointment or journal. Without --select the first item opens in an
' item window; appointments also go into the calendar folder and journals into the journal folder.
Imports Microsoft.Office.Interop.Outlook

Module Program
    Function Main(ByVal args() As String) As Integer
        Console.OutputEncoding = New System.Text.UTF8Encoding(False)
        Dim app As New Application
        Dim explorer As Explorer = app.Explorers.Add()
        Dim items As New List(Of ItemBase)
        Dim selectMails As Boolean = False
        Dim clickTag As String = ""
        Dim i As Integer = 0
        While i < args.Length
            Dim arg As String = args(i)
            If arg = "--select" Then
                selectMails = True
            ElseIf arg = "--click" Then
                i += 1
                clickTag = args(i)
            ElseIf arg = "mail" Then
                items.Add(New MailItem)
            ElseIf arg = "contact" Then
                items.Add(New ContactItem)
            ElseIf arg = "appointment" Then
                items.Add(New AppointmentItem)
            ElseIf arg = "journal" Then
                items.Add(New JournalItem)
            ElseIf arg.Contains("=") And items.Count > 0 Then
                CallByName(items(items.Count - 1), Left(arg, InStr(arg, "=") - 1), CallType.Let, Mid(arg, InStr(arg, "=") + 1))
            ElseIf items.Count > 0 Then
                CType(items(items.Count - 1), MailItem).Attachments.Add(arg)
            End If
            i += 1
        End While
        If items.Count = 0 Then
            Console.WriteLine("usage: Example.exe [--select] [--click Tag] mail|contact|appointment|journal [Name=Value ...] [files ...]")
            Return 2
        End If

        Dim calendar As Items = app.GetNamespace("MAPI").GetDefaultFolder(OlDefaultFolders.olFolderCalendar).Items
        Dim journal As Items = app.GetNamespace("MAPI").GetDefaultFolder(OlDefaultFolders.olFolderJournal).Items
        For Each item As ItemBase In items
            If TypeOf item Is AppointmentItem Then calendar.Add(item)
            If TypeOf item Is JournalItem Then journal.Add(item)
            If selectMails Then explorer.Selection.Add(item)
        Next

        ' Outlook loads the add-in by its ProgID and connects it.
        Dim addIn As Object = CreateObject("TorreVia.Connect")
        Dim custom As System.Array = New Object() {}
        addIn.OnConnection(app, Extensibility.ext_ConnectMode.ext_cm_Startup, app.COMAddIns.Add("TorreVia.Connect"), custom)
        addIn.OnStartupComplete(custom)

        Dim bar As Microsoft.Office.Core.CommandBar
        Dim inspector As Inspector = Nothing
        If selectMails Then
            bar = explorer.CommandBars("Standard")
        Else
            inspector = app.Inspectors.Add(items(0))
            inspector.Display()
            bar = inspector.CommandBars("Standard")
        End If

        Dim clicked As Microsoft.Office.Core.CommandBarButton = Nothing
        For Each button As Microsoft.Office.Core.CommandBarButton In bar.Controls
            If button.Visible Then
                Console.WriteLine("button: " & button.Tag & " " & button.Caption)
                If clickTag <> "" And button.Tag.StartsWith(clickTag) Then clicked = button
            End If
        Next
        If clicked IsNot Nothing Then
            Console.WriteLine("click: " & clicked.Tag)
            clicked.Execute()
            For Each form As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
                Console.WriteLine("form: " & form.Name & " - " & form.Text)
            Next
            While System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form)().Any(Function(f) f.Visible)
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(20)
            End While
        ElseIf clickTag <> "" Then
            Console.WriteLine("no visible button " & clickTag)
        End If

        For Each item As ItemBase In If(selectMails Or inspector Is Nothing, items, items.GetRange(0, 1))
            Console.WriteLine("item: " & item.Class.ToString() & " subject: " & item.Subject & " saved: " & item.Saved)
            If TypeOf item Is MailItem Then
                Console.WriteLine("  flag: " & CType(item, MailItem).FlagStatus.ToString())
                For Each att As Attachment In CType(item, MailItem).Attachments
                    Console.WriteLine("  attachment: " & att.FileName & " (" & att.Content.Length & " bytes)")
                Next
            End If
        Next

        If inspector IsNot Nothing Then CType(inspector, _Inspector).Close(OlInspectorClose.olDiscard)
        addIn.OnBeginShutdown(custom)
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_UserClosed, custom)
        Console.WriteLine("buttons left on the main window: " & explorer.CommandBars("Standard").Controls.Count)
        Return 0
    End Function
End Module
