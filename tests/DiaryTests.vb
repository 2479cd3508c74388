Imports Microsoft.Office.Interop.Outlook

''' <summary>
''' Tests of the "MishDairyHiuv" billing window. It opens from an appointment and writes one Tlb018
''' row for the time spent.
''' </summary>
Public Class DiaryTests
    ''' <summary>
    ''' A single price-list row with rate 200. The rate test moves it to account "2", where it is
    ''' the first source taken.
    ''' </summary>
    Private Const PriceList As String = "INSERT INTO TLA019_Price VALUES ('00001', '1', 'מחירון רגיל', '1', 200, 1);"

    ''' <summary>Opens an appointment of the given length on the given day and its billing form.</summary>
    Private Shared Function OpenBilling(ByVal host As AddInHost, ByVal minutes As Integer, Optional ByVal day As String = "05/03/2024") As Form
        Dim meeting As New AppointmentItem With {.Subject = "פגישה עם לקוח", .Start = CDate(day & " 10:00")}
        ' End is set from the length in minutes, and the window reads the worked time from Start
        ' and End.
        meeting.End = meeting.Start.AddMinutes(minutes)
        Return host.Click(host.Open(meeting).CommandBars, "MishDairyHiuv")
    End Function

    ''' <summary>Picks the first customer found and clicks Save.</summary>
    Private Shared Sub Bill(ByVal form As Form)
        AddInHost.Enter(AddInHost.Find(Of ComboBox)(form, "Custcmb"), "כה")
        ' Button2 saves the billing, and Pump lets the result message arrive.
        AddInHost.Find(Of Button)(form, "Button2").PerformClick()
        AddInHost.Pump()
    End Sub

    <Fact>
    Public Sub TheAppointmentsTimeIsBilledAtTheFilesRate()
        Using host As New AddInHost(TestData.Office & PriceList)
            Bill(OpenBilling(host, 90))
            Assert.Equal({"פעולה הסתיימה בהצלחה"}, host.Messages)
            Assert.Equal({"2024|03|05|05/03/2024 00:00:00|0001|01|0001|0000000000000001|0002|0000000000000123|0000000000000123|1|0000000000000000000000077|350|01:30|01:30|1|ג|90|90|525|1|1|פגישה עם לקוח|0000000"},
                         host.Rows("SELECT Year_017, Month_017, Day, Date_18, Page_No, Line_No, L_Tax_Year_001, L_Account_No_001, C_Tax_Year_001, C_Account_No_001, Hiuv_Account_No, Status, File_No, Unit_Price, Amount_Total, Amount_Pay, Lehiuv, Dayofweek, CalculatedTotal, CalculatedPay, PayMoney, Price_Type, price_counter, Remarks, asmahta_no_pro FROM Tlb018"))
            ' MyDate records the day the save happened, not the meeting day.
            Assert.Equal(Date.Today, CDate(host.Rows("SELECT MyDate FROM Tlb018")(0)).Date)
        End Using
    End Sub

    <Fact>
    Public Sub TheChargeIsTheBilledTimeAtTheRateAndAFailedSaveIsNoSuccess()
        Using host As New AddInHost(TestData.Office & PriceList & "UPDATE TPA020 SET Mehiron_B_M = '9';")
            ' No price list is the default and the employee stands second: the first list is taken.
            Dim form As Form = OpenBilling(host, 90)
            Assert.Equal(0, AddInHost.Find(Of ComboBox)(form, "cmbMehiron").SelectedIndex)
            Assert.Empty(host.Messages)
            ' Billing one of the 90 hours lowers PayMoney to 350 × 60 / 60 = 350. The worked 01:30
            ' and 90 stay unchanged.
            AddInHost.Find(Of AxMSMask.AxMaskEdBox)(form, "Amount_Pay").CtlText = "01:00"
            Bill(form)
            Assert.Equal({"01:30|01:00|90|60|350"}, host.Rows("SELECT Amount_Total, Amount_Pay, CalculatedTotal, CalculatedPay, PayMoney FROM Tlb018"))

            ' The trigger aborts every later insert into Tlb018, so the next save fails with the
            ' database's error text.
            host.Execute("CREATE TRIGGER full BEFORE INSERT ON Tlb018 BEGIN SELECT RAISE(ABORT, 'disk full'); END;")
            form = OpenBilling(host, 90)
            Bill(form)
            Assert.Equal(2, host.Messages.Count)
            Assert.Contains("disk full", host.Messages(1))
            ' A failed save keeps the window open and gives no success message, and the table
            ' still holds only the first row.
            Assert.True(form.Visible)
            Assert.Single(host.Rows("SELECT * FROM Tlb018"))
        End Using
    End Sub

    <Fact>
    Public Sub HoursAreShownAndCheckedAsHoursAndMinutes()
        Using host As New AddInHost(TestData.Office & PriceList)
            Dim shown As New List(Of String)
            ' 45 minutes show as 00:45 and 605 as 10:05. 1500 minutes (25 hours) are capped at
            ' 23:59.
            For Each minutes As Integer In {45, 605, 1500}
                Dim form As Form = OpenBilling(host, minutes)
                shown.Add(AddInHost.Find(Of AxMSMask.AxMaskEdBox)(form, "Amount_Total").CtlText)
                form.Close()
            Next
            Assert.Equal({"00:45", "10:05", "23:59"}, shown)

            Dim billing As Form = OpenBilling(host, 90)
            ' Saving before a customer is chosen gives the first message.
            AddInHost.Find(Of Button)(billing, "Button2").PerformClick()
            ' 25:00 is refused as an hours value. A billed 01:45 against 01:30 worked is refused
            ' after that.
            AddInHost.Find(Of AxMSMask.AxMaskEdBox)(billing, "Amount_Total").CtlText = "25:00"
            Bill(billing)
            AddInHost.Find(Of AxMSMask.AxMaskEdBox)(billing, "Amount_Total").CtlText = "01:30"
            AddInHost.Find(Of AxMSMask.AxMaskEdBox)(billing, "Amount_Pay").CtlText = "01:45"
            Bill(billing)
            ' The billed 01:45 is still in place here, yet only the date message appears. So the
            ' date is checked before the hours comparison.
            AddInHost.Find(Of AxMSMask.AxMaskEdBox)(billing, "Date_18msk").CtlText = "31/02/2024"
            Bill(billing)
            Assert.Equal({"בחר לקוח", "שדה שעות עבודה לא חוקי", "שעות עבודה קטן משעות חיוב", "תאריך לא חוקי"}, host.Messages)
            Assert.Empty(host.Rows("SELECT * FROM Tlb018"))
        End Using
    End Sub

    <Fact>
    Public Sub TheRateComesFromTheFirstSourceThatHasOne()
        ' Rates are set at several sources: the price list moves to account "2", tlb015 gives the
        ' worker on the file 380, and tlb016 gives the client's worker 330.
        Using host As New AddInHost(TestData.Office & PriceList &
            "UPDATE TLA019_Price SET account_no = '2';" &
            "INSERT INTO tlb015 VALUES ('0000000000000000000000077', '0001', '00001', '0000000000000001', 380);" &
            "INSERT INTO tlb016 VALUES ('0002', '00001', '0000000000000123', '0000000000000001', 330);")
            Dim form As Form = OpenBilling(host, 90)
            Dim rates As New List(Of String)
            For Each change As String In {"UPDATE TLA019_Price SET account_no = '1'", "DELETE FROM tlb015",
                                          "UPDATE TLA011_File SET Prcnt_Price = NULL", "DELETE FROM tlb016",
                                          "UPDATE THA001_Av SET Prcnt_Price = 0 WHERE Tax_Year = '0002'", ""}
                ' After each reading one source is removed, so the next reading falls to the next
                ' source down. A client Prcnt_Price of 0 counts as no rate, which leaves the
                ' worker's 400.
                rates.Add(CallByName(form, "f_set_price_hour", CallType.Method, "0000000000000123", "0000000000000000000000077", "1", "0000000000000001", ""))
                If change <> "" Then host.Execute(change)
            Next
            ' rate, currency, source: price list 6, worker on file 5, file 4, client-worker 3, client 2, worker 1
            Assert.Equal({"200.0016", "380.0015", "350.0014", "330.0013", "300.0012", "400.0011"}, rates)
        End Using
    End Sub

    <Fact>
    Public Sub EachBillingOfAMonthTakesTheNextPage()
        Using host As New AddInHost(TestData.Office & PriceList)
            Bill(OpenBilling(host, 90))
            Bill(OpenBilling(host, 60))
            Bill(OpenBilling(host, 30, "02/04/2024"))
            ' Two March billings take pages 0001 and 0002. The April billing starts again at 0001.
            Assert.Equal({"03|0001", "03|0002", "04|0001"}, host.Rows("SELECT Month_017, Page_No FROM Tlb018 ORDER BY Month_017, Page_No"))
        End Using
    End Sub
End Class
