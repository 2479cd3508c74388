Imports System.IO
Imports Microsoft.Office.Interop.Outlook

''' <summary>
''' Tests of the window opened by the "MishMailAdd" button. It lists the stored documents of
''' customer 123's file 77 in dgDocs, narrows that list by search, and attaches the ticked rows to
''' the open mail.
''' </summary>
Public Class AttachTests
    ''' <summary>Two documents stored in customer 123's file 77, as the save job writes them.</summary>
    Private Shared Function StoredDocuments(ByVal host As AddInHost) As String
        ' The folder joins host.Folder with "/" and then uses backslashes. The grid's path column
        ' gives back this exact string plus the file name, as the first test checks.
        Dim location As String = host.Folder & "/docs\123\77"
        File.WriteAllText(location & "\0000001.pdf", "LETTER")
        File.WriteAllText(location & "\0000002.doc", "CLAIM")
        ' Each file written above is named by its Doc_No plus the extension held in extantion. The
        ' first row's expected path is therefore location\0000001.pdf.
        Return "INSERT INTO TLB035_Word_doc (System_No, Tax_Year_001, Account_No_001, File_No, Doc_No, VersionNo, Doc_Date, Doc_Description, ToWhomOffice, DocType, Location, extantion) VALUES " &
            "('00001', '0002', '0000000000000123', '0000000000000000000000077', '0000001', 0, '2024-03-01', 'מכתב ללקוח', 'Dan', 'מכתב', '" & location & "', 'pdf'), " &
            "('00001', '0002', '0000000000000123', '0000000000000000000000077', '0000002', 0, '2024-04-10', 'כתב תביעה', 'בית משפט', 'כתב תביעה', '" & location & "', 'doc');"
    End Function

    <Fact>
    Public Sub TheTickedDocumentIsAttachedUnderItsDescription()
        Using host As New AddInHost(TestData.Office)
            host.Execute(StoredDocuments(host))
            Dim mail As New MailItem With {.Subject = "Reply"}
            ' host.Click presses the named button on the opened item's command bar and returns the
            ' window it shows. The later steps drive that window's controls by their names.
            Dim form As Form = host.Click(host.Open(mail).CommandBars, "MishMailAdd")
            ' "כה" matches only customer 123 (see LookupTests). Raising OnClick on Filecmb then
            ' loads that file's documents into dgDocs.
            AddInHost.Enter(AddInHost.Find(Of ComboBox)(form, "Custcmb"), "כה")
            AddInHost.Raise(AddInHost.Find(Of ComboBox)(form, "Filecmb"), "OnClick", EventArgs.Empty)
            Dim grid As DataGrid = AddInHost.Find(Of DataGrid)(form, "dgDocs")
            Dim rows As DataTable = CType(grid.DataSource, DataTable)
            ' Rows come newest first: the 10/04 row comes before the 01/03 row, so row index 1 is
            ' the pdf letter. Column 1 holds the date and column 4 the description.
            Assert.Equal({"10/04/2024 00:00:00|כתב תביעה", "01/03/2024 00:00:00|מכתב ללקוח"}, rows.Rows.Cast(Of DataRow)().Select(Function(r) r(1).ToString() & "|" & r(4).ToString()))
            ' Column 9 holds the full file path, built from Location, Doc_No and extantion.
            Assert.Equal(host.Folder & "/docs\123\77\0000001.pdf", rows.Rows(1)(9))
            ' Setting column 0 of row 1 to True ticks the pdf row for attaching.
            grid(1, 0) = True
            AddInHost.Find(Of Button)(form, "Button2").PerformClick()
            ' Pump lets queued window work run, so messages and attachments are in place before
            ' the checks.
            AddInHost.Pump()

            Assert.Equal(New String() {}, host.Messages.ToArray())
            ' The attachment is named by the document's description plus its extension, not by its
            ' stored name 0000001.pdf.
            Assert.Equal({"מכתב ללקוח.pdf"}, mail.Attachments.Cast(Of Attachment)().Select(Function(a) a.FileName))
            Assert.Equal("LETTER", Text.Encoding.UTF8.GetString(mail.Attachments(1).Content))
            ' No copy under the attached name is left behind in C:\masig.
            Assert.False(File.Exists("C:\masig\מכתב ללקוח.pdf"))
            Assert.False(form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub TheSearchNarrowsTheListByTypeDescriptionAndDates()
        Using host As New AddInHost(TestData.Office)
            host.Execute(StoredDocuments(host))
            Dim form As Form = host.Click(host.Open(New MailItem).CommandBars, "MishMailAdd")
            Dim search As Button = AddInHost.Find(Of Button)(form, "Button4")
            Dim rows As DataTable = CType(AddInHost.Find(Of DataGrid)(form, "dgDocs").DataSource, DataTable)
            Dim found As Func(Of String()) = Function() rows.Rows.Cast(Of DataRow)().Select(Function(r) r(4).ToString()).ToArray()
            ' Button4 runs the search. With every filter empty, both rows are listed.
            search.PerformClick()
            Assert.Equal({"כתב תביעה", "מכתב ללקוח"}, found())

            Dim types As ComboBox = AddInHost.Find(Of ComboBox)(form, "DocTypecmb")
            AddInHost.Raise(types, "OnGotFocus", EventArgs.Empty)
            ' A second OnGotFocus still leaves each type once, so refocusing the box doesn't add
            ' duplicates.
            AddInHost.Raise(types, "OnGotFocus", EventArgs.Empty)
            Assert.Equal({"כתב תביעה", "מכתב"}, AddInHost.Items(types))
            ' Choosing a type from DocTypecmb keeps only the rows whose DocType is that type.
            types.SelectedIndex = types.FindStringExact("מכתב")
            search.PerformClick()
            Assert.Equal({"מכתב ללקוח"}, found())
            ' Each filter is cleared before the next one is set, so only one filter narrows each
            ' search.
            types.SelectedIndex = -1

            ' The description filter matches a part of Doc_Description, here part of a word.
            AddInHost.Find(Of TextBox)(form, "Descrtxt").Text = "תביע"
            search.PerformClick()
            Assert.Equal({"כתב תביעה"}, found())
            AddInHost.Find(Of TextBox)(form, "Descrtxt").Text = ""

            ' Dates are typed as dd/MM/yyyy. The range 01/03 to 31/03 keeps the 2024-03-01 row and
            ' drops the April row. Moving the start to 02/03 drops the March row too, so the
            ' from-date counts its own day.
            AddInHost.Find(Of AxMSMask.AxMaskEdBox)(form, "Date_from").CtlText = "01/03/2024"
            AddInHost.Find(Of AxMSMask.AxMaskEdBox)(form, "Date_to").CtlText = "31/03/2024"
            search.PerformClick()
            Assert.Equal({"מכתב ללקוח"}, found())
            AddInHost.Find(Of AxMSMask.AxMaskEdBox)(form, "Date_from").CtlText = "02/03/2024"
            search.PerformClick()
            Assert.Empty(found())
            Assert.Empty(host.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub AFileWithoutDocumentsLeavesNothingToAttach()
        ' Clearing Closed on every file lets "חוזה" appear in Filecmb. LookupTests shows it
        ' appears only when closed files are let in.
        Using host As New AddInHost(TestData.Office & "UPDATE TLA011_File SET Closed = 0;")
            host.Execute(StoredDocuments(host))
            Dim mail As New MailItem
            Dim form As Form = host.Click(host.Open(mail).CommandBars, "MishMailAdd")
            AddInHost.Enter(AddInHost.Find(Of ComboBox)(form, "Custcmb"), "כה")
            Dim file As ComboBox = AddInHost.Find(Of ComboBox)(form, "Filecmb")
            file.SelectedIndex = file.FindString("תביעה")
            Dim grid As DataGrid = AddInHost.Find(Of DataGrid)(form, "dgDocs")
            ' This row is ticked while the first file's list is shown.
            grid(0, 0) = True
            ' Switching to a file that has no documents empties the grid, which drops the earlier
            ' tick.
            file.SelectedIndex = file.FindString("חוזה")
            Assert.Equal(0, CType(grid.DataSource, DataTable).Rows.Count)
            ' Attaching with nothing listed hides the window, gives no message and adds no
            ' attachment.
            AddInHost.Find(Of Button)(form, "Button2").PerformClick()
            AddInHost.Pump()
            Assert.Empty(host.Messages)
            Assert.Equal(0, mail.Attachments.Count)
            Assert.False(form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub TheListAndTheSearchGiveEachRowItsOwnPath()
        Using host As New AddInHost(TestData.Office & "UPDATE TPA020 SET Office_Name = 'ב. פלוני ואלמוני';", "win4groupdir=Z")
            ' This row has Simuchin and InsSimuchin set. Its expected path is its Location as
            ' given, with no Doc_No or extension added.
            Dim stored As String = Path.Combine(host.Folder, "stored.pdf")
            host.Execute("INSERT INTO TLB035_Word_doc (System_No, Account_No_001, File_No, Doc_No, VersionNo, Doc_Date, Doc_Description, Location, Simuchin, extantion, InsSimuchin) VALUES " &
                "('00001', '0000000000000123', '0000000000000000000000077', '0000003', 0, '2024-05-01', 'stored', '" & stored & "', '123\77\3', 'pdf', 'P'), " &
                "('00001', '0000000000000123', '0000000000000000000000077', '0000002', 0, '2024-04-10', 'long', '1234567/docs', '', 'doc', ''), " &
                "('00001', '0000000000000123', '0000000000000000000000077', '0000001', 0, '2024-03-01', 'short', 'abc', '', 'pdf', '');")
            Dim form As Form = host.Click(host.Open(New MailItem).CommandBars, "MishMailAdd")
            AddInHost.Enter(AddInHost.Find(Of ComboBox)(form, "Custcmb"), "כה")
            AddInHost.Raise(AddInHost.Find(Of ComboBox)(form, "Filecmb"), "OnClick", EventArgs.Empty)
            Dim rows As DataTable = CType(AddInHost.Find(Of DataGrid)(form, "dgDocs").DataSource, DataTable)
            Dim paths As Func(Of String()) = Function() rows.Rows.Cast(Of DataRow)().Select(Function(r) r(9).ToString()).ToArray()
            ' A location too short for this office's drive rewrite is reported and gets no path.
            Assert.Equal({stored, "Z:/docs\0000002.doc", ""}, paths())
            Assert.Single(host.Messages)
            ' The search leaves out the row without a path and reports it again, which brings the
            ' message count to two.
            AddInHost.Find(Of Button)(form, "Button4").PerformClick()
            Assert.Equal({stored, "Z:/docs\0000002.doc"}, paths())
            Assert.Equal(2, host.Messages.Count)
        End Using
    End Sub
End Class
