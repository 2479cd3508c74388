Imports Microsoft.Office.Interop.Outlook

''' <summary>
''' Tests of the "MishSaveCont" window, which writes an Outlook contact into TLB026A_Phn_Details.
''' With RadioButton2 checked, the entry is keyed by a customer's file instead of being a general
''' phone-book entry.
''' </summary>
Public Class ContactTests
    Private Shared Function Contact() As ContactItem
        Return New ContactItem With {.FullName = "דנה לוי", .CompanyName = "לוי ושות'", .Department = "משפטים", .JobTitle = "שותפה",
            .BusinessAddressStreet = "הרצל 1", .BusinessAddressCity = "תל אביב", .BusinessAddressPostalCode = "61000", .BusinessAddressCountry = "ישראל",
            .HomeAddressStreet = "הגפן 7", .HomeAddressCity = "חיפה",
            .BusinessTelephoneNumber = "03-1234567", .HomeTelephoneNumber = "04-7654321", .MobileTelephoneNumber = "050-1234567",
            .BusinessFaxNumber = "03-1111111", .Email1Address = "dana@example.com", .Email2Address = "d2@example.com"}
    End Function

    ''' <summary>
    ''' The expected row strings give these columns in this order, joined by "|".
    ''' </summary>
    Private Const Columns As String = "SELECT Account_no_phone, File_No_Phone, system_no, Att_No, type, LastFirst_Name, LastFirst_Nosaf, Address, City, Zip, Country, Phone_1, code_1, Phone_2, Code_2, Cellular_Phone, Fax, E_mail FROM TLB026A_Phn_Details"

    ''' <summary>Opens the contact's window, clicks its button and saves, in client/file mode when
    ''' a customer search text is given.</summary>
    Private Shared Sub Save(ByVal host As AddInHost, ByVal item As ContactItem, Optional ByVal customer As String = Nothing)
        Dim form As Form = host.Click(host.Open(item).CommandBars, "MishSaveCont")
        If customer IsNot Nothing Then
            AddInHost.Find(Of RadioButton)(form, "RadioButton2").Checked = True
            ' An empty customer text checks client mode but leaves Custcmb unset, which triggers
            ' the missing-client check.
            If customer <> "" Then AddInHost.Enter(AddInHost.Find(Of ComboBox)(form, "Custcmb"), customer)
        End If
        AddInHost.Find(Of Button)(form, "btnSave").PerformClick()
        AddInHost.Pump()
        ' Closing the window after each save makes the next call open a fresh one.
        form.Close()
    End Sub

    <Fact>
    Public Sub TheContactIsSavedIntoThePhoneBook()
        Using host As New AddInHost(TestData.Office)
            Save(host, Contact())
            Assert.Equal({"פעולה הסתיימה בהצלחה"}, host.Messages)
            ' A general entry gets all-nines account and file keys, Att_No 003 and type 001.
            ' Company, department and job title are joined with spaces into LastFirst_Nosaf. The
            ' business and home phones each carry a label in code_1 and Code_2.
            Assert.Equal({"9999999999999999|9999999999999999999999999|00001|003|001|דנה לוי|לוי ושות' משפטים שותפה|הרצל 1|תל אביב|61000|ישראל|03-1234567|עבודה|04-7654321|בית|050-1234567|03-1111111|dana@example.com"},
                         host.Rows(Columns))
        End Using
    End Sub

    <Fact>
    Public Sub AClientContactIsKeyedByItsFileAndASecondSaveIsRefused()
        Using host As New AddInHost(TestData.Office)
            Save(host, Contact(), "כה")
            Save(host, Contact(), "כה")
            ' The second save of the same contact into the same file is refused with its own
            ' message.
            Assert.Equal({"פעולה הסתיימה בהצלחה", "איש קשר כבר שמור במשפטית"}, host.Messages)
            ' Only one row exists after both saves. It holds customer 123 and file 77, with Att_No
            ' 999 and type "kes".
            Assert.Equal({"0000000000000123|0000000000000000000000077|00001|999|kes"},
                         host.Rows("SELECT Account_no_phone, File_No_Phone, system_no, Att_No, type FROM TLB026A_Phn_Details"))
        End Using
    End Sub

    <Fact>
    Public Sub TheHomeAddressIsTakenWithoutABusinessStreet()
        Using host As New AddInHost(TestData.Office)
            Dim item As ContactItem = Contact()
            ' With no business street, both the street and the city come from the home address;
            ' the business city is not used.
            item.BusinessAddressStreet = ""
            Save(host, item)
            Assert.Equal({"הגפן 7|חיפה"}, host.Rows("SELECT Address, City FROM TLB026A_Phn_Details"))
        End Using
    End Sub

    <Fact>
    Public Sub AContactNeedsANameAndAClientContactAClient()
        Using host As New AddInHost(TestData.Office)
            ' An empty contact fails for lack of a name. A client save with no customer fails
            ' next, and each check reports once, in this order.
            Save(host, New ContactItem)
            Save(host, Contact(), "")
            ' A file typed but not picked from the list.
            Dim form As Form = host.Click(host.Open(Contact()).CommandBars, "MishSaveCont")
            AddInHost.Find(Of RadioButton)(form, "RadioButton2").Checked = True
            AddInHost.Enter(AddInHost.Find(Of ComboBox)(form, "Custcmb"), "כה")
            Dim file As ComboBox = AddInHost.Find(Of ComboBox)(form, "Filecmb")
            file.SelectedIndex = -1
            ' The file has text but no selected index, so it matches no item in the list and is
            ' refused, and no row is written.
            file.Text = "חוזה"
            AddInHost.Find(Of Button)(form, "btnSave").PerformClick()
            AddInHost.Pump()
            Assert.Equal({"חסר שם", "בחר לקוח", "בחר תיק"}, host.Messages)
            Assert.Empty(host.Rows(Columns))
        End Using
    End Sub
End Class
