Imports Microsoft.Office.Interop.Outlook

Public Class SyncTests
    <Fact>
    Public Sub TheSyncButtonOpensTheSyncFormWhichAsksForAnEmployee()
        ' The host is seeded with TestData.Office, whose two employee rows supply the combo's
        ' entries.
        Using host As New AddInHost(TestData.Office)
            Dim meeting As New AppointmentItem With {.Subject = "פגישה", .Start = New Date(2024, 3, 5, 10, 0, 0), .End = New Date(2024, 3, 5, 11, 0, 0)}
            host.App.GetNamespace("MAPI").GetDefaultFolder(OlDefaultFolders.olFolderCalendar).Items.Add(meeting)
            Dim form As Form = host.Click(host.Open(meeting).CommandBars, "DairySync")
            Assert.Equal("frmSync", form.Name)
            Dim workers As ComboBox = AddInHost.Find(Of ComboBox)(form, "AccountCmb")
            ' Each name carries a trailing space, and the expected order differs from the order in
            ' which the rows were inserted.
            Assert.Equal({"מתמחה ", "עורך דין "}, AddInHost.Items(workers))
            workers.Text = ""
            ' With the combo emptied, clicking Button1 must record exactly the one message below,
            ' once pumping has let the click finish.
            AddInHost.Find(Of Button)(form, "Button1").PerformClick()
            AddInHost.Pump()
            Assert.Equal({"בחר עובד"}, host.Messages)
        End Using
    End Sub
End Class
