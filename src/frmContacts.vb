Option Strict Off
Option Explicit On
Partial Public Class frmContacts

    ''' <summary>
    ''' Besides building the designer controls, the constructor sets nothing else. The creator must
    ''' assign oai and oaiIW before the form is shown. Load reads oai for captions and the title,
    ''' and both save handlers read the contact through oaiIW.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' This add-in object supplies the flags that choose captions and sub-file visibility, the
    ''' currSys value written into every row, the GetRecordsetToForm lookup that fills all three
    ''' combo boxes, and the connection the insert runs on. The Closing handler closes that
    ''' connection and sets this field to Nothing, so a closed form cannot be reused.
    ''' </summary>
    Public oai As OutAddIn
    ''' <summary>
    ''' Its thisContact property is the contact being stored. Both save handlers read every name,
    ''' phone, address, fax and e-mail value from it, each read inside its own Try.
    ''' </summary>
    Public oaiIW As InspectorWrapper

    ''' <summary>
    ''' There is one recordset per combo box: customer, file and sub-file. Each is replaced at the
    ''' start of the matching key or selection handler and closed again by btnClose.
    ''' </summary>
    Dim custRs As New ADODB.Recordset
    Dim fileRs As New ADODB.Recordset
    Dim tatRs As New ADODB.Recordset
    ''' <summary>
    ''' These lists of ArrayRec5 items are bound as DataSource to the three combo boxes. Before each
    ''' refill a new list is created, so the old binding is not mutated. v1 holds the name or
    ''' description, v2 the formatted number, and v3 the key that ValueMember exposes as
    ''' SelectedValue.
    ''' </summary>
    Dim arrCust As New ArrayList
    Dim arrFile As New ArrayList
    Dim arrSub As New ArrayList

    Private Sub frmContacts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form starts in the first mode with all three combo boxes disabled. A save without
        ' any further input therefore takes the fixed-number branch of the save handlers.
        RadioButton1.Checked = True
        RadioButton2.Checked = False
        Custcmb.Enabled = False
        Filecmb.Enabled = False
        tatcmb.Enabled = False

        ' The caption text itself is the mode state. The key and selection handlers compare
        ' lblCust.Text with the name caption: a match means lookup mode 1 and DisplayMember v1,
        ' anything else means mode 2 and v2. Changing these literals means changing every such
        ' comparison.
        If oai.BMCustNo Then
            lblCust.Text = "מס לקוח"
        Else
            lblCust.Text = "שם לקוח"
        End If
        ' One flag drives both the file and sub-file captions. The two double-click handlers can
        ' later set them apart.
        If oai.BMFileNo Then
            lblFile.Text = "מס תיק"
            lblSub.Text = "מס תת"
        Else
            lblFile.Text = "שם תיק"
            lblSub.Text = "שם תת"
        End If

        ' Appends the add-in's system name to the designer title, after a separator.
        Me.Text = Me.Text & " -  מע' " & oai.SystemName

        ' This has to run after the captions are set, because it only toggles visibility. The
        ' sub-file caption still gets its text even when it is hidden.
        setTatCmbVis()
    End Sub

    ''' <summary>
    ''' Shows the sub-file label and combo box only when oai.TatFlag is set.
    ''' Filecmb_SelectedIndexChanged and Filecmb_KeyDown test the same flag before they load or
    ''' focus the sub-file list.
    ''' </summary>
    Sub setTatCmbVis()
        If oai.TatFlag Then
            lblSub.Visible = True
            tatcmb.Visible = True
        Else
            lblSub.Visible = False
            tatcmb.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Builds one INSERT into TLB026A_Phn_Details from the chosen target and the contact's values,
    ''' then runs it on the add-in connection. Column names and values are gathered in two parallel
    ''' strings, and every group appends exactly one value per column, in the same order. Any edit
    ''' must therefore touch both strings, or the column and value counts stop matching. Text here
    ''' is cut to 255 characters; btnAll_Click repeats the same steps with narrower per-column
    ''' limits.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Dim strFields, strValues, strTemp As String
        Dim cmd2 As OleDb.OleDbCommand
        Dim intRowCount As Integer

        '############
        'saving in telephon dir
        '############
        If RadioButton1.Checked = True Then
            ' Phone-directory mode uses fixed literal account and file numbers with Att_No '003'
            ' and type '001'. The customer and file combo boxes are not read at all.
            strFields = "(Account_no_phone, File_No_Phone, system_no, Att_No, type"
            strValues = "('9999999999999999','9999999999999999999999999','" & oai.currSys & "', '003', '001'"
        Else
            '############
            'saving in contact for client
            '############
            If Custcmb.Text = "" Or Custcmb.SelectedIndex < 0 Then
                MsgBox("בחר לקוח", MsgBoxStyle.Critical)
                Exit Sub
            End If
            strFields = "(Account_no_phone"
            strValues = "('" & Custcmb.SelectedValue.ToString & "'"
            ' File_No_Phone is chosen as follows. No file text gives the fixed literal file
            ' number. File text that matches no item, or sub-file text that matches no item, stops
            ' the save. An empty sub-file gives the file's key; otherwise the sub-file's key is
            ' stored. Example: a file is picked and the sub-file box is hidden with empty text, so
            ' Filecmb.SelectedValue is stored. Every client-mode row gets Att_No '999' and type
            ' 'kes'.
            If Filecmb.Text = "" Then
                strFields = strFields & ", File_No_Phone, system_no, Att_No, type"
                strValues = strValues & ",'9999999999999999999999999','" & oai.currSys & "', '999', 'kes'"
            ElseIf Filecmb.SelectedIndex < 0 Or (tatcmb.Text <> "" And tatcmb.SelectedIndex < 0) Then
                MsgBox("בחר תיק", MsgBoxStyle.Critical)
                Exit Sub
            ElseIf tatcmb.Text = "" Then
                strFields = strFields & ", File_No_Phone, system_no, Att_No, type"
                strValues = strValues & ",'" & Filecmb.SelectedValue.ToString & "','" & oai.currSys & "', '999', 'kes'"
            Else
                strFields = strFields & ", File_No_Phone, system_no, Att_No, type"
                strValues = strValues & ",'" & tatcmb.SelectedValue.ToString & "','" & oai.currSys & "', '999', 'kes'"
            End If
        End If
        ' FullName is the only required contact value. If it is empty, or reading it threw and
        ' strTemp stayed empty, the save stops with a message before anything is written.
        strTemp = ""
        Try
            If oaiIW.thisContact.FullName <> "" Then strTemp = oaiIW.thisContact.FullName
        Catch ex As Exception
            MsgBox(ex.Message & " m_olContactItem.FirstName")
        End Try
        Try
            If strTemp <> "" Then
                strFields = strFields & " ,LastFirst_Name"
                ' A name longer than 255 characters is cut with Substring(0, 255). Quotes are
                ' doubled only after the cut.
                If strTemp.Length > 255 Then
                    strValues = strValues & ",'" & F_QuotationMarks(strTemp.Substring(0, 255)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(strTemp) & "'"
                End If
            Else
                MsgBox("חסר שם", MsgBoxStyle.Critical, "משפטית")
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox(ex.Message & " strTemp.Substring(0, 255)")
        End Try

        Try
            ' Phone_1 is always in the statement. A business number is stored with a fixed code
            ' label in code_1; with no business number the literal '0' is stored and no code
            ' column is added.
            If oaiIW.thisContact.BusinessTelephoneNumber <> "" Then
                strFields = strFields & " ,Phone_1, code_1"
                strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessTelephoneNumber) & "','עבודה'"
            Else
                strFields = strFields & " ,Phone_1"
                strValues = strValues & ",'0'"
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.BusinessTelephoneNumber")
        End Try

        ' Company, department and job title are joined with single spaces, then trimmed. Example:
        ' with only a job title of "Clerk" the join gives " Clerk", which trims to "Clerk".
        ' LastFirst_Nosaf is added only when something is left after trimming. The value is
        ' appended before the column name here, but each still adds exactly one item.
        Try
            strTemp = ""
            If oaiIW.thisContact.CompanyName <> "" Then
                strTemp = oaiIW.thisContact.CompanyName
            End If
            If oaiIW.thisContact.Department <> "" Then
                strTemp = strTemp & " " & oaiIW.thisContact.Department
            End If
            If oaiIW.thisContact.JobTitle <> "" Then
                strTemp = strTemp & " " & oaiIW.thisContact.JobTitle
            End If
            If Trim(strTemp) <> "" Then
                If Trim(strTemp).Length > 255 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Trim(strTemp).Substring(0, 255)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(Trim(strTemp)) & "'"
                End If
                strFields = strFields & " ,LastFirst_Nosaf"
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.LastFirst_Nosaf")
        End Try

        ' The address comes from the business set when its street is non-empty, and from the home
        ' set otherwise; the two sets are never mixed. City, zip, country and PO box are read only
        ' for the set whose street is filled. So a contact with a home city but no home street
        ' stores no address columns.
        Try
            strTemp = ""
            If oaiIW.thisContact.BusinessAddressStreet <> "" Then
                If oaiIW.thisContact.BusinessAddressStreet.Length > 255 Then
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressStreet.Substring(0, 255)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressStreet) & "'"
                End If
                strFields = strFields & " ,Address"
                If oaiIW.thisContact.BusinessAddressCity <> "" Then
                    If oaiIW.thisContact.BusinessAddressCity.Length > 255 Then
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressCity.Substring(0, 255)) & "'"
                    Else
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressCity) & "'"
                    End If
                    strFields = strFields & " ,City"
                End If
                If oaiIW.thisContact.BusinessAddressPostalCode <> "" Then
                    If oaiIW.thisContact.BusinessAddressPostalCode.Length > 255 Then
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressPostalCode.Substring(0, 255)) & "'"
                    Else
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressPostalCode) & "'"
                    End If
                    strFields = strFields & " ,Zip"
                End If
                If oaiIW.thisContact.BusinessAddressCountry <> "" Then
                    If oaiIW.thisContact.BusinessAddressCountry.Length > 255 Then
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressCountry.Substring(0, 255)) & "'"
                    Else
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressCountry) & "'"
                    End If
                    strFields = strFields & " ,Country"
                End If
                If oaiIW.thisContact.BusinessAddressPostOfficeBox <> "" Then
                    If oaiIW.thisContact.BusinessAddressPostOfficeBox.Length > 255 Then
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressPostOfficeBox.Substring(0, 255)) & "'"
                    Else
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressPostOfficeBox) & "'"
                    End If
                    strFields = strFields & " ,POBox"
                End If
            ElseIf oaiIW.thisContact.HomeAddressStreet <> "" Then
                If oaiIW.thisContact.HomeAddressStreet.Length > 255 Then
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressStreet.Substring(0, 255)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressStreet) & "'"
                End If
                strFields = strFields & " ,Address"
                If oaiIW.thisContact.HomeAddressCity <> "" Then
                    If oaiIW.thisContact.HomeAddressCity.Length > 255 Then
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressCity.Substring(0, 255)) & "'"
                    Else
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressCity) & "'"
                    End If
                    strFields = strFields & " ,City"
                End If
                If oaiIW.thisContact.HomeAddressPostalCode <> "" Then
                    If oaiIW.thisContact.HomeAddressPostalCode.Length > 255 Then
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressPostalCode.Substring(0, 255)) & "'"
                    Else
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressPostalCode) & "'"
                    End If
                    strFields = strFields & " ,Zip"
                End If
                If oaiIW.thisContact.HomeAddressCountry <> "" Then
                    If oaiIW.thisContact.HomeAddressCountry.Length > 255 Then
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressCountry.Substring(0, 255)) & "'"
                    Else
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressCountry) & "'"
                    End If
                    strFields = strFields & " ,Country"
                End If
                If oaiIW.thisContact.HomeAddressPostOfficeBox <> "" Then
                    If oaiIW.thisContact.HomeAddressPostOfficeBox.Length > 255 Then
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressPostOfficeBox.Substring(0, 255)) & "'"
                    Else
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressPostOfficeBox) & "'"
                    End If
                    strFields = strFields & " ,POBox"
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.Address")
        End Try

        ' With a business fax, it goes to Fax and any home fax goes to Fax_1. With only a home
        ' fax, that number goes to Fax. A value over the limit is trimmed and then cut with Mid;
        ' shorter values are stored untrimmed.
        Try
            If oaiIW.thisContact.BusinessFaxNumber <> "" Then
                If oaiIW.thisContact.BusinessFaxNumber.Length > 255 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.BusinessFaxNumber), 1, 255)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessFaxNumber) & "'"
                End If
                strFields = strFields & " ,Fax"
                If oaiIW.thisContact.HomeFaxNumber <> "" Then
                    If oaiIW.thisContact.HomeFaxNumber.Length > 255 Then
                        strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.HomeFaxNumber), 1, 255)) & "'"
                    Else
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeFaxNumber) & "'"
                    End If
                    strFields = strFields & " ,Fax_1"
                End If
            ElseIf oaiIW.thisContact.HomeFaxNumber <> "" Then
                If oaiIW.thisContact.HomeFaxNumber.Length > 255 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.HomeFaxNumber), 1, 255)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeFaxNumber) & "'"
                End If
                strFields = strFields & " ,Fax"
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.Fax")
        End Try

        Try
            ' The mobile number goes to Cellular_Phone with no code column, unlike Phone_2 to
            ' Phone_5.
            If oaiIW.thisContact.MobileTelephoneNumber <> "" Then
                If oaiIW.thisContact.MobileTelephoneNumber.Length > 255 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.MobileTelephoneNumber), 1, 255)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.MobileTelephoneNumber) & "'"
                End If
                strFields = strFields & " ,Cellular_Phone"
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.Cellular_Phone")
        End Try

        Try
            ' Phone_2 to Phone_5 each take a fixed label for their source in the matching Code
            ' column: home, second business, second home and other. The label is appended as a
            ' second value right after the number, so the two added columns line up with the two
            ' values.
            If oaiIW.thisContact.HomeTelephoneNumber <> "" Then
                If oaiIW.thisContact.HomeTelephoneNumber.Length > 255 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.HomeTelephoneNumber), 1, 255)) & "','בית'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeTelephoneNumber) & "','בית'"
                End If
                strFields = strFields & " ,Phone_2, Code_2"
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.Phone_2")
        End Try
        Try
            If oaiIW.thisContact.Business2TelephoneNumber <> "" Then
                If oaiIW.thisContact.Business2TelephoneNumber.Length > 255 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.Business2TelephoneNumber), 1, 255)) & "','עבודה2'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.Business2TelephoneNumber) & "','עבודה2'"
                End If
                strFields = strFields & " ,Phone_3, Code_3"
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.Phone_3")
        End Try
        Try
            If oaiIW.thisContact.Home2TelephoneNumber <> "" Then
                If oaiIW.thisContact.Home2TelephoneNumber.Length > 255 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.Home2TelephoneNumber), 1, 255)) & "','בית2'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.Home2TelephoneNumber) & "','בית2'"
                End If
                strFields = strFields & " ,Phone_4, Code_4"
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.Phone_4")
        End Try

        Try
            If oaiIW.thisContact.OtherTelephoneNumber <> "" Then
                If oaiIW.thisContact.OtherTelephoneNumber.Length > 255 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.OtherTelephoneNumber), 1, 255)) & "','אחר'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.OtherTelephoneNumber) & "','אחר'"
                End If
                strFields = strFields & " ,Phone_5, Code_5"
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.Phone_5")
        End Try

        Try
            ' Only the first non-empty address among Email1, Email2 and Email3 is stored, so
            ' E_mail appears at most once.
            If oaiIW.thisContact.Email1Address <> "" Then
                If oaiIW.thisContact.Email1Address.Length > 255 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.Email1Address), 1, 255)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.Email1Address) & "'"
                End If
                strFields = strFields & " ,E_mail"
            ElseIf oaiIW.thisContact.Email2Address <> "" Then
                If oaiIW.thisContact.Email2Address.Length > 255 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.Email2Address), 1, 255)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.Email2Address) & "'"
                End If
                strFields = strFields & " ,E_mail"
            ElseIf oaiIW.thisContact.Email3Address <> "" Then
                If oaiIW.thisContact.Email3Address.Length > 255 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.Email3Address), 1, 255)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.Email3Address) & "'"
                End If
                strFields = strFields & " ,E_mail"
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.E_mail")
        End Try
        ' Both lists are closed only here. Example: phone-directory mode with only a name gives
        ' "Insert into TLB026A_Phn_Details(Account_no_phone, File_No_Phone, system_no, Att_No,
        ' type ,LastFirst_Name ,Phone_1) values (…,'<name>','0')".
        strFields = strFields & ")"
        strValues = strValues & ")"

        '############
        'INSERT INTO TLB026A_Phn_Details
        '############
        Try
            ' The assembled text is executed as is. Contact values were each wrapped in single
            ' quotes after F_QuotationMarks doubled their inner quotes; the combo keys and
            ' oai.currSys are inserted as given.
            oai.oleDbConn.Execute("Insert into TLB026A_Phn_Details" & strFields & " values " & strValues)
        Catch ex As Exception
            ' This specific error number gets its own message, which says the contact is already
            ' stored, and ends the handler. Any other failure shows the exception text and the
            ' error number. Both paths leave the form open; only a successful insert reaches
            ' Me.Close and so the Closing handler.
            If Err.Number = -2147467259 Then
                MsgBox("איש קשר כבר שמור במשפטית")
                Exit Sub
            Else
                MsgBox(ex.Message & " oai.oleDbConn.Execute ex.number = " & Err.Number)
                Exit Sub
            End If
        End Try
        MsgBox("פעולה הסתיימה בהצלחה", MsgBoxStyle.OkOnly, "משפטית")
        Me.Close()
    End Sub

    Private Sub lblCust_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCust.DoubleClick
        ' A double-click toggles between the name and number captions. Only later lookups and
        ' bindings read the caption, so a list that is already bound keeps its DisplayMember until
        ' it is refilled.
        If lblCust.Text = "שם לקוח" Then
            lblCust.Text = "מס לקוח"
        Else
            lblCust.Text = "שם לקוח"
        End If
    End Sub

    Private Sub lblFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFile.DoubleClick
        ' Same toggle for files. It decides the mode passed to the file lookup and whether files
        ' show their description (v1) or formatted number (v2).
        If lblFile.Text = "שם תיק" Then
            lblFile.Text = "מס תיק"
        Else
            lblFile.Text = "שם תיק"
        End If

    End Sub

    Private Sub lblSub_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSub.DoubleClick
        ' Same toggle for sub-files, read by both sub-file loaders.
        If lblSub.Text = "שם תת" Then
            lblSub.Text = "מס תת"
        Else
            lblSub.Text = "שם תת"
        End If
    End Sub

    ''' <summary>
    ''' custRs is replaced on every key press, not only on Enter. On Enter, if an item is already
    ''' chosen, focus moves on to the file box. Otherwise the typed text is searched and the list is
    ''' rebound.
    ''' </summary>
    Private Sub Custcmb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Custcmb.KeyDown
        custRs = New ADODB.RecordsetClass
        If e.KeyValue = Windows.Forms.Keys.Enter Then
            ' Suppressing the key keeps Enter from also reaching the combo box.
            e.SuppressKeyPress = True
            If Custcmb.SelectedIndex > -1 Then
                'run the next stage if the item is selected from a list 
                Filecmb.Focus()
                Exit Sub
            End If
            Try
                ' DataSource must be cleared before Items.Clear, because a data-bound combo box
                ' does not allow its Items collection to be changed directly.
                Custcmb.DataSource = Nothing
                Custcmb.Items.Clear()
                arrCust = New ArrayList
                If lblCust.Text = "שם לקוח" Then
                    ' The arguments are the search text, the target control name, the mode (1 when
                    ' the caption is the name caption, 2 otherwise), two parent keys (empty for
                    ' customers) and False.
                    custRs = oai.GetRecordsetToForm(Custcmb.Text, "Custcmb", 1, "", "", False)
                Else
                    custRs = oai.GetRecordsetToForm(Custcmb.Text, "Custcmb", 2, "", "", False)
                End If
            Catch ex As Exception
                MsgBox(ex.Message & " -  oai - Custcmb_KeyDown")
            End Try
            Try
                ' With no matches the list stays empty and focus stays here, so the user can edit
                ' the text and press Enter again. If the lookup threw, custRs is still the fresh
                ' recordset created above, and any failure reading it is reported by this Catch.
                If custRs.EOF = False Then
                    custRs.MoveFirst()
                    Do While custRs.EOF = False
                        ' Each row becomes ArrayRec5(name_009, FrmtAccountNo, Account_No, "", ""),
                        ' which fills v1, v2 and v3; the last two slots stay empty.
                        arrCust.Add(New ArrayRec5((custRs.Fields("name_009").Value).ToString, (custRs.Fields("FrmtAccountNo").Value).ToString, (custRs.Fields("Account_No").Value).ToString, "", ""))
                        custRs.MoveNext()
                    Loop
                    Custcmb.DataSource = arrCust
                    If lblCust.Text = "שם לקוח" Then
                        Custcmb.DisplayMember = "v1"
                    Else
                        Custcmb.DisplayMember = "v2"
                    End If
                    Custcmb.ValueMember = "v3"
                    ' Stepping through -1 makes setting 0 a real index change.
                    ' Custcmb_SelectedIndexChanged then runs for the first match and loads that
                    ' customer's files, even if binding had already left index 0 selected.
                    Custcmb.SelectedIndex = -1
                    Custcmb.SelectedIndex = 0
                    Filecmb.Focus()
                End If
            Catch ex As Exception
                MsgBox(ex.Message & " custRs.EOF - Custcmb_KeyDown")
            End Try
        End If
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        ' RadioButton2's handler mirrors this one, and both run when the checked button changes.
        ' btnAll is visible only in phone-directory mode.
        If RadioButton1.Checked = True Then
            Custcmb.Enabled = False
            Filecmb.Enabled = False
            tatcmb.Enabled = False
            btnAll.Visible = True
        Else
            Custcmb.Enabled = True
            Filecmb.Enabled = True
            tatcmb.Enabled = True
            btnAll.Visible = False
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        ' This keys off its own button, so the combo boxes end up matching whichever button is
        ' checked, regardless of which handler runs last.
        If RadioButton2.Checked = False Then
            Custcmb.Enabled = False
            Filecmb.Enabled = False
            tatcmb.Enabled = False
        Else
            Custcmb.Enabled = True
            Filecmb.Enabled = True
            tatcmb.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Each recordset is closed in its own empty Try, so one that was never opened cannot stop the
    ''' others or the form from closing. Me.Close raises Closing, which releases the add-in
    ''' connection.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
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
            tatRs.Close()
            tatRs = Nothing
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub

    ''' <summary>
    ''' Loads the whole file list for the chosen customer, with no search text. The handler also
    ''' runs while a list is being bound or reset to -1, and the text and index test filters those
    ''' cases out. Setting Filecmb.SelectedIndex to 0 at the end fires Filecmb_SelectedIndexChanged,
    ''' so choosing a customer cascades down to the sub-file list.
    ''' </summary>
    Private Sub Custcmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Custcmb.SelectedIndexChanged
        'a client was selected from the list
        fileRs = New ADODB.RecordsetClass
        If Custcmb.Text <> "" And Custcmb.SelectedIndex >= 0 Then
            Try
                Filecmb.DataSource = Nothing
                Filecmb.Items.Clear()
                arrFile = New ArrayList
                If lblFile.Text = "שם תיק" Then
                    ' Files are looked up under the customer key (v3), not under the text shown in
                    ' the box.
                    fileRs = oai.GetRecordsetToForm("", "Filecmb", 1, Custcmb.SelectedValue.ToString, "", False)
                Else
                    fileRs = oai.GetRecordsetToForm("", "Filecmb", 2, Custcmb.SelectedValue.ToString, "", False)
                End If
            Catch ex As Exception
                MsgBox(ex.Message & " -  oai - Custcmb_SelectedIndexChanged")
            End Try
            Try
                If fileRs.EOF = False Then
                    fileRs.MoveFirst()
                    Do While fileRs.EOF = False
                        ' File rows are mapped as Description to v1, FrmtFileNo to v2 and File_No
                        ' to v3, the key that is later stored in File_No_Phone.
                        arrFile.Add(New ArrayRec5((fileRs.Fields("Description").Value).ToString, (fileRs.Fields("FrmtFileNo").Value).ToString, (fileRs.Fields("File_No").Value).ToString, "", ""))
                        fileRs.MoveNext()
                    Loop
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
                MsgBox(ex.Message & " fileRs.EOF - Custcmb_SelectedIndexChanged")
            End Try
        End If
    End Sub

    Private Sub Custcmb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Custcmb.Click
        ' A click reruns the load, which refills the file list and selects its first item again
        ' even when the customer did not change. Any file picked before is replaced.
        Custcmb_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Loads sub-files for the chosen file, but only when TatFlag is set. The lookup gets the
    ''' current sub-file text as its search text, plus the file key and the customer key as parents.
    ''' Sub-file rows use the same three columns as file rows.
    ''' </summary>
    Private Sub Filecmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Filecmb.SelectedIndexChanged
        'a file was selected from the list
        tatRs = New ADODB.RecordsetClass
        If Filecmb.Text <> "" And oai.TatFlag And Filecmb.SelectedIndex >= 0 Then
            Try
                tatcmb.DataSource = Nothing
                tatcmb.Items.Clear()
                arrSub = New ArrayList
                If lblSub.Text = "שם תת" Then
                    tatRs = oai.GetRecordsetToForm(tatcmb.Text, "tatcmb", 1, Filecmb.SelectedValue.ToString, Custcmb.SelectedValue.ToString, False)
                Else
                    tatRs = oai.GetRecordsetToForm(tatcmb.Text, "tatcmb", 2, Filecmb.SelectedValue.ToString, Custcmb.SelectedValue.ToString, False)
                End If
            Catch ex As Exception
                MsgBox(ex.Message & " oai - Filecmb_SelectedIndexChanged")
            End Try
            Try
                If tatRs.EOF = False Then
                    tatRs.MoveFirst()
                    Do While tatRs.EOF = False
                        arrSub.Add(New ArrayRec5((tatRs.Fields("Description").Value).ToString, (tatRs.Fields("FrmtFileNo").Value).ToString, (tatRs.Fields("File_No").Value).ToString, "", ""))
                        tatRs.MoveNext()
                    Loop
                    tatcmb.DataSource = arrSub
                    If lblSub.Text = "שם תת" Then
                        tatcmb.DisplayMember = "v1"
                    Else
                        tatcmb.DisplayMember = "v2"
                    End If
                    tatcmb.ValueMember = "v3"
                    ' No -1 step is needed, because nothing reloads when the sub-file selection
                    ' changes.
                    tatcmb.SelectedIndex = 0
                End If
            Catch ex As Exception
                MsgBox(ex.Message & " tatRs.EOF - Filecmb_SelectedIndexChanged")
            End Try
        End If
    End Sub

    Private Sub Filecmb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Filecmb.Click
        ' As with Custcmb_Click, a click refills the sub-file list and reselects its first item.
        Filecmb_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Enter counts only once a customer is chosen. An already picked file moves focus to the
    ''' sub-file box, or straight to Save when TatFlag is off. Otherwise the customer's files are
    ''' searched by the typed text.
    ''' </summary>
    Private Sub Filecmb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Filecmb.KeyDown
        fileRs = New ADODB.RecordsetClass
        If e.KeyValue = Windows.Forms.Keys.Enter And Custcmb.SelectedIndex >= 0 Then
            e.SuppressKeyPress = True
            'run the next stage if the item is selected from a list
            If Filecmb.SelectedIndex > -1 Then
                If oai.TatFlag Then
                    tatcmb.Focus()
                Else
                    btnSave.Focus()
                End If
                Exit Sub
            End If
            Try
                Filecmb.DataSource = Nothing
                Filecmb.Items.Clear()
                arrFile = New ArrayList
                If lblFile.Text = "שם תיק" Then
                    fileRs = oai.GetRecordsetToForm(Filecmb.Text, "Filecmb", 1, Custcmb.SelectedValue.ToString, "", False)
                Else
                    fileRs = oai.GetRecordsetToForm(Filecmb.Text, "Filecmb", 2, Custcmb.SelectedValue.ToString, "", False)
                End If
            Catch ex As Exception
                MsgBox(ex.Message & " oai - Filecmb_KeyDown")
            End Try
            Try
                If fileRs.EOF = False Then
                    fileRs.MoveFirst()
                    Do While fileRs.EOF = False
                        arrFile.Add(New ArrayRec5((fileRs.Fields("Description").Value).ToString, (fileRs.Fields("FrmtFileNo").Value).ToString, (fileRs.Fields("File_No").Value).ToString, "", ""))
                        fileRs.MoveNext()
                    Loop
                    Filecmb.DataSource = arrFile
                    If lblFile.Text = "שם תיק" Then
                        Filecmb.DisplayMember = "v1"
                    Else
                        Filecmb.DisplayMember = "v2"
                    End If
                    Filecmb.ValueMember = "v3"
                    ' The -1 then 0 step forces Filecmb_SelectedIndexChanged for the first match,
                    ' which loads its sub-files.
                    Filecmb.SelectedIndex = -1
                    Filecmb.SelectedIndex = 0
                End If
            Catch ex As Exception
                MsgBox(ex.Message & " fileRs.EOF - Filecmb_KeyDown")
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Enter with a sub-file already picked moves focus to Save. Otherwise the typed text is
    ''' searched among the sub-files of the chosen file and customer. If either is not chosen,
    ''' reading its SelectedValue fails inside the first Try, and that Catch reports it.
    ''' </summary>
    Private Sub tatcmb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tatcmb.KeyDown
        tatRs = New ADODB.RecordsetClass
        If e.KeyValue = Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            If tatcmb.SelectedIndex > -1 Then
                btnSave.Focus()
                Exit Sub
            End If
            Try
                tatcmb.DataSource = Nothing
                tatcmb.Items.Clear()
                arrSub = New ArrayList
                If lblSub.Text = "שם תת" Then
                    tatRs = oai.GetRecordsetToForm(tatcmb.Text, "tatcmb", 1, Filecmb.SelectedValue.ToString, Custcmb.SelectedValue.ToString, False)
                Else
                    tatRs = oai.GetRecordsetToForm(tatcmb.Text, "tatcmb", 2, Filecmb.SelectedValue.ToString, Custcmb.SelectedValue.ToString, False)
                End If
            Catch ex As Exception
                MsgBox(ex.Message & " oai - tatcmb_KeyDown")
            End Try
            Try
                If tatRs.EOF = False Then
                    tatRs.MoveFirst()
                    Do While tatRs.EOF = False
                        arrSub.Add(New ArrayRec5((tatRs.Fields("Description").Value).ToString, (tatRs.Fields("FrmtFileNo").Value).ToString, (tatRs.Fields("File_No").Value).ToString, "", ""))
                        tatRs.MoveNext()
                    Loop
                    tatcmb.DataSource = arrSub
                    If lblSub.Text = "שם תת" Then
                        tatcmb.DisplayMember = "v1"
                    Else
                        tatcmb.DisplayMember = "v2"
                    End If
                    tatcmb.ValueMember = "v3"
                    tatcmb.SelectedIndex = 0
                End If
            Catch ex As Exception
                MsgBox(ex.Message & " tatRs.EOF - tatcmb_KeyDown")
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Doubles each lone single quote so the text can sit inside a quoted SQL literal. A pair that
    ''' is already doubled is skipped, so a second call changes nothing. Example: O'Neil is scanned,
    ''' a quote is found at 2 followed by N, and one quote is inserted, giving O''Neil with L now 7.
    ''' The scan resumes at 4 and finds no more quotes.
    ''' </summary>
    Function F_QuotationMarks(ByVal FieldStr As String) As String
        'replace every QuotationMarks with '' twice
        Try
            Dim I, L, X As Integer
            Dim W As String

            ' A null input is treated as empty text, so the loop does not run and an empty string
            ' is returned.
            If Not IsDBNull(FieldStr) Then
                L = Len(FieldStr)
            Else
                FieldStr = ""
                L = 0
            End If

            I = 1

            Do While I <= L
                X = 0
                X = InStr(I, FieldStr, "'", CompareMethod.Binary)
                X = InStr(I, FieldStr, "'", CompareMethod.Text)

                ' When no quote remains at or after I, the scan ends. An empty string, or one
                ' without quotes, is returned unchanged.
                If X > 0 Then
                    Dim J As Integer
                    J = X + 1
                    ' If the next character is also a quote, the pair is kept as it is and the
                    ' scan continues after it.
                    If Mid(FieldStr, J, 1) = "'" Then
                        I = J + 1
                    Else
                        ' Rebuilds the string as everything up to and including the found quote,
                        ' then one extra quote, then the rest. L minus X is the count of
                        ' characters after X in the old string, so nothing is lost. L grows by one
                        ' to match the new length.
                        FieldStr = Mid(FieldStr, 1, X) & "'" & Mid(FieldStr, X + 1, L - X)
                        L = L + 1
                        ' Resuming two places after the found quote skips both the original quote
                        ' and the inserted one, so the new quote is never matched again.
                        I = J + 1
                    End If

                Else
                    Exit Do
                End If

            Loop

            F_QuotationMarks = FieldStr
        Catch ex As Exception
            MsgBox("in F_QuotationMarks")
        End Try
    End Function

    ''' <summary>
    ''' This runs however the form closes: the Close button, a successful save, or the window's own
    ''' close. It closes the add-in's connection and drops the reference.
    ''' </summary>
    Private Sub frmContacts_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        oai.closeConnection()
        oai = Nothing
    End Sub

    Private Sub gbSaveIN_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gbSaveIN.Enter

    End Sub

    ''' <summary>
    ''' Same insert as btnSave_Click, but each value is cut to a narrower length. The limits are 50
    ''' for the name, the company text and e-mail; 60 for street; 35 for city; 25 for zip; 15 for
    ''' country; 10 for PO box; and 15 for faxes and phones other than Phone_1. Example: a
    ''' 70-character street keeps its first 60 characters.
    ''' </summary>
    Private Sub btnAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAll.Click
        Dim strFields, strValues, strTemp As String
        Dim cmd2 As OleDb.OleDbCommand
        Dim intRowCount As Integer

        '############
        'saving in telephon dir
        '############
        If RadioButton1.Checked = True Then
            strFields = "(Account_no_phone, File_No_Phone, system_no, Att_No, type"
            strValues = "('9999999999999999','9999999999999999999999999','" & oai.currSys & "', '003', '001'"
        Else
            '############
            'saving in contact for client
            '############
            If Custcmb.Text = "" Or Custcmb.SelectedIndex < 0 Then
                MsgBox("בחר לקוח", MsgBoxStyle.Critical)
                Exit Sub
            End If
            strFields = "(Account_no_phone"
            strValues = "('" & Custcmb.SelectedValue.ToString & "'"
            If Filecmb.Text = "" Then
                strFields = strFields & ", File_No_Phone, system_no, Att_No, type"
                strValues = strValues & ",'9999999999999999999999999','" & oai.currSys & "', '999', 'kes'"
            ElseIf Filecmb.SelectedIndex < 0 Or (tatcmb.Text <> "" And tatcmb.SelectedIndex < 0) Then
                MsgBox("בחר תיק", MsgBoxStyle.Critical)
                Exit Sub
            ElseIf tatcmb.Text = "" Then
                strFields = strFields & ", File_No_Phone, system_no, Att_No, type"
                strValues = strValues & ",'" & Filecmb.SelectedValue.ToString & "','" & oai.currSys & "', '999', 'kes'"
            Else
                strFields = strFields & ", File_No_Phone, system_no, Att_No, type"
                strValues = strValues & ",'" & tatcmb.SelectedValue.ToString & "','" & oai.currSys & "', '999', 'kes'"
            End If
        End If
        strTemp = ""
        Try
            If oaiIW.thisContact.FullName <> "" Then strTemp = oaiIW.thisContact.FullName
        Catch ex As Exception
            MsgBox(ex.Message & " m_olContactItem.FirstName")
        End Try
        Try
            If strTemp <> "" Then
                strFields = strFields & " ,LastFirst_Name"
                ' The name is cut to its first 50 characters. Example: a 64-character FullName
                ' keeps characters 1 to 50, and the quote doubling is applied afterwards.
                If strTemp.Length > 50 Then
                    strValues = strValues & ",'" & F_QuotationMarks(strTemp.Substring(0, 50)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(strTemp) & "'"
                End If
            Else
                MsgBox("חסר שם", MsgBoxStyle.Critical, "משפטית")
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox(ex.Message & " strTemp.Substring(0, 50)")
        End Try
        Try
            ' The business phone is stored at full length here as well; only the values after it
            ' are shortened.
            If oaiIW.thisContact.BusinessTelephoneNumber <> "" Then
                strFields = strFields & " ,Phone_1, code_1"
                strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessTelephoneNumber) & "','עבודה'"
            Else
                strFields = strFields & " ,Phone_1"
                strValues = strValues & ",'0'"
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.BusinessTelephoneNumber")
        End Try
        Try
            strTemp = ""
            If oaiIW.thisContact.CompanyName <> "" Then
                strTemp = oaiIW.thisContact.CompanyName
            End If
            If oaiIW.thisContact.Department <> "" Then
                strTemp = strTemp & " " & oaiIW.thisContact.Department
            End If
            If oaiIW.thisContact.JobTitle <> "" Then
                strTemp = strTemp & " " & oaiIW.thisContact.JobTitle
            End If
            If Trim(strTemp) <> "" Then
                ' The joined company, department and title text is trimmed first and then cut to
                ' 50. Example: " Clerk" becomes "Clerk", which is short enough to store whole.
                If Trim(strTemp).Length > 50 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Trim(strTemp).Substring(0, 50)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(Trim(strTemp)) & "'"
                End If
                strFields = strFields & " ,LastFirst_Nosaf"
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.LastFirst_Nosaf")
        End Try

        Try
            strTemp = ""
            If oaiIW.thisContact.BusinessAddressStreet <> "" Then
                ' Street values are cut with Substring and are not trimmed. The home set below
                ' uses the same limits: 60, 35, 25, 15 and 10.
                If oaiIW.thisContact.BusinessAddressStreet.Length > 60 Then
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressStreet.Substring(0, 60)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressStreet) & "'"
                End If
                strFields = strFields & " ,Address"
                If oaiIW.thisContact.BusinessAddressCity <> "" Then
                    If oaiIW.thisContact.BusinessAddressCity.Length > 35 Then
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressCity.Substring(0, 35)) & "'"
                    Else
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressCity) & "'"
                    End If
                    strFields = strFields & " ,City"
                End If
                If oaiIW.thisContact.BusinessAddressPostalCode <> "" Then
                    If oaiIW.thisContact.BusinessAddressPostalCode.Length > 25 Then
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressPostalCode.Substring(0, 25)) & "'"
                    Else
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressPostalCode) & "'"
                    End If
                    strFields = strFields & " ,Zip"
                End If
                If oaiIW.thisContact.BusinessAddressCountry <> "" Then
                    If oaiIW.thisContact.BusinessAddressCountry.Length > 15 Then
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressCountry.Substring(0, 15)) & "'"
                    Else
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressCountry) & "'"
                    End If
                    strFields = strFields & " ,Country"
                End If
                If oaiIW.thisContact.BusinessAddressPostOfficeBox <> "" Then
                    If oaiIW.thisContact.BusinessAddressPostOfficeBox.Length > 10 Then
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressPostOfficeBox.Substring(0, 10)) & "'"
                    Else
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessAddressPostOfficeBox) & "'"
                    End If
                    strFields = strFields & " ,POBox"
                End If
            ElseIf oaiIW.thisContact.HomeAddressStreet <> "" Then
                If oaiIW.thisContact.HomeAddressStreet.Length > 60 Then
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressStreet.Substring(0, 60)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressStreet) & "'"
                End If
                strFields = strFields & " ,Address"
                If oaiIW.thisContact.HomeAddressCity <> "" Then
                    If oaiIW.thisContact.HomeAddressCity.Length > 35 Then
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressCity.Substring(0, 35)) & "'"
                    Else
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressCity) & "'"
                    End If
                    strFields = strFields & " ,City"
                End If
                If oaiIW.thisContact.HomeAddressPostalCode <> "" Then
                    If oaiIW.thisContact.HomeAddressPostalCode.Length > 25 Then
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressPostalCode.Substring(0, 25)) & "'"
                    Else
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressPostalCode) & "'"
                    End If
                    strFields = strFields & " ,Zip"
                End If
                If oaiIW.thisContact.HomeAddressCountry <> "" Then
                    If oaiIW.thisContact.HomeAddressCountry.Length > 15 Then
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressCountry.Substring(0, 15)) & "'"
                    Else
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressCountry) & "'"
                    End If
                    strFields = strFields & " ,Country"
                End If
                If oaiIW.thisContact.HomeAddressPostOfficeBox <> "" Then
                    If oaiIW.thisContact.HomeAddressPostOfficeBox.Length > 10 Then
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressPostOfficeBox.Substring(0, 10)) & "'"
                    Else
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeAddressPostOfficeBox) & "'"
                    End If
                    strFields = strFields & " ,POBox"
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.Address")
        End Try

        Try
            If oaiIW.thisContact.BusinessFaxNumber <> "" Then
                ' A fax longer than 15 characters is trimmed and then its first 15 characters are
                ' kept. Example: "+972 3 555 0100 x9" (18 characters) is stored as "+972 3 555
                ' 0100". Values of 15 characters or less are stored untrimmed.
                If oaiIW.thisContact.BusinessFaxNumber.Length > 15 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.BusinessFaxNumber), 1, 15)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.BusinessFaxNumber) & "'"
                End If
                strFields = strFields & " ,Fax"
                If oaiIW.thisContact.HomeFaxNumber <> "" Then
                    If oaiIW.thisContact.HomeFaxNumber.Length > 15 Then
                        strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.HomeFaxNumber), 1, 15)) & "'"
                    Else
                        strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeFaxNumber) & "'"
                    End If
                    strFields = strFields & " ,Fax_1"
                End If
            ElseIf oaiIW.thisContact.HomeFaxNumber <> "" Then
                If oaiIW.thisContact.HomeFaxNumber.Length > 15 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.HomeFaxNumber), 1, 15)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeFaxNumber) & "'"
                End If
                strFields = strFields & " ,Fax"
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.Fax")
        End Try
        Try
            If oaiIW.thisContact.MobileTelephoneNumber <> "" Then
                ' The mobile number and Phone_2 to Phone_5 use the same trim-then-15 rule; their
                ' Code values are unaffected, since they are fixed labels.
                If oaiIW.thisContact.MobileTelephoneNumber.Length > 15 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.MobileTelephoneNumber), 1, 15)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.MobileTelephoneNumber) & "'"
                End If
                strFields = strFields & " ,Cellular_Phone"
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.Cellular_Phone")
        End Try
        Try
            If oaiIW.thisContact.HomeTelephoneNumber <> "" Then
                If oaiIW.thisContact.HomeTelephoneNumber.Length > 15 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.HomeTelephoneNumber), 1, 15)) & "','בית'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.HomeTelephoneNumber) & "','בית'"
                End If
                strFields = strFields & " ,Phone_2, Code_2"
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.Phone_2")
        End Try
        Try
            If oaiIW.thisContact.Business2TelephoneNumber <> "" Then
                If oaiIW.thisContact.Business2TelephoneNumber.Length > 15 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.Business2TelephoneNumber), 1, 15)) & "','עבודה2'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.Business2TelephoneNumber) & "','עבודה2'"
                End If
                strFields = strFields & " ,Phone_3, Code_3"
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.Phone_3")
        End Try
        Try
            If oaiIW.thisContact.Home2TelephoneNumber <> "" Then
                If oaiIW.thisContact.Home2TelephoneNumber.Length > 15 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.Home2TelephoneNumber), 1, 15)) & "','בית2'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.Home2TelephoneNumber) & "','בית2'"
                End If
                strFields = strFields & " ,Phone_4, Code_4"
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.Phone_4")
        End Try
        Try
            If oaiIW.thisContact.OtherTelephoneNumber <> "" Then
                If oaiIW.thisContact.OtherTelephoneNumber.Length > 15 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.OtherTelephoneNumber), 1, 15)) & "','אחר'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.OtherTelephoneNumber) & "','אחר'"
                End If
                strFields = strFields & " ,Phone_5, Code_5"
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.Phone_5")
        End Try

        Try
            If oaiIW.thisContact.Email1Address <> "" Then
                ' The first non-empty e-mail address is trimmed and cut to 50 only when it is
                ' longer than 50.
                If oaiIW.thisContact.Email1Address.Length > 50 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.Email1Address), 1, 50)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.Email1Address) & "'"
                End If
                strFields = strFields & " ,E_mail"
            ElseIf oaiIW.thisContact.Email2Address <> "" Then
                If oaiIW.thisContact.Email2Address.Length > 50 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.Email2Address), 1, 50)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.Email2Address) & "'"
                End If
                strFields = strFields & " ,E_mail"
            ElseIf oaiIW.thisContact.Email3Address <> "" Then
                If oaiIW.thisContact.Email3Address.Length > 50 Then
                    strValues = strValues & ",'" & F_QuotationMarks(Mid(Trim(oaiIW.thisContact.Email3Address), 1, 50)) & "'"
                Else
                    strValues = strValues & ",'" & F_QuotationMarks(oaiIW.thisContact.Email3Address) & "'"
                End If
                strFields = strFields & " ,E_mail"
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " oaiIW.thisContact.E_mail")
        End Try
        ' The parentheses are closed, and the column and value lists must still pair up one to
        ' one.
        strFields = strFields & ")"
        strValues = strValues & ")"

        '############
        'INSERT INTO TLB026A_Phn_Details
        '############
        Try
            ' The same execution and error handling as in btnSave_Click. Success shows a message
            ' and closes the form, which fires the Closing handler.
            oai.oleDbConn.Execute("Insert into TLB026A_Phn_Details" & strFields & " values " & strValues)
        Catch ex As Exception
            If Err.Number = -2147467259 Then
                MsgBox("איש קשר כבר שמור במשפטית")
                Exit Sub
            Else
                MsgBox(ex.Message & " oai.oleDbConn.Execute ex.number = " & Err.Number)
                Exit Sub
            End If
        End Try
        MsgBox("פעולה הסתיימה בהצלחה", MsgBoxStyle.OkOnly, "משפטית")
        Me.Close()
    End Sub
End Class
