Imports System.IO
Imports Microsoft.Office.Interop.Outlook

''' <summary>
''' Tests of the "chosesys" explorer button, which files each selected mail as its own document in
''' the chosen customer's file.
''' </summary>
Public Class GlobMailTests
    <Fact>
    Public Sub TheSelectedMailsAreSavedEachAsItsOwnDocument()
        Using host As New AddInHost(TestData.Office)
            Dim first As New MailItem With {.Subject = "הזמנה לדיון", .SenderName = "Court", .ReceivedTime = New Date(2024, 2, 1, 9, 0, 0)}
            Dim second As New MailItem With {.Subject = "תשובה", .SenderName = "Dan", .ReceivedTime = New Date(2024, 2, 3, 9, 0, 0)}
            host.Explorer.Selection.Add(first)
            host.Explorer.Selection.Add(second)
            Dim form As Form = host.Click(host.Explorer.CommandBars, "chosesys")
            AddInHost.Enter(AddInHost.Find(Of ComboBox)(form, "Custcmb"), "כה")
            ' Button1 saves the selected mails into the file picked through Custcmb.
            AddInHost.Find(Of Button)(form, "Button1").PerformClick()
            AddInHost.Pump()

            Assert.Equal({"פעולה הסתיימה בהצלחה"}, host.Messages)
            ' Doc numbers rise by one per mail in selection order. Doc_Date keeps the received day
            ' but drops the time, and each row gets extantion "msg".
            Assert.Equal({"0000001|הזמנה לדיון|Court|01/02/2024 00:00:00|msg", "0000002|תשובה|Dan|03/02/2024 00:00:00|msg"},
                         host.Rows("SELECT Doc_No, Doc_Description, Doc_Author, Doc_Date, extantion FROM TLB035_Word_doc ORDER BY Doc_No"))
            ' Each mail is written as its Doc_No plus ".msg" in the customer's file folder.
            Assert.Contains("Subject: תשובה", File.ReadAllText(Path.Combine(host.Folder, "docs\123\77\0000002.msg")))
            For Each mail As MailItem In {first, second}
                ' Every saved mail gets the "SAVEDMIS - " subject prefix and a completed flag, and
                ' it is saved.
                Assert.StartsWith("SAVEDMIS - ", mail.Subject)
                Assert.Equal(OlFlagStatus.olFlagComplete, mail.FlagStatus)
                Assert.True(mail.Saved)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SeveralMailsNeedAFile()
        Using host As New AddInHost(TestData.Office)
            Dim first As New MailItem With {.Subject = "א"}
            host.Explorer.Selection.Add(first)
            host.Explorer.Selection.Add(New MailItem With {.Subject = "ב"})
            Dim form As Form = host.Click(host.Explorer.CommandBars, "chosesys")
            ' Saving two mails with no file chosen writes no rows. It leaves the first subject
            ' unchanged and keeps the window open.
            AddInHost.Find(Of Button)(form, "Button1").PerformClick()
            AddInHost.Pump()
            Assert.Equal({"לא נבחר תיק"}, host.Messages)
            Assert.Empty(host.Rows("SELECT * FROM TLB035_Word_doc"))
            Assert.Equal("א", first.Subject)
            Assert.True(form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub WithNoMailSelectedTheFormSaysSoAndCloses()
        Using host As New AddInHost(TestData.Office)
            ' The selection holds only a contact, so there is no mail to save. The window reports
            ' this, is disposed and closes the database connection.
            host.Explorer.Selection.Add(New ContactItem With {.FullName = "x"})
            Dim form As Form = host.Click(host.Explorer.CommandBars, "chosesys")
            AddInHost.Pump()
            Assert.Equal({"לא נבחר אימייל לשמירה!"}, host.Messages)
            Assert.True(form.IsDisposed)
            Assert.Equal(ADODB.ObjectStateEnum.adStateClosed, host.Core.oleDbConn.State)
        End Using
    End Sub
End Class
