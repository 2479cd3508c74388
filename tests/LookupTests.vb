Imports Microsoft.Office.Interop.Outlook

''' <summary>
''' Tests of the customer, file, sub-file and list pickers. They also test GetRecordsetToForm, the
''' query behind those pickers, against TestData.Office.
''' </summary>
Public Class LookupTests
    ''' <summary>
    ''' Reads the named field from each record until EOF, which leaves the recordset at its end.
    ''' </summary>
    Private Shared Function Column(ByVal rs As ADODB.Recordset, ByVal name As String) As String()
        Dim values As New List(Of String)
        While Not rs.EOF
            values.Add(rs.Fields(name).Value.ToString())
            rs.MoveNext()
        End While
        Return values.ToArray()
    End Function

    <Fact>
    Public Sub TheSaveFormsPickersListTheDatabaseRows()
        Using host As New AddInHost(TestData.Office, "TatFlag=True")
            Dim form As Form = host.Click(host.Open(New MailItem).CommandBars, "MishMailSave")
            Dim cust As ComboBox = AddInHost.Find(Of ComboBox)(form, "Custcmb")
            Dim file As ComboBox = AddInHost.Find(Of ComboBox)(form, "Filecmb")
            AddInHost.Enter(cust, "כה")
            ' Customers are listed as name then number.
            Assert.Equal({"כהן משה 123"}, AddInHost.Items(cust))
            ' Picking the only match fills Filecmb with its open file, shown as the description
            ' and then customer/file.
            Assert.Equal({"תביעה 123/77"}, AddInHost.Items(file))
            AddInHost.Raise(file, "OnClick", EventArgs.Empty)
            Assert.Equal({"ערעור 123/79"}, AddInHost.Items(AddInHost.Find(Of ComboBox)(form, "tatcmb")))
            Dim worker As ComboBox = AddInHost.Find(Of ComboBox)(form, "AccountCmb")
            Assert.Equal({"מתמחה ", "עורך דין "}, AddInHost.Items(worker))
            ' The worker with account 0000000000000001 is preselected.
            Assert.Equal("0000000000000001", worker.SelectedValue)

            Dim types As ComboBox = AddInHost.Find(Of ComboBox)(form, "DocTypecmb")
            AddInHost.Raise(types, "OnGotFocus", EventArgs.Empty)
            Assert.Equal({"כתב תביעה", "מכתב"}, AddInHost.Items(types))
            Dim subjects As ComboBox = AddInHost.Find(Of ComboBox)(form, "Subjectcmb")
            AddInHost.Raise(subjects, "OnGotFocus", EventArgs.Empty)
            Assert.Equal({"בית משפט ", "התכתבות "}, AddInHost.Items(subjects))
            ' Choosing the second subject fills TatSbjcmb with the subsubjects of that subject.
            subjects.SelectedIndex = 1
            Assert.Equal({"לקוח", "צד שכנגד"}, AddInHost.Items(AddInHost.Find(Of ComboBox)(form, "TatSbjcmb")))

            ' By number after a click on the customer caption, and the court-number search.
            AddInHost.Find(Of Button)(form, "Button3").PerformClick()
            AddInHost.Raise(AddInHost.Find(Of Label)(form, "lblCust"), "OnClick", EventArgs.Empty)
            AddInHost.Enter(cust, "45")
            ' After the lblCust click the text is matched against numbers, and each item shows the
            ' number first.
            Assert.Equal({"456 לוי דנה"}, AddInHost.Items(cust))
            AddInHost.Find(Of Button)(form, "Button3").PerformClick()
            ' A court number finds file 77 and sets both the file list and the customer list.
            AddInHost.Enter(AddInHost.Find(Of TextBox)(form, "FileBimshTB"), "1234-05-20")
            Assert.Equal({"תביעה 123/77"}, AddInHost.Items(file))
            Assert.Equal({"123 כהן משה"}, AddInHost.Items(cust))
            Assert.Empty(host.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub NamesAndNumbersAreSearchedAndSortedEachByItsOwnColumn()
        Using host As New AddInHost(TestData.Office)
            Dim oai As TorreVia.OutAddIn = host.Core
            ' The connection is opened before any query is run.
            oai.openConnection()
            ' Mode 1 on Custcmb matches names and mode 2 matches numbers, so "לו" finds nothing by
            ' number while "4" finds 456.
            Assert.Equal({"כהן משה", "לוי דנה"}, Column(oai.GetRecordsetToForm("", "Custcmb", 1, "", "", False), "name_009"))
            Assert.Equal({"לוי דנה"}, Column(oai.GetRecordsetToForm("לו", "Custcmb", 1, "", "", False), "name_009"))
            Assert.Empty(Column(oai.GetRecordsetToForm("לו", "Custcmb", 2, "", "", False), "name_009"))
            Assert.Equal({"456"}, Column(oai.GetRecordsetToForm("4", "Custcmb", 2, "", "", False), "FrmtAccountNo"))
            Assert.Equal({"תביעה"}, Column(oai.GetRecordsetToForm("תב", "Filecmb", 1, "0000000000000123", "", False), "Description"))
            Assert.Equal({"תביעה"}, Column(oai.GetRecordsetToForm("123/7", "Filecmb", 2, "0000000000000123", "", False), "Description"))
            ' Mode 9 lists every file sorted by description, and mode 10 sorts by formatted
            ' number.
            Assert.Equal({"ירושה", "תביעה"}, Column(oai.GetRecordsetToForm("", "Filecmb", 9, "", "", False), "Description"))
            Assert.Equal({"123/77", "456/90"}, Column(oai.GetRecordsetToForm("", "Filecmb", 10, "", "", False), "FrmtFileNo"))
        End Using
    End Sub

    <Fact>
    Public Sub ClosedFilesAreLeftOutUnlessTheFlagLetsThemIn()
        Using host As New AddInHost(TestData.Office)
            Dim oai As TorreVia.OutAddIn = host.Core
            oai.openConnection()
            Assert.Equal({"תביעה"}, Column(oai.GetRecordsetToForm("", "Filecmb", 1, "0000000000000123", "", False), "Description"))
            ' The last argument lets closed files in, which adds "חוזה".
            Assert.Equal({"חוזה", "תביעה"}, Column(oai.GetRecordsetToForm("", "Filecmb", 1, "0000000000000123", "", True), "Description"))
            Assert.Equal({"חוזה", "ירושה", "תביעה"}, Column(oai.GetRecordsetToForm("", "Filecmb", 9, "", "", True), "Description"))
        End Using
    End Sub

    <Fact>
    Public Sub SubFilesOwnersAndCourtNumbersFindTheirFiles()
        Using host As New AddInHost(TestData.Office)
            Dim oai As TorreVia.OutAddIn = host.Core
            oai.openConnection()
            ' File 77 of customer 123 has sub-file 79. File 90 of customer 456 has none.
            Assert.Equal({"0000000000000000000000079"}, Column(oai.GetRecordsetToForm("", "tatcmb", 1, "0000000000000000000000077", "0000000000000123", False), "File_No"))
            Assert.Empty(Column(oai.GetRecordsetToForm("", "tatcmb", 1, "0000000000000000000000090", "0000000000000456", False), "File_No"))
            ' Custcmb modes 3 and 4 map a file number back to its customer's account.
            Assert.Equal({"0000000000000456"}, Column(oai.GetRecordsetToForm("0000000000000000000000090", "Custcmb", 4, "", "", False), "Account_No"))
            Assert.Equal({"0000000000000123"}, Column(oai.GetRecordsetToForm("0000000000000000000000079", "Custcmb", 3, "", "", False), "Account_No"))
            ' File modes 3, 6 and 8 each take a different reference text, and each finds file 77.
            For Each search As KeyValuePair(Of Integer, String) In {New KeyValuePair(Of Integer, String)(3, "1234-05-20"), New KeyValuePair(Of Integer, String)(6, "P-9"), New KeyValuePair(Of Integer, String)(8, "C-4")}
                Assert.Equal({"0000000000000000000000077"}, Column(oai.GetRecordsetToForm(search.Value, "Filecmb", search.Key, "", "", False), "File_No"))
            Next
            ' The reference "P-9" that mode 6 matches finds nothing under mode 4, so the modes
            ' don't share search columns.
            Assert.Empty(Column(oai.GetRecordsetToForm("P-9", "Filecmb", 4, "", "", False), "File_No"))
        End Using
    End Sub

    <Fact>
    Public Sub MaxDocNoIsTheHighestNumberOfItsScopeAndNullWithoutDocuments()
        Using host As New AddInHost(TestData.Office)
            Dim oai As TorreVia.OutAddIn = host.Core
            oai.openConnection()
            ' With no documents the maximum is DBNull rather than a number.
            Assert.IsType(Of DBNull)(oai.GetRecordsetToForm(Nothing, "MaxDocNo", 1, "", "", False).Fields("MaxNo").Value)
            host.Execute("INSERT INTO TLB035_Word_doc (Account_No_001, File_No, Doc_No) VALUES " &
                         "('0000000000000123', '0000000000000000000000077', '0000004'), ('0000000000000123', '0000000000000000000000078', '0000007'), ('0000000000000456', '0000000000000000000000090', '0000009')")
            ' Empty keys give the highest number of all (0000009). A customer alone gives 0000007
            ' across its two files, and a customer with a file gives 0000004.
            Assert.Equal({"0000009"}, Column(oai.GetRecordsetToForm(Nothing, "MaxDocNo", 1, "", "", False), "MaxNo"))
            Assert.Equal({"0000007"}, Column(oai.GetRecordsetToForm(Nothing, "MaxDocNo", 1, "0000000000000123", "", False), "MaxNo"))
            Assert.Equal({"0000004"}, Column(oai.GetRecordsetToForm(Nothing, "MaxDocNo", 1, "0000000000000123", "0000000000000000000000077", False), "MaxNo"))
        End Using
    End Sub
End Class
