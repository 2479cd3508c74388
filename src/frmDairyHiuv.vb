''' <summary>
''' A data-entry form for one time-billing row: it gathers a worker, a customer, that customer's
''' file and a price list, takes the date, duration and subject from the appointment exposed by
''' oaiIW, and writes the row to Tlb018. Every database call goes through oai, either through
''' GetRecordsetToForm or through SQL opened on oai.oleDbConn. Enter moves focus along a chain:
''' Custcmb, Filecmb, Amount_Total, Amount_Pay, Remarks. Customers are fetched only when Enter is
''' pressed in Custcmb, and choosing a customer reloads the file list. Saving prices the hour
''' through the fallback chain in f_set_price_hour, and every close path ends by closing oai's
''' connection.
''' </summary>
Public Class frmDairyHiuv
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caller must set this before the form loads, because Load dereferences it at once. The
    ''' Closing handler closes its connection and sets it to Nothing, so a form instance cannot
    ''' reuse it after closing.
    ''' </summary>
    Public oai As OutAddIn
    ''' <summary>
    ''' The caller must set this before the form loads. Load reads thisAppointmentItem's Start, End
    ''' and Subject from it to prefill the date, the two durations and the remarks.
    ''' </summary>
    Public oaiIW As InspectorWrapper
    ''' <summary>
    ''' These hold the most recent query results for the customer, file and account lookups. Button1
    ''' and a successful save close each one inside its own Try, because any of them may be unopened
    ''' or already Nothing.
    ''' </summary>
    Dim custRs As New ADODB.Recordset
    Dim fileRs As New ADODB.Recordset
    Dim accountRs As New ADODB.Recordset
    ''' <summary>
    ''' Backing lists for the combo DataSource bindings. Each search builds a new list instead of
    ''' clearing the old one, so the rebinding always sees a fresh object.
    ''' </summary>
    Dim arrCust As New ArrayList
    Dim arrFile As New ArrayList
    Dim arrAccount As New ArrayList
    Dim arrMehiron As New ArrayList
    ''' <summary>
    ''' Toggles between the two customer captions. The caption decides the lookup mode passed to
    ''' GetRecordsetToForm (1 or 2) and whether the list shows v1 or v2, but the change only takes
    ''' effect on the next search.
    ''' </summary>
    Private Sub lblCust_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCust.DoubleClick
        If lblCust.Text = "שם לקוח" Then
            lblCust.Text = "מס לקוח"
        Else
            lblCust.Text = "שם לקוח"
        End If
    End Sub

    ''' <summary>
    ''' File-caption counterpart of lblCust_DoubleClick: it picks mode 1 or 2 and v1 or v2 for the
    ''' next file lookup.
    ''' </summary>
    Private Sub lblFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFile.DoubleClick
        If lblFile.Text = "שם תיק" Then
            lblFile.Text = "מס תיק"
        Else
            lblFile.Text = "שם תיק"
        End If
    End Sub

    ''' <summary>
    ''' Reloads the file list for the selected customer, with no search text, so every file that
    ''' GetRecordsetToForm returns for that customer is listed. Custcmb_KeyDown triggers it, and so
    ''' does Custcmb_Click through a direct call.
    ''' </summary>
    Private Sub Custcmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Custcmb.SelectedIndexChanged
        ' Reset first: if the lookup below throws, fileRs is an unopened Recordset, and the second
        ' Try reports the failure instead of listing stale rows.
        fileRs = New ADODB.Recordset
        Dim shoras As String
        ' Unbinding the list (DataSource = Nothing) can raise this event with SelectedIndex -1.
        ' This guard skips those calls, and so does an empty customer box.
        If Custcmb.Text <> "" And Custcmb.SelectedIndex >= 0 Then
            Try
                Filecmb.DataSource = Nothing
                Filecmb.Items.Clear()
                arrFile = New ArrayList
                ' The caption picks lookup mode 1 or 2. SelectedValue is the customer's v3 value,
                ' bound from Account_No in Custcmb_KeyDown.
                If lblFile.Text = "שם תיק" Then
                    fileRs = oai.GetRecordsetToForm("", "Filecmb", 1, Custcmb.SelectedValue.ToString, "", False)
                Else
                    fileRs = oai.GetRecordsetToForm("", "Filecmb", 2, Custcmb.SelectedValue.ToString, "", False)
                End If
            Catch ex As Exception
                MsgBox(ex.Message + " -  oai - Custcmb_SelectedIndexChanged")
            End Try
            Try
                ' Each record becomes an ArrayRec5 built from Description, FrmtFileNo and File_No.
                ' The binding below shows v1 or v2 and uses v3 as the value, so
                ' Filecmb.SelectedValue is what later reaches f_set_price_hour and the File_No
                ' column.
                If fileRs.EOF = False Then
                    fileRs.MoveFirst()
                    While fileRs.EOF = False
                        arrFile.Add(New ArrayRec5(fileRs.Fields("Description").Value.ToString, fileRs.Fields("FrmtFileNo").Value.ToString, fileRs.Fields("File_No").Value.ToString, "", ""))
                        fileRs.MoveNext()
                    End While
                    Filecmb.DataSource = arrFile
                    If lblFile.Text = "שם תיק" Then
                        Filecmb.DisplayMember = "v1"
                    Else
                        Filecmb.DisplayMember = "v2"
                    End If
                    Filecmb.ValueMember = "v3"
                    ' The first file is preselected, so Filecmb_KeyDown's Enter usually just moves
                    ' focus on. When the query returns no rows, the list stays empty and Button2
                    ' refuses to save.
                    Filecmb.SelectedIndex = 0
                End If
            Catch ex As Exception
                MsgBox(ex.Message + " fileRs.EOF - Custcmb_SelectedIndexChanged")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Enter with a customer already selected only moves focus to Filecmb. Otherwise the typed text
    ''' becomes a search through GetRecordsetToForm, the results are rebound, the first match is
    ''' selected and focus moves on. Other keys do nothing here except replace custRs with a new
    ''' Recordset.
    ''' </summary>
    Private Sub Custcmb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Custcmb.KeyDown
        custRs = New ADODB.Recordset
        If e.KeyValue = Keys.Enter Then
            ' Suppressing the key press keeps Enter from also being handled by the combo itself
            ' after the search.
            e.SuppressKeyPress = True
            If Custcmb.SelectedIndex > -1 Then
                Filecmb.Focus()
            Else
                Try
                    Custcmb.DataSource = Nothing
                    Custcmb.Items.Clear()
                    arrCust = New ArrayList
                    If lblCust.Text = "שם לקוח" Then
                        ' The typed text is passed as the filter. Because Custcmb.Text is read
                        ' before the list is cleared, the search uses what the user typed and not
                        ' a previous selection.
                        custRs = oai.GetRecordsetToForm(Custcmb.Text, "Custcmb", 1, "", "", False)
                    Else
                        custRs = oai.GetRecordsetToForm(Custcmb.Text, "Custcmb", 2, "", "", False)
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message + " -  oai - Custcmb_KeyDown")
                End Try
                Try
                    If custRs.EOF = False Then
                        custRs.MoveFirst()

                        While custRs.EOF = False
                            arrCust.Add(New ArrayRec5(custRs.Fields("name_009").Value.ToString, custRs.Fields("FrmtAccountNo").Value.ToString, custRs.Fields("Account_No").Value.ToString, "", ""))
                            custRs.MoveNext()
                        End While
                        Custcmb.DataSource = arrCust
                        If lblCust.Text = "שם לקוח" Then
                            Custcmb.DisplayMember = "v1"
                        Else
                            Custcmb.DisplayMember = "v2"
                        End If
                        Custcmb.ValueMember = "v3"
                        ' DataSource is bound before ValueMember is set. Going through -1 and then
                        ' 0 makes SelectedIndexChanged run again with ValueMember already set to
                        ' v3, so the file list is loaded for the first match's Account_No.
                        Custcmb.SelectedIndex = -1
                        Custcmb.SelectedIndex = 0
                        Filecmb.Focus()
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message + " custRs.EOF - Custcmb_KeyDown")
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' A mouse click reruns the file lookup even when the selection has not changed.
    ''' </summary>
    Private Sub Custcmb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Custcmb.Click
        Custcmb_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Works like Custcmb_KeyDown for files, but only while a customer is selected, since the
    ''' lookup is filtered by Custcmb.SelectedValue. With a file already selected, Enter moves focus
    ''' to Amount_Total.
    ''' </summary>
    Private Sub Filecmb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Filecmb.KeyDown
        fileRs = New ADODB.Recordset
        Dim shoras As String
        If e.KeyValue = Keys.Enter And Custcmb.SelectedIndex >= 0 Then
            e.SuppressKeyPress = True
            If Filecmb.SelectedIndex > -1 Then
                Amount_Total.Focus()
            Else
                Try
                    Filecmb.DataSource = Nothing
                    Filecmb.Items.Clear()
                    arrFile = New ArrayList
                    If lblFile.Text = "שם תיק" Then
                        ' Unlike the load in Custcmb_SelectedIndexChanged, this search passes the
                        ' typed file text as the filter, in the mode given by the file caption.
                        fileRs = oai.GetRecordsetToForm(Filecmb.Text, "Filecmb", 1, Custcmb.SelectedValue.ToString, "", False)
                    Else
                        fileRs = oai.GetRecordsetToForm(Filecmb.Text, "Filecmb", 2, Custcmb.SelectedValue.ToString, "", False)
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message + " oai - Filecmb_KeyDown")
                End Try
                Try
                    If fileRs.EOF = False Then
                        fileRs.MoveFirst()
                        While fileRs.EOF = False
                            arrFile.Add(New ArrayRec5(fileRs.Fields("Description").Value.ToString, fileRs.Fields("FrmtFileNo").Value.ToString, fileRs.Fields("File_No").Value.ToString, "", ""))
                            fileRs.MoveNext()
                        End While
                        Filecmb.DataSource = arrFile
                        If lblFile.Text = "שם תיק" Then
                            Filecmb.DisplayMember = "v1"
                        Else
                            Filecmb.DisplayMember = "v2"
                        End If
                        Filecmb.ValueMember = "v3"
                        Filecmb.SelectedIndex = 0
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message + " fileRs.EOF - Filecmb_KeyDown")
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Order matters. Captions are first set from oai's BMCustNo and BMFileNo, then the worker and
    ''' price lists are filled, the appointment fills the date, durations and remarks, and finally
    ''' TPA023 settings 12 and 77 overwrite the file and customer captions. Each block has its own
    ''' Try, so a failure in one still lets the rest of the form fill.
    ''' </summary>
    Private Sub frmDairyHiuv_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim account_noIndex As Integer
        Dim i As Integer = 0
        Dim myErr As Integer = 0
        If oai.BMCustNo = True Then
            lblCust.Text = "מס לקוח"
        Else
            lblCust.Text = "שם לקוח"
        End If

        If oai.BMFileNo = True Then
            lblFile.Text = "מס תיק"
        Else
            lblFile.Text = "שם תיק"
        End If
        ' Appends oai.SystemName to the title each time the form loads.
        Me.Text += " -  מע' " + oai.SystemName
        Try
            AccountCmb.DataSource = Nothing
            AccountCmb.Items.Clear()
            arrAccount = New ArrayList
            ' Fills the worker combo with every account that GetRecordsetToForm returns for
            ' AccountCmb in mode 1, showing Name_009 and using Account_No as the value.
            accountRs = oai.GetRecordsetToForm("", "AccountCmb", 1, "", "", False)

        Catch ex As Exception
            MsgBox(ex.Message + " oai - frmDairyHiuv_Load - AccountCmb")
        End Try
        Try
            If accountRs.EOF = False Then
                accountRs.MoveFirst()
                While accountRs.EOF = False
                    arrAccount.Add(New ArrayRec5(accountRs.Fields("Name_009").Value.ToString, "", accountRs.Fields("Account_No").Value.ToString, "", ""))
                    ' Preselects the row whose Account_No equals oai.currAccountNo; if several
                    ' match, the last one wins. account_noIndex starts at 0, so with no match the
                    ' first worker is selected.
                    If accountRs.Fields("Account_No").Value.ToString = oai.currAccountNo Then
                        account_noIndex = i
                    End If
                    i = i + 1
                    accountRs.MoveNext()
                End While
                AccountCmb.DataSource = arrAccount
                AccountCmb.DisplayMember = "v1"
                AccountCmb.ValueMember = "v3"
                AccountCmb.SelectedIndex = account_noIndex
            End If
            ' accountRs is closed and dropped here, then reused as a fresh Recordset for each
            ' later query in Load.
            accountRs.Close()
            accountRs = Nothing
        Catch ex As Exception
            MsgBox(ex.Message + " accountRs.EOF - frmDairyHiuv_Loadmyerr = " + myErr.ToString)
        End Try

        Dim sSQL As String

        Try
            cmbMehiron.DataSource = Nothing
            cmbMehiron.Items.Clear()
            arrMehiron = New ArrayList
            accountRs = New ADODB.Recordset
            ' Lists the price lists of the current system (oai.currSys). F_QuotationMarks doubles
            ' any single quote so the value stays inside the SQL string literal.
            sSQL = "select * from TLA019_Price where SystemNo19 = '" & F_QuotationMarks(oai.currSys) & "'"
            accountRs.Open(sSQL, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Catch ex As Exception
            MsgBox(ex.Message + " oai - frmDairyHiuv_Load - AccountCmb")
        End Try
        Try
            If accountRs.EOF = False Then
                accountRs.MoveFirst()
                i = 0
                account_noIndex = 0
                While accountRs.EOF = False
                    arrMehiron.Add(New ArrayRec5(accountRs.Fields("Description").Value.ToString, "", accountRs.Fields("Counter").Value.ToString, "", ""))
                    ' Preselects the price list whose Counter equals Mehiron_B_M in oai.dcfn. With
                    ' no match, the first price list is selected.
                    If accountRs.Fields("Counter").Value.ToString = oai.dcfn.Fields("Mehiron_B_M").Value.ToString Then
                        account_noIndex = i
                    End If
                    i = i + 1
                    accountRs.MoveNext()
                End While
                cmbMehiron.DataSource = arrMehiron
                cmbMehiron.DisplayMember = "v1"
                cmbMehiron.ValueMember = "v3"
                cmbMehiron.SelectedIndex = account_noIndex
            End If
            accountRs.Close()
        Catch ex As Exception
            MsgBox(ex.Message + " mehiron - frmDairyHiuv_Loadmyerr = " + myErr.ToString)
        End Try

        Try
            ' The date is written as dd/MM/yyyy. Button2 depends on that layout, because it reads
            ' the day, month and year by fixed positions 0, 3 and 6.
            If oaiIW.thisAppointmentItem.Start.Date.ToString <> "" Then
                Me.Date_18msk.CtlText = Format(oaiIW.thisAppointmentItem.Start, "dd/MM/yyyy").ToString
            End If
        Catch ex As Exception
            MsgBox(ex.Message + " oai.m_olAppointmentItem.Start.Date.ToString - frmDairyHiuv_Load")
        End Try

        Dim stracted_time_interval_min_B As String
        Try
            If oaiIW.thisAppointmentItem.Start.Date.ToString <> "" Then
                ' The duration is the whole minutes from Start to End, turned into HH:MM by
                ' convertMinToHour. Both the worked and billed boxes get the same value, so by
                ' default the full time is billed.
                stracted_time_interval_min_B = convertMinToHour(DateDiff(DateInterval.Minute, oaiIW.thisAppointmentItem.Start, _
                                                                oaiIW.thisAppointmentItem.End))

                Amount_Total.CtlText = stracted_time_interval_min_B
                Amount_Pay.CtlText = stracted_time_interval_min_B
            End If
        Catch ex As Exception
            MsgBox(ex.Message + " Amount_Total.Text - frmDairyHiuv_Load")
        End Try
        Try
            ' The subject becomes the remark only when it is non-empty, so an empty subject leaves
            ' Remarks as the designer set it.
            If oaiIW.thisAppointmentItem.Subject IsNot Nothing Then
                If oaiIW.thisAppointmentItem.Subject.ToString <> "" Then
                    Remarks.Text = oaiIW.thisAppointmentItem.Subject.ToString
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message + " FormRemarks.Text - frmDairyHiuv_Load")
        End Try

        Try
            sSQL = "SELECT descr FROM TPA023 WHERE [systemnop23]='" & F_QuotationMarks(oai.currSys) & "' and line_no = 12 AND wrkr='0000000000000000'"
            accountRs = New ADODB.Recordset
            accountRs.Open(sSQL, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            If accountRs.EOF = False Then
                accountRs.MoveFirst()
                ' A descr that is not an integer makes CInt throw. The caption then keeps the
                ' value from BMFileNo, and the Close below is skipped.
                If CInt(accountRs.Fields("descr").Value.ToString) = 1 Then
                    lblFile.Text = "מס תיק"
                Else
                    lblFile.Text = "שם תיק"
                End If
            Else
                lblFile.Text = "שם תיק"
            End If
            accountRs.Close()
            accountRs = Nothing
        Catch ex As Exception
            MsgBox(ex.Message + " lblFile.Text - frmDairyHiuv_Load")
        End Try

        Try
            sSQL = "SELECT descr FROM TPA023 WHERE [systemnop23]='" & F_QuotationMarks(oai.currSys) & "' and line_no = 77 AND wrkr='0000000000000000'"
            accountRs = New ADODB.Recordset
            accountRs.Open(sSQL, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            If accountRs.EOF = False Then
                accountRs.MoveFirst()
                If CInt(accountRs.Fields("descr").Value.ToString) = 1 Then
                    lblCust.Text = "מס לקוח"
                Else
                    lblCust.Text = "שם לקוח"
                End If
            Else
                lblCust.Text = "שם לקוח"
            End If
            accountRs.Close()
            accountRs = Nothing
        Catch ex As Exception
            MsgBox(ex.Message + " lblCust.Text - frmDairyHiuv_Load")
        End Try


    End Sub

    ''' <summary>
    ''' Turns whole minutes into HH:MM text. The hours are rounded to two decimals, and their first
    ''' one or two characters give the hour. The minute part is what remains after subtracting
    ''' hour×60. For example, 90 minutes gives 1.50, then "01:", then 30 left, so "01:30", and 30
    ''' minutes gives "00:30".
    ''' </summary>
    Private Function convertMinToHour(ByVal minit As Integer) As String
        Dim strReturn As String
        Dim errStr As String
        Dim intPart As Integer
        Try
            ' Rounding to two decimals cannot push an integer minute count across a whole hour.
            ' The closest case, 59/60 = 0.983, rounds to 0.98 and stays in hour 0.
            Dim dblHours As Double = CDbl(Format(minit / 60, "#,###.00"))
            If dblHours < 10 Then
                strReturn = "0" & dblHours.ToString.Substring(0, 1) & ":"
                intPart = dblHours.ToString.Substring(0, 1)
            Else
                ' After rounding, any value above 23 hours returns "23:59". For example, 1390
                ' minutes gives 23.17 and returns 23:59, while 1380 minutes gives exactly 23 and
                ' returns "23:00".
                If dblHours > 23 Then
                    convertMinToHour = "23:59"
                    Exit Function
                Else
                    strReturn = dblHours.ToString.Substring(0, 2) & ":"
                    intPart = dblHours.ToString.Substring(0, 2)
                End If
            End If
            ' intPart is reused: it held the hour, and now holds the leftover minutes, which get a
            ' leading zero below 10 (for example 5 becomes "05").
            intPart = minit - (60 * intPart)
            If intPart < 10 Then
                strReturn = strReturn & "0" & intPart.ToString
            Else
                strReturn = strReturn & intPart.ToString
            End If
            convertMinToHour = strReturn
        Catch ex As Exception
            ' On failure, the function shows a message and returns Nothing.
            MsgBox(Err.Description + "convertMinToHour --- errStr = " & errStr)
        End Try
    End Function

    ''' <summary>
    ''' Cancel path. It closes the three lookup recordsets while ignoring errors, because any of
    ''' them may be unopened or already Nothing, and then closes the form, which runs the Closing
    ''' handler.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            custRs.Close()
            custRs = Nothing
        Catch ex As Exception

        End Try
        Try
            fileRs.Close()
            fileRs = Nothing
        Catch ex As Exception

        End Try

        Try
            accountRs.Close()
            accountRs = Nothing
        Catch ex As Exception

        End Try

        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates the selections, the date and both HH:MM durations. It then finds the next page
    ''' number for the month, prices the hour through f_set_price_hour and adds one Tlb018 row
    ''' through the same recordset used for the page query. After saving, it closes the lookups and
    ''' the form.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Avoid undefined variables
        Dim sSQL As String
        Dim workDate As Date, bymonth As String, dayY As String = "", year As String = ""
        Dim dayofweek As String, page_no As String, Line_no As String
        Dim unit_price As String

        ' Every required selection must be made before anything is computed, since SelectedValue
        ' is read later without null checks.
        If Custcmb.SelectedIndex < 0 Then
            MsgBox("בחר לקוח", MsgBoxStyle.Critical, "משפטית")
            Exit Sub
        End If
        If Filecmb.SelectedIndex < 0 Then
            MsgBox("בחר תיק", MsgBoxStyle.Critical, "משפטית")
            Exit Sub
        End If
        If IsDate(Date_18msk.CtlText) = False Then
            MsgBox("תאריך לא חוקי", MsgBoxStyle.Critical, "משפטית")
            Exit Sub
        End If
        If Custcmb.SelectedIndex < 0 Then
            MsgBox("בחר לקוח", MsgBoxStyle.Critical, "משפטית")
            Exit Sub
        End If
        If AccountCmb.SelectedIndex < 0 Then
            MsgBox("בחר עובד", MsgBoxStyle.Critical, "משפטית")
            Exit Sub
        End If
        If cmbMehiron.SelectedIndex < 0 Then
            MsgBox("בחר מחירון", MsgBoxStyle.Critical, "משפטית")
            Exit Sub
        End If
        ' Both durations must pass checkHour (exact HH:MM, 00–23 and 00–59). The fixed-position
        ' Substring calls below rely on that.
        If checkHour(Amount_Total.CtlText) = False Then
            MsgBox("שדה שעות עבודה לא חוקי", MsgBoxStyle.Critical, "משפטית")
            Exit Sub
        End If
        If checkHour(Amount_Pay.CtlText) = False Then
            MsgBox("שדה שעות חיוב לא חוקי", MsgBoxStyle.Critical, "משפטית")
            Exit Sub
        End If
        ' The billed time may not exceed the worked time. Hours are compared first and minutes
        ' only when the hours are equal. For example, worked "01:30" with billed "01:45" is
        ' rejected.
        If CInt(Amount_Total.CtlText.Substring(0, 2)) < CInt(Amount_Pay.CtlText.Substring(0, 2)) Then
            MsgBox("שעות עבודה קטן משעות חיוב", MsgBoxStyle.Critical, "משפטית")
            Exit Sub
        End If
        If CInt(Amount_Total.CtlText.Substring(0, 2)) = CInt(Amount_Pay.CtlText.Substring(0, 2)) Then
            If CInt(Amount_Total.CtlText.Substring(3, 2)) < CInt(Amount_Pay.CtlText.Substring(3, 2)) Then
                MsgBox("שעות עבודה קטן משעות חיוב", MsgBoxStyle.Critical, "משפטית")
                Exit Sub
            End If
        End If


        Dim remark As String = Me.Remarks.Text
        ' The date text is read as dd/MM/yyyy by position, the layout Load writes. The same slices
        ' fill the Year_017, Month_017 and Day columns.
        workDate = New Date(CInt(Date_18msk.CtlText.Substring(6, 4)), CInt(Date_18msk.CtlText.Substring(3, 2)), CInt(Date_18msk.CtlText.Substring(0, 2)))

        year = Date_18msk.CtlText.Substring(6, 4)
        bymonth = Date_18msk.CtlText.Substring(3, 2)
        dayY = Date_18msk.CtlText.Substring(0, 2)
        ' Defaults for the first row of a month: page "0001" and line "01". Line_no is never
        ' changed.
        page_no = "0001"
        Line_no = "01"
        ' Reads every active row (Status 1) for this year, month and system, ordered by page_no.
        ' The recordset is opened with an optimistic lock because the new row is added through it.
        sSQL = "SELECT * FROM Tlb018 WHERE [Year_017] = '" & F_QuotationMarks(year) & "' AND " & _
                    "[Month_017] = '" & F_QuotationMarks(bymonth) & "' AND [Status]='1' and " & _
                    "C_System_No_001 = '" & F_QuotationMarks(oai.currSys) & "' order by page_no"
        Dim rs As New ADODB.Recordset
        rs.Open(sSQL, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        If rs.EOF = False Then
            ' The last row carries the highest page, and the new row takes the next one, formatted
            ' to four digits. For example, a last page of "0007" gives "0008".
            rs.MoveLast()
            page_no = Format(CInt(rs.Fields("Page_No").Value.ToString) + 1, "0000")
        End If
        ' DayOfWeek.ToString always yields the English enum name, whatever the culture, so these
        ' checks map each day to its one-letter code for the Dayofweek column.
        dayofweek = workDate.DayOfWeek.ToString
        If dayofweek.ToLower = "sunday" Then dayofweek = "א"
        If dayofweek.ToLower = "monday" Then dayofweek = "ב"
        If dayofweek.ToLower = "tuesday" Then dayofweek = "ג"
        If dayofweek.ToLower = "wednesday" Then dayofweek = "ד"
        If dayofweek.ToLower = "thursday" Then dayofweek = "ה"
        If dayofweek.ToLower = "friday" Then dayofweek = "ו"
        If dayofweek.ToLower = "saturday" Then dayofweek = "ש"
        ' Both durations are turned into total minutes. For example, "02:15" gives 135. The billed
        ' minutes drive the cost, and the worked minutes are stored as CalculatedTotal.
        Dim minutes As Integer = CInt(Amount_Total.CtlText.Substring(0, 2)) * 60 + CInt(Amount_Total.CtlText.Substring(3, 2))
        Dim payMinutes As Integer = CInt(Amount_Pay.CtlText.Substring(0, 2)) * 60 + CInt(Amount_Pay.CtlText.Substring(3, 2))
        Dim sminutes As String = minutes.ToString
        ' Formats the hours with two decimals, then pads them to five characters. For example, 30
        ' minutes gives ".50" and then "00.50", and 90 minutes gives "1.50" and then "01.50".
        ' Since checkHour caps input at 23:59, the length never exceeds five.
        Dim shours As String = Format(CDbl(sminutes) / 60, ".00")
        If Len(shours) = 3 Then
            shours = "00" & shours
        ElseIf Len(shours) = 4 Then
            shours = "0" & shours
        ElseIf Len(shours) = 5 Then
        Else
            MsgBox("העידכון נכשל!", MsgBoxStyle.Critical, "משפטית")
            Exit Sub
        End If
        ' Rebuilds HH:MM from the padded hours. For example, "01.50" gives "01", then 60 minutes,
        ' then 90 − 60 = 30, so "01:30".
        Dim f_hour As String = shours.Substring(0, 2)
        Dim temp_hour As Double = CDbl(f_hour) * 60
        shours = temp_hour.ToString
        shours = Format(CDbl(sminutes) - CDbl(shours), "00")
        f_hour &= ":" & shours
        ' This form passes an empty group argument, so the two group-based steps in
        ' f_set_price_hour never run from here. The result is the price with two decimals followed
        ' by two more characters.
        Dim unitprice_and_price_type As String = f_set_price_hour(Custcmb.SelectedValue.ToString, _
                                       Filecmb.SelectedValue.ToString, cmbMehiron.SelectedValue.ToString, _
                                       AccountCmb.SelectedValue.ToString, "")
        Dim price_type As String
        ' The return value ends with the currency digit and then the fee-code digit. The
        ' next-to-last character is therefore the currency. For example, "350.0023" gives
        ' price_type "2" and unit_price "350.00". The split assumes both trailing parts are one
        ' digit.
        If IsNumeric(unitprice_and_price_type.Substring(unitprice_and_price_type.Length - 2, 1)) = True Then
            price_type = unitprice_and_price_type.Substring(unitprice_and_price_type.Length - 2, 1)
        End If
        ' Removing the last two characters leaves the formatted price. For example, when nothing
        ' was found, ".0020" leaves ".00", which CDbl reads as 0.
        unit_price = unitprice_and_price_type.Substring(0, Len(unitprice_and_price_type) - 2)
        ' Cost is the billed minutes (Amount_Pay) times the hourly rate over 60. 90 minutes at
        ' 350.00 gives 525.00.
        Dim amount_pay_cost As String = Format(payMinutes * CDbl(unit_price) / 60, "#########.00")

        Try
            ' AddNew and Update go through the recordset opened by the page query, so that query's
            ' connection and lock type must allow inserts.
            rs.AddNew()
            rs.Fields("Year_017").Value = year
            rs.Fields("Month_017").Value = bymonth
            rs.Fields("Day").Value = dayY
            rs.Fields("Date_18").Value = Date_18msk.CtlText
            rs.Fields("page_no").Value = page_no
            rs.Fields("Line_No").Value = Line_no
            ' Tax year "0001" goes with the worker account and "0002" with the customer account.
            ' f_set_price_hour uses the same pairing when it looks up tha001_av.
            rs.Fields("L_Tax_Year_001").Value = "0001"
            rs.Fields("L_System_No_001").Value = oai.currSys
            rs.Fields("L_Account_No_001").Value = AccountCmb.SelectedValue.ToString
            rs.Fields("C_Tax_Year_001").Value = "0002"
            rs.Fields("C_System_No_001").Value = oai.currSys
            rs.Fields("C_Account_No_001").Value = Custcmb.SelectedValue.ToString
            rs.Fields("Hiuv_Account_No").Value = Custcmb.SelectedValue.ToString
            rs.Fields("Status").Value = "1"
            rs.Fields("File_No").Value = Filecmb.SelectedValue.ToString
            rs.Fields("Unit_Price").Value = unit_price
            ' Currency is always written as "2", whatever currency f_set_price_hour found.
            rs.Fields("Currency").Value = "2"
            rs.Fields("Amount_Total").Value = Amount_Total.CtlText
            rs.Fields("Amount_Pay").Value = Amount_Pay.CtlText
            ' Lehiuv is "1" when any time is billed and "9" when the billed time is exactly
            ' "00:00".
            If Amount_Pay.CtlText <> "00:00" Then
                rs.Fields("Lehiuv").Value = "1"
            Else
                rs.Fields("Lehiuv").Value = "9"
            End If
            rs.Fields("Dayofweek").Value = dayofweek
            ' CalculatedTotal and CalculatedPay store plain minute counts, for example "90", next
            ' to the HH:MM texts.
            rs.Fields("CalculatedTotal").Value = sminutes
            rs.Fields("CalculatedPay").Value = payMinutes.ToString
            rs.Fields("PayMoney").Value = amount_pay_cost
            rs.Fields("incmaam").Value = "1"
            rs.Fields("Price_Type").Value = price_type
            rs.Fields("price_counter").Value = cmbMehiron.SelectedValue.ToString
            rs.Fields("Remarks").Value = Remarks.Text
            rs.Fields("asmahta_no_pro").Value = "0000000"
            rs.Fields("MyDate").Value = Date.Now.ToString
            rs.Update()
            rs.Close()
            rs = Nothing
        Catch ex As Exception
            MsgBox(Err.Description + " - save - update d - add new row")
            Exit Sub
        End Try
        ' The success message appears only after Update and Close succeed. The catch above exits
        ' before it, and the form stays open.
        MsgBox("פעולה הסתיימה בהצלחה", MsgBoxStyle.OkOnly, "משפטית")

        ' Same cleanup as Button1, so saving also ends in the Closing handler.
        Try
            custRs.Close()
            custRs = Nothing
        Catch ex As Exception

        End Try
        Try
            fileRs.Close()
            fileRs = Nothing
        Catch ex As Exception

        End Try

        Try
            accountRs.Close()
            accountRs = Nothing
        Catch ex As Exception

        End Try

        Me.Close()
    End Sub

    ''' <summary>
    ''' Accepts only text of exactly five characters, as HH:MM with HH from 00 to 23, MM from 00 to
    ''' 59 and a colon in the middle. For example, "08:30" passes, while "8:30" (length 4) and
    ''' "24:00" fail.
    ''' </summary>
    Private Function checkHour(ByVal sHour As String) As Boolean
        checkHour = False
        If sHour = "" Then Exit Function
        If sHour.Length <> 5 Then Exit Function
        If IsNumeric(sHour.Substring(0, 2)) = False Then Exit Function
        If CInt(sHour.Substring(0, 2)) < 0 Or CInt(sHour.Substring(0, 2)) > 23 Then Exit Function
        If IsNumeric(sHour.Substring(3, 2)) = False Then Exit Function
        If CInt(sHour.Substring(3, 2)) < 0 Or CInt(sHour.Substring(3, 2)) > 59 Then Exit Function
        If sHour.Substring(2, 1) <> ":" Then Exit Function

        Return True
    End Function

    ''' <summary>
    ''' Finds the hourly price through a fixed fallback chain. Each step runs only while FixFee is
    ''' still 0, and the first hit sets FixFee and a fee code. The order is: price list with model 2
    ''' (code 6), file and worker (5), file (4), customer and worker (3), customer and group (8),
    ''' customer (2), group table (7), worker (1). It returns the price as ".00" text, then
    ''' retCurrency, then FrmtFee. For example, 350 with currency 2 and code 3 gives "350.0023".
    ''' </summary>
    Function f_set_price_hour(ByVal scust As String, ByVal sfile As String, ByVal smehiron As String, ByVal swrkr As String, _
                          ByVal skvusa As String) As String
        Dim FrmtFee As String = "0"
        Dim retFeeType As String
        Dim Ausrs As ADODB.Recordset
        Dim myErrStr As String = ""
        Dim retFeeFixed As String = "0"
        Dim retFixFrmt As String
        Dim FixFee As Double = 0.0
        Dim sSQL As String
        Dim retFixFee As Double
        Dim retCurrency As Integer
        Dim iModel As Integer
        Try
            myErrStr = "1"
            ' This query looks up the chosen price list by counter in system '00001', not in
            ' oai.currSys.
            sSQL = "SELECT * FROM TLA019_Price WHERE [counter] = '" & F_QuotationMarks(smehiron) & "' and [SystemNo19]='00001'"
            Ausrs = New ADODB.Recordset
            Ausrs.Open(sSQL, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

            ' Defaults used when the price-list row leaves a field empty: a base fee of 100,
            ' currency 2 and model 1. iModel comes from the price list's account_no column.
            retFixFee = 100
            retCurrency = 2
            myErrStr = "2"
            iModel = 1

            If Ausrs.EOF = False Then
                Ausrs.MoveFirst()
                ' Field values are turned into text first, so a DBNull reads as empty text and is
                ' rejected by the empty check. Each rule in this function keeps this pattern.
                If IsDBNull(Ausrs.Fields("account_no").Value.ToString) = False Then
                    If Ausrs.Fields("account_no").Value.ToString <> "" Then
                        iModel = CInt(Ausrs.Fields("account_no").Value.ToString)
                    End If
                End If
                If IsDBNull(Ausrs.Fields("Price").Value.ToString) = False Then
                    If Ausrs.Fields("Price").Value.ToString <> "" Then

                        If CDbl(Ausrs.Fields("Price").Value.ToString) <> 0.0 Then
                            retFixFee = CDbl(Ausrs.Fields("Price").Value.ToString)
                            ' Only under model 2 does the price-list price become the final fee
                            ' directly (code 6). Under other models, it serves only as retFixFee,
                            ' the base for model-3 percentages.
                            If iModel = 2 Then
                                FixFee = CDbl(Ausrs.Fields("Price").Value.ToString)
                                FrmtFee = "6"
                            End If
                        End If
                    End If
                End If
                If IsDBNull(Ausrs.Fields("Currency").Value.ToString) = False Then
                    If Ausrs.Fields("Currency").Value.ToString <> "" Then
                        retCurrency = CInt(Ausrs.Fields("Currency").Value.ToString)
                    End If
                End If
            Else
                ' With no price-list row, the base fee is 0, so every model-3 percentage below
                ' also gives 0.
                retFixFee = 0.0
            End If
            Ausrs.Close()
            Ausrs = Nothing
            myErrStr = "3"
        Catch ex As Exception
            MsgBox(Err.Description + "f_set_price_hour = 3")
        End Try


        Try
            '1 model ar  + 0001
            ''''''''''Price to worker by case --- primary.0 worker TLB015
            If FixFee = 0.0 Then


                ' Step 2 looks up a worker-specific price for this file in tlb015, code 5.
                sSQL = "SELECT * FROM tlb015 WHERE [file_no_011] = '" & F_QuotationMarks(sfile) & "' AND " & _
                        " [tax_year_001] = '0001' AND [system_no_001]= '00001' AND [account_no_001]= '" & F_QuotationMarks(swrkr) & "'"
                Ausrs = New ADODB.Recordset
                Ausrs.Open(sSQL, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                If Ausrs.EOF = False Then
                    Ausrs.MoveFirst()
                    'price of worker case or by case amount
                    If IsDBNull(Ausrs.Fields("Prcnt_Price015").Value.ToString) = False Then
                        If Ausrs.Fields("Prcnt_Price015").Value.ToString <> "" Then
                            ' This is a comparison of strings, not numbers. Any text whose first
                            ' character sorts after ".", such as "150", passes.
                            If Ausrs.Fields("Prcnt_Price015").Value.ToString > ".00" Then
                                ' Under model 3, the stored value is a percentage of retFixFee.
                                ' For example, 25 with a base of 400 gives 100.00. Under other
                                ' models, the value is the price itself. Every later step follows
                                ' the same rule.
                                If iModel = 3 Then
                                    FixFee = CDbl(Format(CDbl(Ausrs.Fields("Prcnt_Price015").Value.ToString) * retFixFee / 100, "#,###.00"))
                                Else
                                    FixFee = CDbl(Ausrs.Fields("Prcnt_Price015").Value.ToString)
                                End If
                                FrmtFee = "5"
                            End If
                        End If
                    End If

                End If

                Ausrs.Close()
                Ausrs = Nothing
            End If
            myErrStr = "4"
        Catch ex As Exception
            MsgBox(Err.Description + "f_set_price_hour = 4")
        End Try

        Try
            ''''''''''''''''''''price file''''''''''''''''''''''''''''
            If FixFee = 0.0 Then


                ' Step 3 looks up the file's own price in tla011_file, code 4. This is the only
                ' step after the price list that may also change retCurrency.
                sSQL = "SELECT [Prcnt_Price],[Currency] FROM tla011_file WHERE [file_no] = '" & F_QuotationMarks(sfile) & _
                        "' AND [system_no_001]= '00001'"
                Ausrs = New ADODB.Recordset
                Ausrs.Open(sSQL, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                If Ausrs.EOF = False Then
                    Ausrs.MoveFirst()
                    If IsDBNull(Ausrs.Fields("Prcnt_Price").Value.ToString) = False Then
                        If Ausrs.Fields("Prcnt_Price").Value.ToString <> "" Then
                            If CDbl(Ausrs.Fields("Prcnt_Price").Value.ToString) > 0.0 Then
                                FrmtFee = "4" 'fix

                                '0015 --- actually complete the case price
                                If iModel = 3 Then
                                    FixFee = CDbl(Format(CDbl(Ausrs.Fields("Prcnt_Price").Value.ToString) * retFixFee / 100, ".00"))
                                Else
                                    FixFee = CDbl(Ausrs.Fields("Prcnt_Price").Value.ToString)
                                End If
                                ' retCurrency changes only for a numeric Currency. Otherwise the
                                ' price list's currency, or the default 2, is kept.
                                If IsDBNull(Ausrs.Fields("Currency").Value.ToString) = False Then
                                    If IsNumeric(Ausrs.Fields("Currency").Value.ToString) = True Then
                                        retCurrency = CInt(Ausrs.Fields("Currency").Value.ToString)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                Ausrs.Close()
                Ausrs = Nothing
            End If
            myErrStr = "5"
        Catch ex As Exception
            MsgBox(Err.Description + "f_set_price_hour = 5")
        End Try
        'end price file
        'Do arange initial price lawyer_cust   -- for primary worker price allways changes depend kvusa

        'end 0001 model


        Try
            ''16 table used to costum price
            If FixFee = 0.0 Then


                ' Step 4 looks up the customer–worker price in tlb016, with the customer under tax
                ' year '0002' and the worker as account_no_b_001, code 3.
                sSQL = "SELECT [Prcnt_Price016] FROM tlb016 WHERE [tax_year_a_001] = '0002' AND [system_no_a_001]= '00001' AND" & _
                            " [account_no_a_001]= '" & F_QuotationMarks(scust) & _
                            "' AND [account_no_b_001]='" & F_QuotationMarks(swrkr) & "'"
                Ausrs = New ADODB.Recordset
                Ausrs.Open(sSQL, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                If Ausrs.EOF = False Then
                    Ausrs.MoveFirst()
                    'price of worker case or by case amount
                    If IsDBNull(Ausrs.Fields("Prcnt_Price016").Value.ToString) = False Then
                        If Ausrs.Fields("Prcnt_Price016").Value.ToString <> "" Then
                            If Ausrs.Fields("Prcnt_Price016").Value.ToString > ".00" Then
                                If iModel = 3 Then
                                    FixFee = CDbl(Format(CDbl(Ausrs.Fields("Prcnt_Price016").Value.ToString) * retFixFee / 100, ".00"))
                                Else
                                    FixFee = CDbl(Ausrs.Fields("Prcnt_Price016").Value.ToString)
                                End If
                                FrmtFee = "3" 'fix price by lawyer_customer price
                            End If
                        End If
                    End If
                End If
                Ausrs.Close()
                Ausrs = Nothing
            End If

            myErrStr = "7"
        Catch ex As Exception
            MsgBox(Err.Description + "f_set_price_hour = 7")
        End Try
        'end  lawyer cust
        Try
            ''''''cust lawyer fix worker fix
            If FixFee = 0.0 Then
                ' Step 5 runs only for a non-empty group (skvusa) and uses the same tlb016 lookup
                ' with the group in place of the worker, code 8.
                If skvusa > "" Then


                    sSQL = "SELECT [Prcnt_Price016] FROM tlb016 WHERE [tax_year_a_001] = '0002' AND [system_no_a_001]= '00001' AND" & _
                                " [account_no_a_001]= '" & F_QuotationMarks(scust) & _
                                "' AND [account_no_b_001]='" & F_QuotationMarks(skvusa) & "'"
                    Ausrs = New ADODB.Recordset
                    Ausrs.Open(sSQL, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                    If Ausrs.EOF = False Then
                        Ausrs.MoveFirst()
                        'price of worker case or by case amount
                        If IsDBNull(Ausrs.Fields("Prcnt_Price016").Value.ToString) = False Then
                            If Ausrs.Fields("Prcnt_Price016").Value.ToString <> "" Then
                                If CDbl(Ausrs.Fields("Prcnt_Price016").Value.ToString) > 0.0 Then
                                    If iModel = 3 Then
                                        FixFee = CDbl(Format(CDbl(Ausrs.Fields("Prcnt_Price016").Value.ToString) * retFixFee / 100, ".00"))
                                    Else
                                        FixFee = CDbl(Ausrs.Fields("Prcnt_Price016").Value.ToString)
                                    End If
                                    FrmtFee = "8" 'fix price by lawyer_customer price
                                End If
                            End If
                        End If
                    End If

                    Ausrs.Close()
                    Ausrs = Nothing
                End If
            End If
            myErrStr = "6"
        Catch ex As Exception
            MsgBox(Err.Description + "f_set_price_hour = 6")
        End Try
        Try
            'With worker 0001 model
            If FixFee = 0.0 Then

                ' Step 6 looks up the customer's own price in tha001_av under tax year '0002',
                ' code 2.
                sSQL = "SELECT [Prcnt_Price],[Prcnt_Price_ch] FROM tha001_av WHERE [tax_year] = '0002' AND [system_no] = '00001' AND [account_no]= '" & _
                        F_QuotationMarks(scust) & "'"
                Ausrs = New ADODB.Recordset
                Ausrs.Open(sSQL, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                If Ausrs.EOF = False Then
                    Ausrs.MoveFirst()
                    ' The customer's Prcnt_Price_ch is saved whenever a customer row exists, even
                    ' if its price is empty. Step 8 uses it to choose which worker price column
                    ' applies.
                    retFeeType = Ausrs.Fields("Prcnt_Price_ch").Value.ToString
                    If IsDBNull(Ausrs.Fields("Prcnt_Price").Value.ToString) = False Then
                        If Ausrs.Fields("Prcnt_Price").Value.ToString <> "" Then
                            If CDbl(Ausrs.Fields("Prcnt_Price").Value.ToString) > 0 Then
                                If iModel = 3 Then
                                    FixFee = CDbl(Format(CDbl(Ausrs.Fields("Prcnt_Price").Value.ToString) * retFixFee / 100, ".00"))
                                Else
                                    FixFee = CDbl(Ausrs.Fields("Prcnt_Price").Value.ToString)
                                End If
                                FrmtFee = "2"
                            End If
                        End If
                    End If

                End If
                Ausrs.Close()
                Ausrs = Nothing
            End If


            myErrStr = "8"
        Catch ex As Exception
            MsgBox(Err.Description + "f_set_price_hour = 8")
        End Try
        'end with  worker 0001 model

        Try
            'kvusut tpt099 tables

            If FixFee = 0.0 Then
                ' Step 7 also needs a non-empty group and reads the group's row in tpa099_tables,
                ' where tabletype is 'C', code 7.
                If skvusa > "" Then

                    sSQL = "SELECT * FROM tpa099_tables WHERE [tabletype] = 'C' AND [tablecode]= '" & F_QuotationMarks(skvusa) & "'"
                    Ausrs = New ADODB.Recordset
                    Ausrs.Open(sSQL, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                    ' The row is used only when the table has exactly seven columns, the sixth is
                    ' named EDescription, records exist and SystemNoP99 is numeric. Model 3 treats
                    ' SystemNoP99 as the percentage; other models take the fee from eDescription,
                    ' when it is numeric.
                    If Ausrs.Fields.Count >= 6 Then
                        If Ausrs.Fields(5).Name = "EDescription" Then
                            If Ausrs.RecordCount > 0 Then
                                If Ausrs.Fields.Count = 7 Then
                                    If IsDBNull(Ausrs.Fields("SystemNoP99").Value.ToString) = False Then
                                        If IsNumeric(Ausrs.Fields("SystemNoP99").Value.ToString) = True Then
                                            If iModel = 3 Then
                                                FixFee = CDbl(Format(CDbl(Ausrs.Fields("SystemNoP99").Value.ToString) * retFixFee / 100, ".00"))
                                            Else
                                                If IsDBNull(Ausrs.Fields("eDescription").Value.ToString) = False Then
                                                    If IsNumeric(Ausrs.Fields("eDescription").Value.ToString) = True Then
                                                        FixFee = CDbl(Ausrs.Fields("eDescription").Value.ToString)
                                                    End If
                                                End If
                                            End If
                                            FrmtFee = "7"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    Ausrs.Close()
                    Ausrs = Nothing
                End If
            End If
            myErrStr = "9"
        Catch ex As Exception
            MsgBox(Err.Description + "f_set_price_hour = 9")
        End Try
        'primary worker fix price


        Try
            ' Step 8, the last fallback, reads the worker's prices from tha001_av under tax year
            ' '0001', code 1.
            If FixFee = 0.0 Then
                'With worker 0001 model
                sSQL = "SELECT [Prcnt_Price],[Prcnt_Price_1],[Prcnt_Price_2] FROM tha001_av WHERE [tax_year] = '0001' And" & _
                        " [System_no] = '00001' AND [account_no]= '" & _
                        F_QuotationMarks(swrkr) & "'"
                Ausrs = New ADODB.Recordset
                Ausrs.Open(sSQL, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                If Ausrs.EOF = False Then
                    Ausrs.MoveFirst()
                    ' A customer type of "2" selects Prcnt_Price_1 and "3" selects Prcnt_Price_2,
                    ' and other values above "1" select nothing. When step 6 never set retFeeType,
                    ' it compares as empty text, so the plain Prcnt_Price branch runs.
                    If retFeeType > "1" Then
                        If retFeeType = "2" Then
                            If Ausrs.Fields("Prcnt_Price_1").Value.ToString > ".00" Then
                                If iModel = 3 Then
                                    FixFee = CDbl(Format(CDbl(Ausrs.Fields("Prcnt_Price_1").Value.ToString) * retFixFee / 100, ".00"))
                                Else
                                    FixFee = CDbl(Ausrs.Fields("Prcnt_Price_1").Value.ToString)
                                End If
                                FrmtFee = "1" 'Pixe blames for worker_cust_pixe
                            End If
                        ElseIf retFeeType = "3" Then
                            If Ausrs.Fields("Prcnt_Price_2").Value.ToString > ".00" Then
                                If iModel = 3 Then
                                    FixFee = CDbl(Format(CDbl(Ausrs.Fields("Prcnt_Price_2").Value.ToString) * retFixFee / 100, ".00"))
                                Else
                                    FixFee = CDbl(Ausrs.Fields("Prcnt_Price_2").Value.ToString)
                                End If
                                FrmtFee = "1" 'Pixe blames for worker_cust_pixe
                            End If
                        End If
                    Else
                        If IsDBNull(Ausrs.Fields("Prcnt_Price").Value.ToString) = False Then
                            If Ausrs.Fields("Prcnt_Price").Value.ToString <> "" Then
                                If CDbl(Ausrs.Fields("Prcnt_Price").Value.ToString) > 0 Then
                                    If iModel = 3 Then
                                        FixFee = CDbl(Format(CDbl(Ausrs.Fields("Prcnt_Price").Value.ToString) * retFixFee / 100, ".00"))
                                    Else
                                        FixFee = CDbl(Ausrs.Fields("Prcnt_Price").Value.ToString)
                                    End If
                                    FrmtFee = "1" 'Pixe blames for worker_cust_pixe
                                End If
                            End If
                        End If
                    End If
                End If

                Ausrs.Close()
                Ausrs = Nothing
            End If
            myErrStr = "10"
        Catch ex As Exception
            MsgBox(Err.Description + "f_set_price_hour = 10")
        End Try


        ' If no step found a price, FixFee stays 0 and FrmtFee "0". The default currency 2 then
        ' gives ".0020".
        f_set_price_hour = Format(FixFee, ".00") & CStr(retCurrency) & FrmtFee

    End Function
    ''' <summary>
    ''' Makes a value usable inside a SQL string literal by doubling each lone single quote. Quotes
    ''' that are already paired are skipped, so "O'Neil" becomes "O''Neil", while "a''b" stays as it
    ''' is, and a second call changes nothing.
    ''' </summary>
    Public Function F_QuotationMarks(ByVal FieldStr As String) As String
        ' 'quit Quotation Marks
        Dim FieldLength As Integer
        Dim quotePos As Integer
        Dim CurrentFromW As Integer
        Dim NextWordIn As Integer

        Try

            ' FieldLength is updated after each insertion, so the loop bound keeps up with the
            ' text as it grows.
            If Not IsDBNull(FieldStr) Then
                FieldLength = Len(FieldStr)
            Else
                FieldStr = ""
                FieldLength = 0
            End If
            CurrentFromW = 1
            While CurrentFromW <= FieldLength
                quotePos = 0
                ' quotePos is the position of the next quote at or after CurrentFromW; 0 means
                ' none is left, and the loop ends.
                quotePos = InStr(CurrentFromW, FieldStr, "'")
                quotePos = InStr(CurrentFromW, FieldStr, "'", CompareMethod.Text)
                If quotePos > 0 Then ''If one sign '
                    NextWordIn = quotePos + 1
                    ' A quote followed by another quote is an existing pair, and the scan moves
                    ' past both characters.
                    If Mid(FieldStr, NextWordIn, 1) = "'" Then
                        CurrentFromW = NextWordIn + 1
                    Else

                        ' Inserts a second quote right after the lone one, then resumes after the
                        ' new pair, so the inserted quote is never scanned again.
                        FieldStr = Mid(FieldStr, 1, quotePos) & "'" & Mid(FieldStr, quotePos + 1, FieldLength - quotePos) 'add sign '
                        FieldLength = FieldLength + 1
                        CurrentFromW = NextWordIn + 1
                    End If
                Else
                    Exit While
                End If
            End While
            ' When the loop throws, the message is shown and the function returns Nothing.
            F_QuotationMarks = FieldStr
        Catch ex As Exception
            MsgBox("in F_QuotationMarks")
        End Try
    End Function

    ''' <summary>
    ''' Enter moves focus from the worked-time box to the billed-time box.
    ''' </summary>
    Private Sub Amount_Total_KeyDownEvent(ByVal sender As Object, ByVal e As AxMSMask.MaskEdBoxEvents_KeyDownEvent) Handles Amount_Total.KeyDownEvent
        If e.keyCode = Keys.Enter Then
            Amount_Pay.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter moves focus from the billed-time box to the remarks box.
    ''' </summary>
    Private Sub Amount_Pay_KeyDownEvent(ByVal sender As Object, ByVal e As AxMSMask.MaskEdBoxEvents_KeyDownEvent) Handles Amount_Pay.KeyDownEvent
        If e.keyCode = Keys.Enter Then
            Remarks.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every close, whether by Button1, after a successful save or from the window frame.
    ''' It closes oai's connection and drops the reference, so the form cannot query again
    ''' afterwards.
    ''' </summary>
    Private Sub frmDairyHiuv_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        oai.closeConnection()
        oai = Nothing
    End Sub
End Class
