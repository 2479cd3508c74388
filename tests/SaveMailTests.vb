Imports System.IO
Imports Microsoft.Office.Interop.Outlook

''' <summary>
''' Tests of the "MishMailSave" window and of MishDocData. They file a mail and its attachments as
''' numbered documents in the customer's folder and check the numbering and folder naming.
''' </summary>
Public Class SaveMailTests
    ''' <summary>A received mail with one attachment, whose Save window is open.</summary>
    Private Shared Function OpenSaveWindow(ByVal host As AddInHost, ByRef mail As MailItem) As Form
        Dim pdf As String = Path.Combine(host.Folder, "letter.pdf")
        File.WriteAllText(pdf, "PDF-1")
        mail = New MailItem With {.Subject = "Hello", .SenderName = "Dan Levi", .ReceivedTime = New Date(2024, 3, 1, 10, 0, 0)}
        mail.Attachments.Add(pdf)
        Return host.Click(host.Open(mail).CommandBars, "MishMailSave")
    End Function

    <Fact>
    Public Sub TheMailAndItsTickedAttachmentAreSavedIntoTheFile()
        Using host As New AddInHost(TestData.Office)
            Dim mail As MailItem = Nothing
            Dim form As Form = OpenSaveWindow(host, mail)
            AddInHost.Enter(AddInHost.Find(Of ComboBox)(form, "Custcmb"), "כה")
            ' ImportBothBtn saves the mail and every ticked attachment, one row each.
            AddInHost.Find(Of RadioButton)(form, "ImportBothBtn").Checked = True
            AddInHost.Find(Of DataGrid)(form, "AttchDataGrid")(0, 0) = True
            AddInHost.Find(Of Button)(form, "Button1").PerformClick()
            AddInHost.Pump()

            Assert.Equal({"פעולה הסתיימה בהצלחה"}, host.Messages)
            ' The mail is stored first as msg and the attachment second as pdf. Simuchin holds
            ' customer\file\number without padding, and SavedBy holds the worker's name as listed.
            Assert.Equal({"00001|0002|0000000000000123|0000000000000000000000077|0000001|0|01/03/2024 00:00:00|Dan Levi|Hello|msg|123\77\1|עורך דין ",
                          "00001|0002|0000000000000123|0000000000000000000000077|0000002|0|01/03/2024 00:00:00|Dan Levi|Hello|pdf|123\77\2|עורך דין "},
                         host.Rows("SELECT System_No, Tax_Year_001, Account_No_001, File_No, Doc_No, VersionNo, Doc_Date, Doc_Author, Doc_Description, extantion, Simuchin, SavedBy FROM TLB035_Word_doc ORDER BY Doc_No"))
            Dim folder As String = Path.Combine(host.Folder, "docs\123\77")
            ' Files are named by Doc_No plus the extension, under docs\123\77 in host.Folder.
            Assert.Equal("PDF-1", File.ReadAllText(folder & "\0000002.pdf"))
            Assert.Contains("Subject: Hello", File.ReadAllText(folder & "\0000001.msg"))
            Assert.Equal("SAVEDMIS - Hello", mail.Subject)
            Assert.True(mail.Saved)
            Assert.False(form.Visible)
            Assert.Equal(ADODB.ObjectStateEnum.adStateClosed, host.Core.oleDbConn.State)
        End Using
    End Sub

    <Fact>
    Public Sub SelectAllFilesEveryAttachment()
        Using host As New AddInHost(TestData.Office)
            Dim mail As New MailItem With {.Subject = "Three"}
            For Each name As String In {"a.pdf", "b.txt", "c.doc"}
                File.WriteAllText(Path.Combine(host.Folder, name), name)
                mail.Attachments.Add(Path.Combine(host.Folder, name))
            Next
            Dim form As Form = host.Click(host.Open(mail).CommandBars, "MishMailSave")
            AddInHost.Enter(AddInHost.Find(Of ComboBox)(form, "Custcmb"), "כה")
            AddInHost.Find(Of RadioButton)(form, "ImportAttchBtn").Checked = True
            ' cbSelectAll ticks all three attachments, and the rows follow attachment order.
            AddInHost.Find(Of CheckBox)(form, "cbSelectAll").Checked = True
            AddInHost.Find(Of Button)(form, "Button1").PerformClick()
            AddInHost.Pump()
            Assert.Equal({"pdf", "txt", "doc"}, host.Rows("SELECT extantion FROM TLB035_Word_doc ORDER BY Doc_No"))
        End Using
    End Sub

    <Fact>
    Public Sub ClickingASubjectCellKeepsItsSubject()
        Using host As New AddInHost(TestData.Office)
            Dim mail As MailItem = Nothing
            Dim form As Form = OpenSaveWindow(host, mail)
            AddInHost.Enter(AddInHost.Find(Of ComboBox)(form, "Custcmb"), "כה")
            AddInHost.Find(Of RadioButton)(form, "ImportAttchBtn").Checked = True
            Dim grid As DataGrid = AddInHost.Find(Of DataGrid)(form, "AttchDataGrid")
            grid(0, 0) = True
            grid(0, 3) = "התכתבות "
            grid(0, 7) = "01"
            grid(0, 4) = "לקוח"
            Dim cell As Drawing.Rectangle = grid.GetCellBounds(0, 3)
            ' A left click inside the subject cell must keep the subject, its code in column 7 and
            ' the subsubject in column 4.
            AddInHost.Raise(grid, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, cell.X + 5, cell.Y + 5, 0))
            Assert.Equal("התכתבות |01|לקוח", grid(0, 3).ToString() & "|" & grid(0, 7).ToString() & "|" & grid(0, 4).ToString())
            AddInHost.Find(Of Button)(form, "Button1").PerformClick()
            AddInHost.Pump()
            Assert.Equal({"התכתבות |לקוח"}, host.Rows("SELECT DoC_Subject, DocSubsubject FROM TLB035_Word_doc"))
        End Using
    End Sub

    ''' <summary>
    ''' Customer 123 already has 0000004 in file 77 and 0000007 in file 78. Customer 456 has
    ''' 0000009.
    ''' </summary>
    Private Const Documents As String = "INSERT INTO TLB035_Word_doc (System_No, Account_No_001, File_No, Doc_No) VALUES " &
        "('00001', '0000000000000123', '0000000000000000000000077', '0000004'), ('00001', '0000000000000123', '0000000000000000000000078', '0000007'), " &
        "('00001', '0000000000000456', '0000000000000000000000090', '0000009');"

    ''' <summary>Files a mail twice into customer 123's file 77, as frmMishMail does, and returns
    ''' the two numbers given.</summary>
    Private Shared Function TwoSaves(ByVal host As AddInHost) As String()
        Dim oai As TorreVia.OutAddIn = host.Core
        oai.openConnection()
        ' The TPA020 settings are opened on dcfn before SaveFileInMish is called.
        oai.dcfn.Open("SELECT * FROM TPA020", oai.oleDbConn, 0, 1)
        Dim docData As New TorreVia.MishDocData With {.oai = oai, .mailItemDD = New MailItem With {.Subject = "S"}}
        For i As Integer = 1 To 2
            ' Both calls use the same arguments, so the second must take the number after the
            ' first.
            docData.SaveFileInMish("0000000000000123", "0000000000000000000000077", "msg", "", "", "", "S", "Dan", "עורך דין ", 0, "01/03/2024")
        Next
        Return host.Rows("SELECT Doc_No FROM TLB035_Word_doc WHERE Doc_Description = 'S' ORDER BY Doc_No").ToArray()
    End Function

    <Fact>
    Public Sub EachNumberingModeTakesTheNextNumberOfItsScope()
        Using host As New AddInHost(TestData.Office & Documents)
            ' By default numbering stays within the file: its highest is 0000004, giving 5 and 6.
            Assert.Equal({"0000005", "0000006"}, TwoSaves(host))
        End Using
        Using host As New AddInHost(TestData.Office & Documents & "UPDATE TPA020 SET DocCount = '2';")
            ' DocCount "2" numbers within the customer: its highest across files 77 and 78 is
            ' 0000007, giving 8 and 9.
            Assert.Equal({"0000008", "0000009"}, TwoSaves(host))
        End Using
        Using host As New AddInHost(TestData.Office & Documents & "UPDATE TPA020 SET DocCount = '1';")
            ' DocCount "1" numbers across all documents: the highest is 0000009, giving 10 and 11.
            ' The last number given is kept in glblawyer999.Credit.
            Assert.Equal({"0000010", "0000011"}, TwoSaves(host))
            Assert.Equal({"0000011"}, host.Rows("SELECT Credit FROM glblawyer999"))
        End Using
        Using host As New AddInHost(TestData.Office & "UPDATE TPA020 SET DocCount = '1';")
            ' With no documents stored, mode "1" starts at 0000001.
            Assert.Equal({"0000001", "0000002"}, TwoSaves(host))
        End Using
    End Sub

    <Fact>
    Public Sub FolderNamesTurnHebrewLettersToLatinAndBackslashesToUnderscores()
        Using host As New AddInHost()
            Dim docData As New TorreVia.MishDocData With {.oai = host.Core}
            ' Hebrew letters map to Latin ones and digits pass unchanged. With an empty second
            ' argument, "כהן\12" gives a single "_" while "C\ab" gives "C__ab". With "1" it gives
            ' "C_ab".
            Assert.Equal("fvi_12", docData.F_LocationStr("כהן\12", ""))
            Assert.Equal("9999999999999999", docData.F_LocationStr("9999999999999999", ""))
            Assert.Equal("C__ab", docData.F_LocationStr("C\ab", ""))
            Assert.Equal("C_ab", docData.F_LocationStr("C\ab", "1"))
            Assert.Empty(host.Messages)
            ' The last two letters are left as they are, and one conversion message is reported
            ' once Pump runs.
            Assert.Equal("tcdsvuzjyhfkנס", docData.F_LocationStr("אבגדהוזחטיכלנס", ""))
            AddInHost.Pump()
            Assert.Equal({"תקלה בהמרת שם מחיצה"}, host.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub SavingNeedsAClientATickedAttachmentAndEachRequiredField()
        ' MustDescription = 1 makes the description required, and the red lbldescr label shows
        ' this.
        Using host As New AddInHost(TestData.Office & "UPDATE TPA020 SET MustDescription = 1;")
            Dim mail As MailItem = Nothing
            Dim form As Form = OpenSaveWindow(host, mail)
            Dim save As Button = AddInHost.Find(Of Button)(form, "Button1")
            AddInHost.Find(Of RadioButton)(form, "ImportAttchBtn").Checked = True
            ' Three saves fail in turn: there is no customer, then no attachment is ticked, then
            ' the mail mode has an empty description. None of them writes a row.
            save.PerformClick()
            AddInHost.Enter(AddInHost.Find(Of ComboBox)(form, "Custcmb"), "כה")
            save.PerformClick()
            AddInHost.Find(Of RadioButton)(form, "ImportMailBtn").Checked = True
            Assert.Equal(Drawing.Color.Red, AddInHost.Find(Of Label)(form, "lbldescr").ForeColor)
            AddInHost.Find(Of TextBox)(form, "Descrtxt").Text = ""
            save.PerformClick()
            AddInHost.Pump()
            Assert.Equal({"לא נבחר לקוח", "לא נבחר קובץ ליבוא", "לא נבחר תאור"}, host.Messages)
            Assert.Empty(host.Rows("SELECT * FROM TLB035_Word_doc"))
            ' The subject keeps no SAVEDMIS prefix, since nothing was saved.
            Assert.Equal("Hello", mail.Subject)
        End Using
    End Sub
End Class
