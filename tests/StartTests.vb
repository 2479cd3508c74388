Imports Microsoft.Office.Interop.Outlook

Public Class StartTests
    ''' <summary>
    ''' Strips all trailing digits from each tag and keeps the order, so "MishMailAdd3" compares as
    ''' "MishMailAdd". The assertions then test which buttons appear, not any numbering in their
    ''' tags.
    ''' </summary>
    Private Shared Function Prefixes(ByVal tags As List(Of String)) As String()
        Return tags.Select(Function(t) t.TrimEnd("0123456789".ToCharArray())).ToArray()
    End Function

    <Fact>
    Public Sub EachItemWindowShowsItsButtonsAndClosingRemovesThem()
        Dim host As New AddInHost()
        Using host
            ' Each item is paired with the tag prefixes its window must show, in order. A sent
            ' mail loses the add button, and a journal item shows none.
            Dim windows As New List(Of KeyValuePair(Of ItemBase, String())) From {
                New KeyValuePair(Of ItemBase, String())(New MailItem, {"MishMailSave", "MishMailAdd"}),
                New KeyValuePair(Of ItemBase, String())(New MailItem With {.Sent = True}, {"MishMailSave"}),
                New KeyValuePair(Of ItemBase, String())(New ContactItem, {"MishSaveCont"}),
                New KeyValuePair(Of ItemBase, String())(New AppointmentItem, {"MishDairyHiuv", "DairySync"}),
                New KeyValuePair(Of ItemBase, String())(New JournalItem, {})}
            For Each window As KeyValuePair(Of ItemBase, String()) In windows
                Dim insp As Inspector = host.Open(window.Key)
                ' Assert.Equal on arrays is order-sensitive, so the buttons must appear in the
                ' listed order.
                Assert.Equal(window.Value, Prefixes(AddInHost.VisibleButtons(insp.CommandBars)))
                CType(insp, _Inspector).Close(OlInspectorClose.olDiscard)
                ' The host is pumped before the count is read, so closing the window must leave
                ' its Standard bar with no controls.
                AddInHost.Pump(100)
                Assert.Equal(0, insp.CommandBars("Standard").Controls.Count)
            Next
            ' Opening and closing item windows must add nothing to the explorer's bar.
            Assert.Equal({"chosesys"}, AddInHost.VisibleButtons(host.Explorer.CommandBars))
            Assert.Empty(host.Messages)
        End Using
        ' This is read after the Using block ends, so it checks that disposing the host empties
        ' the explorer's bar.
        Assert.Equal(0, host.Explorer.CommandBars("Standard").Controls.Count)
    End Sub

    <Fact>
    Public Sub EachButtonOpensItsFormTitledWithTheSystem()
        Using host As New AddInHost()
            host.Explorer.Selection.Add(New MailItem With {.Subject = "x"})
            Dim opened As New List(Of String)
            For Each item As ItemBase In {New MailItem, New MailItem, New ContactItem, New AppointmentItem}
                Dim insp As Inspector = host.Open(item)
                ' opened.Count picks the tag, so the nth item clicks the nth tag. The item array
                ' and this tag array must stay the same length and order.
                Dim tag As String = {"MishMailSave", "MishMailAdd", "MishSaveCont", "MishDairyHiuv"}(opened.Count)
                Dim form As Form = host.Click(insp.CommandBars, tag)
                ' Records the form's type name and whether its title ends with "ראשית", for
                ' example "frmMishMail:True".
                opened.Add(form.GetType().Name & ":" & form.Text.EndsWith("ראשית"))
                form.Close()
                CType(insp, _Inspector).Close(OlInspectorClose.olDiscard)
            Next
            Dim glob As Form = host.Click(host.Explorer.CommandBars, "chosesys")
            opened.Add(glob.GetType().Name & ":" & glob.Text.EndsWith("ראשית"))
            Assert.Equal({"frmMishMail:True", "frmMishMailAdd:True", "frmContacts:True", "frmDairyHiuv:True", "frmGlobMail:True"}, opened)
            Assert.Equal(New String() {}, host.Messages.ToArray())
        End Using
    End Sub
End Class
