' Lets the user file one or more selected Outlook mails, and for a single mail also its
' attachments, through DocData.SaveFileInMish, after choosing a customer, file, optional sub-file,
' document type, subject, sub-subject and employee. Load runs dataLoad, which counts the selected
' mail items, fills the attachment grid for a single mail, marks required labels red with
' SetCheckMustFields(1) and fills the employee combo; the form closes when no mail was found. The
' customer, file and sub-file combos are filled from oai.GetRecordsetToForm on Enter or on a
' selection change, and searchPos switches to a reverse search in which a file is found first and
' its customer is then looked up. Grid cells are edited through combos and text boxes laid over
' the column editors on mouse down, and Button1_Click validates, saves and then prefixes each
' saved mail's subject.
Imports Microsoft.Office.Interop

Public Class frmGlobMail
    ''' <summary>
    ''' Result of the latest mouse-down hit test on the grid. Every overlay editor handler writes
    ''' into hitTestGrid.Row, so an edit lands in the row last clicked, which is not necessarily the
    ''' grid's current row.
    ''' </summary>
    Dim hitTestGrid As DataGrid.HitTestInfo
    ''' <summary>
    ''' Column names shared by the table style and the DataTable. CreateGrid uses each name both as
    ''' a column style's MappingName and as the DataColumn name, and that match is what binds a
    ''' style to its column. BoolValueChanged also finds the select column by its name at index 0.
    ''' </summary>
    Dim arrColNames() As String
    ''' <summary>
    ''' Reused buffer for one attachment row; its nine values follow the arrColNames order.
    ''' </summary>
    Dim arrRowValues() As Object
    ''' <summary>
    ''' Highest valid column index, set to 8 in CreateGrid and used to bound the mouse hit test.
    ''' </summary>
    Private lastColInGrid As Int32
    ''' <summary>
    ''' Number of attachment rows in the grid. It stays 0 for several mails or for a mail without
    ''' attachments, and it bounds the mouse handler, the select-column loops and
    ''' CheckMustFieldsGrid.
    ''' </summary>
    Private numOfRowInGrid As Int32

    Private WithEvents dtp As New DateTimePicker
    Private WithEvents txtbx As New TextBox
    Private WithEvents txtBoxCntrl1 As New TextBox
    Private WithEvents txtBoxCntrl5 As New TextBox
    Private WithEvents txtBoxCntrl6 As New TextBox

    ''' <summary>
    ''' CreateGrid must run after InitializeComponent, because it uses AttchDataGrid, and before
    ''' Load, because dataLoad fills the attchDataTable that CreateGrid creates.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.CreateGrid()
    End Sub

    Public Rs As New ADODB.Recordset
    ''' <summary>
    ''' RsType and RsSubjNos are fetched once in Load and stay open. DocTypecmb, Subjectcmb and the
    ''' grid editors all walk the same cursors, so each walk ends with MoveFirst to leave the cursor
    ''' at the start for the next reader.
    ''' </summary>
    Private RsType As New ADODB.Recordset
    Private RsSubj As New ADODB.Recordset, RsSubjNos As New ADODB.Recordset
    ''' <summary>
    ''' RsSubSubj is replaced on each subject change in Subjectcmb and on each click in the grid's
    ''' sub-subject column.
    ''' </summary>
    Private RsSubSubj As New ADODB.Recordset
    Public oai As OutAddIn
    Public DocData As New MishDocData

    ''' <summary>
    ''' custRs, fileRs and tatRs are each replaced by a fresh Recordset at the start of the handlers
    ''' that fill the customer, file and sub-file combos.
    ''' </summary>
    Private custRs As New ADODB.Recordset, fileRs As New ADODB.Recordset
    Private tatRs As New ADODB.Recordset, accountRs As New ADODB.Recordset
    Private WithEvents attchDataTable As DataTable

    Private TypeDoc() As String
    Private SubjDoc() As String

    ''' <summary>
    ''' Backing lists for the combos' DataSource. Each reload first sets DataSource to Nothing and
    ''' then assigns a new ArrayList, so a combo is never bound to a list while that list is being
    ''' refilled.
    ''' </summary>
    Private arrCust As New ArrayList, arrFile As New ArrayList
    Private arrSub As New ArrayList, arrSubNos As New ArrayList
    Private arrAccount As New ArrayList
    ''' <summary>
    ''' Holds the result of SetCheckMustFields(1); that mode never sets the result to False.
    ''' </summary>
    Private mustFieldsMarked As Boolean
    ''' <summary>
    ''' Count of mail items in the explorer selection, set in dataLoad. Load closes the form when it
    ''' is 0, and Button1_Click branches on exactly 1 versus more.
    ''' </summary>
    Private numSelectedMails As Integer
    Private MyItem As OutlookItem
    ''' <summary>
    ''' After dataLoad this is the last mail item in the selection, which for a single-mail
    ''' selection is the only one. The multi-mail save loop reassigns it to each mail in turn.
    ''' </summary>
    Dim oMI As Microsoft.Office.Interop.Outlook.MailItem

    ''' <summary>
    ''' Grid-cell editors, created anew on each click in columns 2, 3 and 4. Because the fields are
    ''' WithEvents, assigning a new control to one moves its Handles bindings to the new control.
    ''' </summary>
    Private WithEvents comboControl2 As ComboBox
    Private WithEvents comboControl3 As ComboBox
    Private WithEvents comboControl4 As ComboBox
    ' True while the subject editor is bound and given its cell's text.
    Private loadingSubject As Boolean


    ''' <summary>
    ''' The caption and the name-or-number captions are set from oai before dataLoad runs, because
    ''' the label texts are the state that later picks query modes and display members.
    ''' </summary>
    Private Sub frmGlobMail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Me.Text & " -  מע' " & oai.SystemName
        ' The sub-file label and combo appear only when oai.TatFlag is set; the file handlers
        ' check the same flag before they load tatcmb.
        If oai.TatFlag Then
            lblSub.Visible = True
            tatcmb.Visible = True
            tatcmb.DropDownWidth = 700

        End If

        ' BMCustNo and BMFileNo choose the starting search captions; clicking the labels toggles
        ' them later.
        If oai.BMCustNo Then
            lblCust.Text = "מס לקוח"
        Else
            lblCust.Text = "שם לקוח"
        End If

        If oai.BMFileNo Then
            lblFile.Text = "מס תיק"
            lblSub.Text = "מס תת"
        Else
            lblFile.Text = "שם תיק"
            lblSub.Text = "שם תת"
        End If
        ' Mail-only import is the default, which also keeps the grid closed to editing, since the
        ' mouse handler returns while ImportMailBtn is checked.
        ImportMailBtn.Checked = True
        numSelectedMails = 0


        dataLoad()
        Try
            ' Both lists are fetched with an empty filter and mode 0 and serve DocTypecmb,
            ' Subjectcmb and the grid editors for the rest of the form's life.
            RsType = oai.GetRecordsetToForm("", "DocTypecmb", 0, "", "", False)
            RsSubjNos = oai.GetRecordsetToForm("", "Subjectcmb", 0, "", "", False)
        Catch ex As Exception
            MsgBox(ex.Message + " MishMailLoad - MailItem.Attachments.getTypeSubjRs")
        End Try
        ' dataLoad has already shown the no-mail message. Closing here also runs
        ' frmGlobMail_Closing, which closes oai's connection.
        If numSelectedMails = 0 Then
            Me.Close()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Counts the selected mails, then for a single mail fills the attachment grid and copies the
    ''' subject, sender and received date into the form. It also builds the brushes, marks the
    ''' required labels and fills the employee combo with the current account preselected.
    ''' </summary>
    Private Sub dataLoad()
        Dim i As Integer, accountRowIndex As Integer
        Dim datacol As DataColumn = Nothing
        Try
            i = 1
            'Get collection of selected items
            Dim thisSelection As Outlook.Selection = oai.oApp.ActiveExplorer().Selection
            Dim itemSelected As Object
            ' Each selected item is wrapped in OutlookItem to read its class, so only items of the
            ' mail class are counted and kept. Any error while walking the selection is swallowed,
            ' keeping whatever count had been reached.
            For Each itemSelected In thisSelection
                MyItem = New OutlookItem(itemSelected)
                If MyItem.ObjectClass = Outlook.OlObjectClass.olMail Then
                    numSelectedMails = numSelectedMails + 1
                    oMI = itemSelected
                End If
            Next
            thisSelection = Nothing
            MyItem = Nothing
        Catch ex As Exception
        End Try
        i = 2
        ' With no mail the method returns before any brush, grid or combo setup, and Load then
        ' closes the form.
        If numSelectedMails = 0 Then
            MsgBox("לא נבחר אימייל לשמירה!", MsgBoxStyle.Critical, "שמירת אימייל במשפטית")
            Exit Sub
        End If
        Try

            i = 3

            disabledBackBrush = New SolidBrush(SystemColors.InactiveCaptionText)
            disabledTextBrush = New SolidBrush(SystemColors.GrayText)

            i = 4
            alertBackBrush = New SolidBrush(SystemColors.HotTrack)

            alertFont = New System.Drawing.Font(AttchDataGrid.Font.Name, AttchDataGrid.Font.Size, FontStyle.Bold)
            alertTextBrush = New SolidBrush(Color.White)

            'Assign the currentRowFont and the currentRowBackBrush.

            i = 5
            currentRowFont = New System.Drawing.Font(AttchDataGrid.Font.Name, AttchDataGrid.Font.Size, FontStyle.Bold)
            currentRowBackBrush = New SolidBrush(Color.FromArgb(255, 200, 200))

            i = 6
            ' The grid is filled only for a single mail; with several mails numOfRowInGrid stays 0
            ' and the grid stays empty.
            If numSelectedMails = 1 Then
                i = 7
                Try
                    Dim attachIndex As Integer
                    Dim nextRowFlag As Boolean = True
                    numOfRowInGrid = 0
                    If oMI.Attachments.Count > 0 Then
                        ' Outlook attachment collections are 1-based, so grid row count holds
                        ' attachment count + 1. The save loops in Button1_Click rely on the
                        ' same row-to-attachment mapping. Mono's DataGrid fails on the first row
                        ' added to an empty read-only grid, so the rows are loaded unbound.
                        AttchDataGrid.DataSource = Nothing
                        ' attachIndex is 0-based for grid rows while Attachments is indexed from
                        ' 1, so row r shows attachment r + 1. With two attachments the loop adds
                        ' rows 0 and 1 and numOfRowInGrid ends at 2, equal to the attachment
                        ' count.
                        For attachIndex = 0 To oMI.Attachments.Count - 1
                            If nextRowFlag Then
                                ' One grid row per attachment, in column order. The values are
                                ' the select flag False, the file name, six empty strings for
                                ' columns 2 to 7, and the hidden column 8 flag. The flag
                                ' alternates with nextRowFlag, so three attachments give True, False,
                                ' True in column 8.
                                arrRowValues = New Object() {False, oMI.Attachments(attachIndex + 1).FileName, "", "", "", "", "", "", True}

                                nextRowFlag = False
                            Else
                                arrRowValues = New Object() {False, oMI.Attachments(attachIndex + 1).FileName, "", "", "", "", "", "", False}
                                nextRowFlag = True

                            End If
                            ' The table has no primary key, so each call adds a new row rather
                            ' than updating one, and passing True accepts the row as unchanged.
                            attchDataTable.LoadDataRow(arrRowValues, True)
                            numOfRowInGrid = attachIndex + 1
                        Next
                        ' Rebinding after the loop shows all loaded rows at once.
                        AttchDataGrid.DataSource = attchDataTable
                    End If
                    i = 8
                    ' With no attachment rows, only mail-only import remains available.
                    If numOfRowInGrid = 0 Then
                        ImportAttchBtn.Enabled = False
                        ImportBothBtn.Enabled = False
                        cbSelectAll.Enabled = False
                        cbSelectAll.Checked = False
                    End If
                    i = 9

                Catch ex As Exception
                    MsgBox(ex.Message + " MishMailLoad - MailItem.Attachments.LoadDataTable")
                End Try

                i = 10
                Try

                    ' Subject and sender are copied only when present and non-empty, so the text
                    ' boxes otherwise keep their designed contents; errors while reading either
                    ' property are ignored.
                    If oMI.Subject Is Nothing = False Then
                        If IsDBNull(oMI.Subject) = False Then
                            If oMI.Subject.ToString <> "" Then
                                Descrtxt.Text = oMI.Subject.ToString()
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try

                Try
                    If oMI.SenderName Is Nothing = False Then
                        If IsDBNull(oMI.SenderName) = False Then
                            If oMI.SenderName.ToString <> "" Then
                                txttobox.Text = oMI.SenderName.ToString()
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
        Catch ex As SqlClient.SqlException
            MsgBox(ex.Message.ToString)
        End Try

        Try
            ' Several mails are saved with each mail's own subject and sender, so the shared
            ' description and recipient boxes and the attachment options are turned off.
            If numSelectedMails > 1 Then
                ImportAttchBtn.Enabled = False
                ImportBothBtn.Enabled = False
                cbSelectAll.Enabled = False
                cbSelectAll.Checked = False
                Descrtxt.Enabled = False
                txttobox.Enabled = False


            End If
        Catch ex As Exception
        End Try
        i = 11
        i = 12
        Try
            ' Shows the received date as day/month/year. For several mails oMI is the last
            ' selected mail, so its date is shown, while the multi-mail save passes each mail's
            ' own date instead.
            If oMI.ReceivedTime.ToString <> "" Then Date_18msk.CtlText = Format(oMI.ReceivedTime.Date, "dd/MM/yyyy").ToString()
        Catch ex As Exception
            MsgBox(ex.Message + " oai.m_olMailItem.ReceivedTime.Date - frmGlobMail_DataLoad")
        End Try

        ' Must run before any save, because CheckMustFieldsGrid recognizes required fields only by
        ' the red label colors set here.
        mustFieldsMarked = SetCheckMustFields(1)

        Dim indexAccount As Int32
        Try

            AccountCmb.DataSource = Nothing
            AccountCmb.Items.Clear()
            arrAccount = New ArrayList
            ' Mode 1 with an empty filter fetches the employee list.
            accountRs = oai.GetRecordsetToForm("", "AccountCmb", 1, "", "", False)

        Catch ex As Exception
            MsgBox(ex.Message + " oai - frmGlobMail_dataLoad - AccountCmb")
        End Try
        Try

            If accountRs.EOF = False Then
                accountRs.MoveFirst()
                While accountRs.EOF = False
                    ' v1 holds the name shown in the combo and v3 the account number used as its
                    ' value; v2 stays empty.
                    arrAccount.Add(New Global.TorreVia.ArrayRec5(accountRs.Fields("Name_009").Value.ToString, "", accountRs.Fields("Account_No").Value.ToString, "", ""))
                    ' The record matching oai.currAccountNo becomes the preselection; for example,
                    ' if the third record matches, indexAccount is 2. With no match indexAccount
                    ' keeps its default 0, so the first employee is chosen.
                    If accountRs.Fields("Account_No").Value.ToString = oai.currAccountNo Then
                        indexAccount = accountRowIndex
                    End If
                    accountRowIndex = accountRowIndex + 1
                    accountRs.MoveNext()
                End While
                AccountCmb.DataSource = arrAccount
                AccountCmb.DisplayMember = "v1"
                AccountCmb.ValueMember = "v3"

                AccountCmb.SelectedIndex = indexAccount

            End If
            ' The recordset is closed once the list is copied, since AccountCmb now reads from
            ' arrAccount.
            accountRs.Close()
            accountRs = Nothing
        Catch ex As Exception
            MsgBox(ex.Message + " accountRs.EOF - frmGlobMail_Load")
        End Try

    End Sub

    'OperationType: 1 = mark the must fields, 2 = check before saving, 5 = check before saving several mails
    Private Function SetCheckMustFields(ByVal OperationType As Int32) As Boolean
        ' Reads the Must* flags from oai.dcfn. Mode 1 only colors the labels of required fields
        ' red and returns True. Modes 2 and 5 return False when a required field is empty, and
        ' each failure overwrites Message, so only the last failing check is named. For example,
        ' in mode 2 with neither a document type nor a customer chosen, the box names the customer
        ' only, while the result is False for both.
        Dim Message As String = ""
        ' i records the step reached, so the error box names the flag being read when a field
        ' access fails.
        Dim i As Int32
        SetCheckMustFields = True
        Try
            ' this procedure Puts RED COLOR CAPTION On every mustfield
            'and check if every mustfield is full
            i = 1 'MustDocType
            ' The empty-text test comes before CBool, so a blank flag counts as not required
            ' instead of reaching the conversion.
            If IsDBNull(oai.dcfn.Fields("MustDocType")) = False Then
                i = 2
                If oai.dcfn.Fields("MustDocType").Value.ToString <> "" Then
                    If CBool(oai.dcfn.Fields("MustDocType").Value.ToString) = True Then
                        If OperationType = 1 Then
                            lbltype.ForeColor = Color.Red
                        Else
                            If DocTypecmb.SelectedIndex = -1 Then
                                Message = "לא נבחר סוג מסמך"
                                SetCheckMustFields = False
                            End If
                        End If
                    End If
                End If
            End If

            i = 3 'MustSubject
            If IsDBNull(oai.dcfn.Fields("MustSubject")) = False Then

                If oai.dcfn.Fields("MustSubject").Value.ToString <> "" Then
                    If CBool(oai.dcfn.Fields("MustSubject").Value.ToString) = True Then
                        If OperationType = 1 Then
                            lblsubj.ForeColor = Color.Red
                        Else
                            If Subjectcmb.SelectedIndex = -1 Then
                                Message = "לא נבחר נושא מסמך"
                                SetCheckMustFields = False

                            End If
                        End If
                    End If
                End If
            End If

            i = 4 'MustSubsubject
            If IsDBNull(oai.dcfn.Fields("MustSubsubject")) = False Then

                If oai.dcfn.Fields("MustSubsubject").Value.ToString <> "" Then
                    If CBool(oai.dcfn.Fields("MustSubsubject").Value.ToString) = True Then
                        If OperationType = 1 Then
                            lblsubsubj.ForeColor = Color.Red
                        Else
                            If TatSbjcmb.SelectedIndex = -1 Then
                                Message = "לא נבחר תתנושא"
                                SetCheckMustFields = False
                            End If
                        End If
                    End If
                End If
            End If

            i = 5 'MustDescription
            If IsDBNull(oai.dcfn.Fields("MustDescription")) = False Then

                If oai.dcfn.Fields("MustDescription").Value.ToString <> "" Then
                    If CBool(oai.dcfn.Fields("MustDescription").Value.ToString) = True Then
                        If OperationType = 1 Then
                            lbldescr.ForeColor = Color.Red
                        Else
                            If Descrtxt.Text = "" Then
                                If OperationType <> 5 Then
                                    Message = "לא נבחר תאור"
                                    SetCheckMustFields = False
                                End If
                            End If
                        End If

                    End If
                End If
            End If

            i = 6 'MustOfficeName
            If IsDBNull(oai.dcfn.Fields("MustOfficeName")) = False Then
                If oai.dcfn.Fields("MustOfficeName").Value.ToString <> "" Then
                    If CBool(oai.dcfn.Fields("MustOfficeName").Value.ToString) = True Then
                        If OperationType = 1 Then
                            lblto.ForeColor = Color.Red

                        Else
                            If txttobox.Text = "" Then
                                If OperationType <> 5 Then
                                    Message = "לא נבחר נמען/שולח"
                                    SetCheckMustFields = False
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            'test Custcmb, Filecmb and AccountCmb
            i = 7
            ' Modes 2 and 5 check customer, file and employee.
            If OperationType = 2 Or OperationType = 5 Then
                If Custcmb.SelectedIndex = -1 Then
                    Message = "לא נבחר לקוח"
                    SetCheckMustFields = False
                End If
                If Filecmb.SelectedIndex = -1 Then
                    Message = "לא נבחר תיק"
                    SetCheckMustFields = False
                End If
                If AccountCmb.SelectedIndex = -1 Then
                    Message = "לא נבחר עובד"
                    SetCheckMustFields = False

                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message + " oai - frmGlobMail_dataLoad - MastColors" + CStr(i))
            MsgBox(ex.Source.ToString)
        End Try
        ' The message box appears once, after all checks, and only when some check in mode 2 or 5
        ' failed.
        If Message <> "" Then
            MsgBox(Message, MsgBoxStyle.Critical, "Contoso Software")
        End If
    End Function

    ''' <summary>
    ''' Toggles lblSub between its two texts. The sub-file loads read it to pick mode 1 with
    ''' DisplayMember v1 or mode 2 with v2; the list already shown is not redrawn until the next
    ''' load.
    ''' </summary>
    Private Sub lblSub_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSub.DoubleClick
        If lblSub.Text = "שם תת" Then
            lblSub.Text = "מס תת"
        Else
            lblSub.Text = "שם תת"
        End If
    End Sub


    ''' <summary>
    ''' On Enter, searches customers by the typed text and fills Custcmb; any other key only
    ''' replaces custRs with a fresh recordset.
    ''' </summary>
    Private Sub Custcmb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Custcmb.KeyDown
        custRs = New ADODB.Recordset

        If e.KeyValue = Keys.Enter Then
            e.SuppressKeyPress = True
            ' Entering a customer ends reverse search, so the later selection change reloads that
            ' customer's files.
            If searchPos.Checked Then
                searchPos.Checked = False
            End If
            ' An existing selection is kept, and Enter just moves focus to the file combo.
            If Custcmb.SelectedIndex > -1 Then
                Filecmb.Focus()
                Exit Sub
            End If

            Try
                Custcmb.DataSource = Nothing
                Custcmb.Items.Clear()
                arrCust = New ArrayList
                ' With the lblCust text for a name search, mode 1 is used, otherwise mode 2; the
                ' last argument follows incCloseFile in every branch.
                If lblCust.Text = "שם לקוח" Then
                    If incCloseFile.Checked Then
                        custRs = oai.GetRecordsetToForm(Custcmb.Text, "Custcmb", 1, "", "", True)
                    Else
                        custRs = oai.GetRecordsetToForm(Custcmb.Text, "Custcmb", 1, "", "", False)
                    End If
                Else
                    If incCloseFile.Checked Then
                        custRs = oai.GetRecordsetToForm(Custcmb.Text, "Custcmb", 2, "", "", True)
                    Else
                        custRs = oai.GetRecordsetToForm(Custcmb.Text, "Custcmb", 2, "", "", False)
                    End If
                End If

            Catch ex As Exception
                MsgBox(ex.Message + " -  oai - Custcmb_KeyDown")
            End Try
            Try
                If custRs.EOF = False Then
                    custRs.MoveFirst()
                    While custRs.EOF = False
                        ' Each record becomes v1 name, v2 formatted account number and v3 account
                        ' number; v3 is the value later passed as the customer key.
                        arrCust.Add(New Global.TorreVia.ArrayRec5(custRs.Fields("name_009").Value.ToString, custRs.Fields("FrmtAccountNo").Value.ToString, custRs.Fields("Account_No").Value.ToString, "", ""))
                        custRs.MoveNext()
                    End While
                    Custcmb.DataSource = arrCust
                    If lblCust.Text = "שם לקוח" Then
                        Custcmb.DisplayMember = "v1"
                    Else
                        Custcmb.DisplayMember = "v2"
                    End If
                    Custcmb.ValueMember = "v3"
                    ' Passing through -1 makes the move to 0 a real change, so
                    ' SelectedIndexChanged fires and loads the first customer's files even when
                    ' the index was already 0.
                    Custcmb.SelectedIndex = -1
                    Custcmb.SelectedIndex = 0
                    Filecmb.Focus()
                End If
            Catch ex As Exception
                MsgBox(ex.Message + " custRs.EOF - Custcmb_KeyDown")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads the files of the selected customer, keyed by its SelectedValue (v3). It does nothing
    ''' during reverse search, where the customer came from the file and a reload would replace the
    ''' file list that was found.
    ''' </summary>
    Private Sub Custcmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Custcmb.SelectedIndexChanged
        fileRs = New ADODB.Recordset
        ' The SelectedIndex test also covers the -1 step in the Enter handlers, which raises this
        ' handler with no customer selected.
        If Not Custcmb.Text = "" And Custcmb.SelectedIndex >= 0 And Not searchPos.Checked Then
            Try
                Filecmb.DataSource = Nothing
                Filecmb.Items.Clear()
                arrFile = New ArrayList
                If lblFile.Text = "שם תיק" Then
                    If incCloseFile.Checked Then
                        fileRs = oai.GetRecordsetToForm("", "Filecmb", 1, Custcmb.SelectedValue.ToString(), "", True)
                    Else
                        fileRs = oai.GetRecordsetToForm("", "Filecmb", 1, Custcmb.SelectedValue.ToString(), "", False)
                    End If
                Else
                    If incCloseFile.Checked Then
                        fileRs = oai.GetRecordsetToForm("", "Filecmb", 2, Custcmb.SelectedValue.ToString(), "", True)
                    Else
                        fileRs = oai.GetRecordsetToForm("", "Filecmb", 2, Custcmb.SelectedValue.ToString(), "", False)
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message + " -  oai - Custcmb_SelectedIndexChanged")
            End Try
            Try
                If fileRs.EOF = False Then
                    fileRs.MoveFirst()
                    While fileRs.EOF = False
                        arrFile.Add(New Global.TorreVia.ArrayRec5(fileRs.Fields("Description").Value.ToString, fileRs.Fields("FrmtFileNo").Value.ToString, fileRs.Fields("File_No").Value.ToString, "", ""))
                        fileRs.MoveNext()
                    End While
                    Filecmb.DataSource = arrFile
                    If lblFile.Text = "שם תיק" Then
                        Filecmb.DisplayMember = "v1"
                    Else
                        Filecmb.DisplayMember = "v2"
                    End If
                    Filecmb.ValueMember = "v3"
                    ' Selecting the first file raises Filecmb_SelectedIndexChanged, which fills
                    ' tatcmb when TatFlag is set.
                    Filecmb.SelectedIndex = 0
                End If
            Catch ex As Exception
                MsgBox(ex.Message + " fileRs.EOF - Custcmb_SelectedIndexChanged")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Clicking the combo reruns the file load for the current customer, which resets the file
    ''' choice to the first file.
    ''' </summary>
    Private Sub Custcmb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Custcmb.Click
        Custcmb_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Clicking reruns the file selection logic, which reloads the customer in reverse search or
    ''' the sub-files when TatFlag is set.
    ''' </summary>
    Private Sub Filecmb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Filecmb.Click
        Filecmb_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' On Enter, moves on when a file is already chosen; otherwise searches files by the typed
    ''' text, either within the chosen customer or across all customers.
    ''' </summary>
    Private Sub Filecmb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Filecmb.KeyDown
        fileRs = New ADODB.Recordset
        If e.KeyValue = Keys.Enter Then
            e.SuppressKeyPress = True
            If Filecmb.SelectedIndex > -1 Then
                If oai.TatFlag Then
                    tatcmb.Focus()
                Else
                    DocTypecmb.Focus()
                End If
                Exit Sub
            End If

            Try
                ' With a customer chosen outside reverse search, modes 1 and 2 search only that
                ' customer's files.
                If Not searchPos.Checked And Custcmb.SelectedIndex <> -1 Then
                    Filecmb.DataSource = Nothing
                    Filecmb.Items.Clear()
                    arrFile = New ArrayList
                    If lblFile.Text = "שם תיק" Then
                        If incCloseFile.Checked Then
                            fileRs = oai.GetRecordsetToForm(Filecmb.Text, "Filecmb", 1, Custcmb.SelectedValue.ToString, "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(Filecmb.Text, "Filecmb", 1, Custcmb.SelectedValue.ToString, "", False)
                        End If
                    Else
                        If incCloseFile.Checked Then
                            fileRs = oai.GetRecordsetToForm(Filecmb.Text, "Filecmb", 2, Custcmb.SelectedValue.ToString, "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(Filecmb.Text, "Filecmb", 2, Custcmb.SelectedValue.ToString, "", False)
                        End If

                    End If
                ElseIf Custcmb.SelectedIndex = -1 And Custcmb.Text = "" Then
                    ' With no customer at all, the search spans all files through modes 9 and 10
                    ' and switches to reverse search, so choosing a file then looks up its
                    ' customer. If the customer box holds unmatched text, neither branch runs and
                    ' the list stays empty.
                    Filecmb.DataSource = Nothing
                    Filecmb.Items.Clear()
                    searchPos.Checked = True
                    arrFile = New ArrayList
                    If lblFile.Text = "שם תיק" Then
                        If incCloseFile.Checked Then
                            fileRs = oai.GetRecordsetToForm(Filecmb.Text, "Filecmb", 9, "", "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(Filecmb.Text, "Filecmb", 9, "", "", False)
                        End If

                    Else
                        If incCloseFile.Checked Then
                            fileRs = oai.GetRecordsetToForm(Filecmb.Text, "Filecmb", 10, "", "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(Filecmb.Text, "Filecmb", 10, "", "", False)
                        End If
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message + " oai - Filecmb_KeyDown")
            End Try
            Try
                If fileRs.EOF = False Then
                    fileRs.MoveFirst()
                    While fileRs.EOF = False
                        arrFile.Add(New Global.TorreVia.ArrayRec5(fileRs.Fields("Description").Value.ToString, fileRs.Fields("FrmtFileNo").Value.ToString, fileRs.Fields("File_No").Value.ToString, "", ""))
                        fileRs.MoveNext()
                    End While
                    Filecmb.DataSource = arrFile
                    If lblFile.Text = "שם תיק" Then
                        Filecmb.DisplayMember = "v1"
                    Else
                        Filecmb.DisplayMember = "v2"
                    End If
                    Filecmb.ValueMember = "v3"
                    ' The -1 step makes the change to 0 fire Filecmb_SelectedIndexChanged, which
                    ' in reverse search fills the customer from the chosen file.
                    Filecmb.SelectedIndex = -1
                    Filecmb.SelectedIndex = 0
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Handles three cases: reverse search without TatFlag loads the file's customer; TatFlag
    ''' outside reverse search loads the sub-files; TatFlag in reverse search does both, customer
    ''' first so that Custcmb.SelectedValue exists for the sub-file query.
    ''' </summary>
    Private Sub Filecmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Filecmb.SelectedIndexChanged
        tatRs = New ADODB.Recordset
        If searchPos.Checked And Filecmb.SelectedIndex >= 0 And Not oai.TatFlag Then
            Try
                Custcmb.DataSource = Nothing
                Custcmb.Items.Clear()
                arrCust = New ArrayList
                If lblCust.Text = "שם לקוח" Then
                    If incCloseFile.Checked Then
                        ' Modes 3 and 4 look the customer up by the file's key (its v3 value)
                        ' passed as the search text.
                        custRs = oai.GetRecordsetToForm(Filecmb.SelectedValue.ToString(), "Custcmb", 3, "", "", True)
                    Else
                        custRs = oai.GetRecordsetToForm(Filecmb.SelectedValue.ToString(), "Custcmb", 3, "", "", False)
                    End If
                Else
                    If incCloseFile.Checked Then
                        custRs = oai.GetRecordsetToForm(Filecmb.SelectedValue.ToString(), "Custcmb", 4, "", "", True)
                    Else
                        custRs = oai.GetRecordsetToForm(Filecmb.SelectedValue.ToString(), "Custcmb", 4, "", "", False)
                    End If

                End If
            Catch ex As Exception
            End Try
            Try
                If custRs.EOF = False Then
                    custRs.MoveFirst()
                    While custRs.EOF = False
                        arrCust.Add(New Global.TorreVia.ArrayRec5(custRs.Fields("name_009").Value.ToString, custRs.Fields("FrmtAccountNo").Value.ToString, custRs.Fields("Account_No").Value.ToString, "", ""))
                        custRs.MoveNext()
                    End While
                    Custcmb.DataSource = arrCust
                    If lblCust.Text = "שם לקוח" Then
                        Custcmb.DisplayMember = "v1"
                    Else
                        Custcmb.DisplayMember = "v2"
                    End If
                    Custcmb.ValueMember = "v3"
                    Custcmb.SelectedIndex = -1
                    ' Selecting the customer raises Custcmb_SelectedIndexChanged, but searchPos is
                    ' checked, so the file list found by the reverse search is kept.
                    Custcmb.SelectedIndex = 0
                End If
            Catch ex As Exception

            End Try
        ElseIf Not Filecmb.Text = "" And oai.TatFlag And Filecmb.SelectedIndex >= 0 And Not searchPos.Checked Then
            Try
                tatcmb.DataSource = Nothing
                tatcmb.Items.Clear()
                arrSub = New ArrayList

                If lblSub.Text = "שם תת" Then
                    ' Sub-files need both the file and the customer key. tatcmb is left
                    ' unselected, so a save uses the main file unless the user picks a sub-file.
                    tatRs = oai.GetRecordsetToForm(tatcmb.Text, "tatcmb", 1, Filecmb.SelectedValue.ToString(), Custcmb.SelectedValue.ToString(), False)
                Else
                    tatRs = oai.GetRecordsetToForm(tatcmb.Text, "tatcmb", 2, Filecmb.SelectedValue.ToString(), Custcmb.SelectedValue.ToString(), False)

                End If
            Catch ex As Exception
            End Try
            Try
                If tatRs.EOF = False Then
                    tatRs.MoveFirst()
                    While tatRs.EOF = False
                        arrSub.Add(New Global.TorreVia.ArrayRec5(tatRs.Fields("Description").Value.ToString, tatRs.Fields("FrmtFileNo").Value.ToString, tatRs.Fields("File_No").Value.ToString, "", ""))
                        tatRs.MoveNext()
                    End While
                    tatcmb.DataSource = arrSub
                    If lblSub.Text = "שם תת" Then
                        tatcmb.DisplayMember = "v1"
                    Else
                        tatcmb.DisplayMember = "v2"
                    End If
                    tatcmb.ValueMember = "v3"
                    tatcmb.SelectedIndex = -1
                End If
            Catch ex As Exception
            End Try

        ElseIf Not Filecmb.Text = "" And oai.TatFlag And Filecmb.SelectedIndex >= 0 And searchPos.Checked Then
            Try
                Custcmb.DataSource = Nothing
                Custcmb.Items.Clear()
                arrCust = New ArrayList
                If lblCust.Text = "שם לקוח" Then
                    If incCloseFile.Checked Then
                        custRs = oai.GetRecordsetToForm(Filecmb.SelectedValue.ToString(), "Custcmb", 3, "", "", True)
                    Else
                        custRs = oai.GetRecordsetToForm(Filecmb.SelectedValue.ToString(), "Custcmb", 3, "", "", False)
                    End If
                Else
                    If incCloseFile.Checked Then
                        custRs = oai.GetRecordsetToForm(Filecmb.SelectedValue.ToString(), "Custcmb", 4, "", "", True)
                    Else
                        custRs = oai.GetRecordsetToForm(Filecmb.SelectedValue.ToString(), "Custcmb", 4, "", "", False)
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                If custRs.EOF = False Then
                    custRs.MoveFirst()
                    While custRs.EOF = False
                        arrCust.Add(New Global.TorreVia.ArrayRec5(custRs.Fields("name_009").Value.ToString, custRs.Fields("FrmtAccountNo").Value.ToString, custRs.Fields("Account_No").Value.ToString, "", ""))
                        custRs.MoveNext()
                    End While
                    Custcmb.DataSource = arrCust
                    If lblCust.Text = "שם לקוח" Then
                        Custcmb.DisplayMember = "v1"
                    Else
                        Custcmb.DisplayMember = "v2"
                    End If
                    Custcmb.ValueMember = "v3"
                    Custcmb.SelectedIndex = -1
                    Custcmb.SelectedIndex = 0
                End If
            Catch ex As Exception
            End Try

            Try
                tatcmb.DataSource = Nothing
                tatcmb.Items.Clear()
                arrSub = New ArrayList

                If lblSub.Text = "שם תת" Then
                    tatRs = oai.GetRecordsetToForm(tatcmb.Text, "tatcmb", 1, Filecmb.SelectedValue.ToString(), Custcmb.SelectedValue.ToString(), False)
                Else
                    tatRs = oai.GetRecordsetToForm(tatcmb.Text, "tatcmb", 2, Filecmb.SelectedValue.ToString(), Custcmb.SelectedValue.ToString(), False)
                End If
            Catch ex As Exception
            End Try
            Try
                If tatRs.EOF = False Then
                    tatRs.MoveFirst()
                    While tatRs.EOF = False
                        arrSub.Add(New Global.TorreVia.ArrayRec5(tatRs.Fields("Description").Value.ToString, tatRs.Fields("FrmtFileNo").Value.ToString, tatRs.Fields("File_No").Value.ToString, "", ""))
                        tatRs.MoveNext()
                    End While
                    tatcmb.DataSource = arrSub
                    If lblSub.Text = "שם תת" Then
                        tatcmb.DisplayMember = "v1"
                    Else
                        tatcmb.DisplayMember = "v2"
                    End If
                    tatcmb.ValueMember = "v3"
                    tatcmb.SelectedIndex = -1

                End If
            Catch ex As Exception
            End Try
        End If
    End Sub


    ''' <summary>
    ''' On Enter, reloads the sub-files filtered by the typed text and selects the first one. With
    ''' no file or customer chosen, SelectedValue is Nothing and the ToString call raises, which the
    ''' first Catch reports.
    ''' </summary>
    Private Sub tatcmb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tatcmb.KeyDown
        tatRs = New ADODB.Recordset
        If e.KeyValue = Keys.Enter Then
            e.SuppressKeyPress = True
            Try

                tatcmb.DataSource = Nothing
                tatcmb.Items.Clear()
                arrSub = New ArrayList

                If lblSub.Text = "שם תת" Then
                    tatRs = oai.GetRecordsetToForm(tatcmb.Text, "tatcmb", 1, Filecmb.SelectedValue.ToString(), Custcmb.SelectedValue.ToString(), False)
                Else
                    tatRs = oai.GetRecordsetToForm(tatcmb.Text, "tatcmb", 2, Filecmb.SelectedValue.ToString(), Custcmb.SelectedValue.ToString(), False)
                End If

            Catch ex As Exception
                MsgBox(ex.Message + " oai - tatcmb_KeyDown")
            End Try

            Try
                If tatRs.EOF = False Then
                    tatRs.MoveFirst()
                    While tatRs.EOF = False
                        arrSub.Add(New Global.TorreVia.ArrayRec5(tatRs.Fields("Description").Value.ToString, tatRs.Fields("FrmtFileNo").Value.ToString, tatRs.Fields("File_No").Value.ToString, "", ""))
                        tatRs.MoveNext()
                    End While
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
                MsgBox(ex.Message + " tatRs.EOF - tatcmb_KeyDown")
            End Try
        End If
    End Sub

    '---------------------------array grid---------------------------------
    ' Declare the disabled brushes.

    Dim disabledBackBrush As Brush
    ''' <summary>
    ''' These brushes and fonts are created in dataLoad, and only after at least one mail was found.
    ''' </summary>
    Dim disabledTextBrush As Brush

    ' Declare the brushes and fonts for the alerted row.
    Dim alertBackBrush As Brush
    Dim alertFont As Font
    Dim alertTextBrush As Brush
    ' Declare the currentRowFont and currentRowBackBrush.

    Dim currentRowFont As Font
    Dim currentRowBackBrush As Brush


    ''' <summary>
    ''' Builds the nine-column attachment grid: column 0 the select flag, 1 the file name, 2 to 6
    ''' document type, subject, sub-subject, recipient and description, 7 a zero-width subject code
    ''' and 8 a zero-width flag. The column styles are read back by position at the end, so the
    ''' order of the Add calls fixes those indices.
    ''' </summary>
    Private Sub CreateGrid()
        ' i marks the step reached, which the error box reports.
        Dim i, j As Int32
        Dim tablStyle As DataGridTableStyle

        Dim datacol As DataColumn = Nothing
        Dim datagridtxtBoleanColumn As DataGridEnableBoolColumn
        Dim datagridtxtTextBoxColumn As DataGridEnableTextBoxColumn
        Try
            tablStyle = New DataGridTableStyle

            arrColNames = New String() {"בחר", "שם קובץ מצורף", "סוג מסמך", "נושא", "תת נושא", "שם נמען", "תאור", "SubjCode", "z"}
            i = 1
            ' Create a new DataTable.
            attchDataTable = New DataTable("atachments")
            'create SelectAll column
            i = 2
            datagridtxtBoleanColumn = New DataGridEnableBoolColumn(0, Me.AttchDataGrid)
            With datagridtxtBoleanColumn
                .HeaderText = arrColNames(0)
                .MappingName = arrColNames(0)
                .Width = 50
            End With
            AddHandler datagridtxtBoleanColumn.SetCellFormat, AddressOf SetCellFormat
            AddHandler datagridtxtBoleanColumn.CheckCellEnabled, AddressOf Me.SetEnableValues
            AddHandler datagridtxtBoleanColumn.BoolValueChanged, AddressOf Me.SetBoolValues
            tablStyle.GridColumnStyles.Add(datagridtxtBoleanColumn)

            i = 3
            For j = 1 To 7
                datagridtxtTextBoxColumn = New DataGridEnableTextBoxColumn(j, Me.AttchDataGrid)
                With datagridtxtTextBoxColumn
                    .HeaderText = arrColNames(j)
                    .MappingName = arrColNames(j)
                    If j = 6 Then
                        .Width = 220
                    ElseIf j = 7 Then
                        ' Width 0 hides column 7, which holds the subject code written by the
                        ' subject editor and read by the sub-subject editor.
                        .Width = 0
                    Else
                        .Width = 120
                    End If

                End With
                AddHandler datagridtxtTextBoxColumn.SetCellFormat, AddressOf SetCellFormat
                tablStyle.GridColumnStyles.Add(datagridtxtTextBoxColumn)
            Next j
            i = 4
            datagridtxtBoleanColumn = New DataGridEnableBoolColumn(8, Me.AttchDataGrid)
            With datagridtxtBoleanColumn
                .HeaderText = arrColNames(8)
                .MappingName = arrColNames(8)
                .Width = 0
            End With
            AddHandler datagridtxtBoleanColumn.SetCellFormat, AddressOf SetCellFormat
            AddHandler datagridtxtBoleanColumn.CheckCellEnabled, AddressOf Me.SetEnableValues
            AddHandler datagridtxtBoleanColumn.BoolValueChanged, AddressOf Me.SetBoolValues
            tablStyle.GridColumnStyles.Add(datagridtxtBoleanColumn)
            i = 5
            Dim colname As String = arrColNames(0)
            datacol = New DataColumn(colname)
            With datacol
                ' The column types match the row arrays built in dataLoad: Boolean for columns 0
                ' and 8, and String with an empty default for 1 to 7, so cells read back as "True"
                ' or "False" text or as plain strings.
                .DataType = System.Type.GetType("System.Boolean")
                .DefaultValue = False
            End With
            attchDataTable.Columns.Add(datacol)
            For j = 1 To 7
                colname = arrColNames(j)
                datacol = New DataColumn(colname)
                With datacol
                    .DataType = System.Type.GetType("System.String")
                    .DefaultValue = ""
                End With
                attchDataTable.Columns.Add(datacol)

            Next

            datacol = New DataColumn(arrColNames(8))
            With datacol
                .DataType = System.Type.GetType("System.Boolean")
                .DefaultValue = False
            End With
            attchDataTable.Columns.Add(datacol)

            ' The highest column index, so the mouse handler accepts clicks in columns 0 through
            ' 8.
            lastColInGrid = 8
            i = 6
            ' Bind the DataGrid to the DataTable.
            AttchDataGrid.DataSource = attchDataTable
            i = 7
            ' Use the intrinsic Collection.Contains method to determine
            ' if the TableStyles contain MyDataTable's Table Style.
            If Not AttchDataGrid.TableStyles.Contains("atachments") Then
                'Set the MapingName of the Table Style with the DataTable's
                'TableName in the DataGridTableStyle object. For binding data
                'from a DataTable this is a requirment.
                tablStyle.MappingName = attchDataTable.TableName
                AttchDataGrid.TableStyles.Add(tablStyle)
                tablStyle.RowHeadersVisible = False

                tablStyle.PreferredRowHeight = 22
                AttchDataGrid.BackgroundColor = System.Drawing.Color.White
            End If
            i = 8
            ' The styles are fetched by index from TableStyles(0) in the order they were added,
            ' and the WithEvents fields give the mouse handler each column's TextBox to host an
            ' overlay editor.
            datagridBoolColumn0 = CType(AttchDataGrid.TableStyles(0).GridColumnStyles(0), DataGridEnableBoolColumn)
            AddHandler datagridBoolColumn0.BoolValueChanged, AddressOf SetBoolValues
            datagridtextBox1 = CType(AttchDataGrid.TableStyles(0).GridColumnStyles(1), DataGridEnableTextBoxColumn)
            datagridtextBox2 = CType(AttchDataGrid.TableStyles(0).GridColumnStyles(2), DataGridEnableTextBoxColumn)
            datagridtextBox3 = CType(AttchDataGrid.TableStyles(0).GridColumnStyles(3), DataGridEnableTextBoxColumn)
            datagridtextBox4 = CType(AttchDataGrid.TableStyles(0).GridColumnStyles(4), DataGridEnableTextBoxColumn)
            datagridtextBox5 = CType(AttchDataGrid.TableStyles(0).GridColumnStyles(5), DataGridEnableTextBoxColumn)
            datagridtextBox6 = CType(AttchDataGrid.TableStyles(0).GridColumnStyles(6), DataGridEnableTextBoxColumn)
            datagridtextBox7 = CType(AttchDataGrid.TableStyles(0).GridColumnStyles(7), DataGridEnableTextBoxColumn)
            datagridBoolColumn8 = CType(AttchDataGrid.TableStyles(0).GridColumnStyles(8), DataGridEnableBoolColumn)

            AddHandler datagridBoolColumn0.BoolValueChanged, AddressOf SetBoolValues

            i = 9
        Catch ex As Exception
            MsgBox(ex.Message + " CreateGrid errnum = " + CStr(i))
        End Try

    End Sub
    Private WithEvents datagridBoolColumn8 As DataGridEnableBoolColumn
    Private WithEvents datagridBoolColumn0 As DataGridEnableBoolColumn
    Private WithEvents datagridtextBox1 As DataGridEnableTextBoxColumn
    Private WithEvents datagridtextBox2 As DataGridEnableTextBoxColumn
    Private WithEvents datagridtextBox3 As DataGridEnableTextBoxColumn
    Private WithEvents datagridtextBox4 As DataGridEnableTextBoxColumn
    Private WithEvents datagridtextBox5 As DataGridEnableTextBoxColumn
    Private WithEvents datagridtextBox6 As DataGridEnableTextBoxColumn
    Private WithEvents datagridtextBox7 As DataGridEnableTextBoxColumn
    ''' <summary>
    ''' Opens an overlay editor for the clicked cell unless mail-only import is selected. Each
    ''' editor is a new control added inside the column's own TextBox, docked to fill it and brought
    ''' to the front, with its text preset from the cell.
    ''' </summary>
    Private Sub AttchDataGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AttchDataGrid.MouseDown
        Dim i As Int32
        Try
            hitTestGrid = Me.AttchDataGrid.HitTest(e.X, e.Y)
            ' HitTest reports -1 for row and column outside cells. lastColInGrid is the last
            ' column index, 8, and the row limit comes from the attachment count. So clicks
            ' outside real cells, and any click on an empty grid, never open an editor.
            If Not hitTestGrid Is Nothing Then
                'Make sure the editing control is only shown
                ' in the proper column and an existing row.
                If hitTestGrid.Column < 0 Or hitTestGrid.Column > lastColInGrid Or hitTestGrid.Row < 0 Or hitTestGrid.Row > numOfRowInGrid - 1 Then
                    Exit Sub
                End If

                ' Cells can be edited only while attachments are being imported.
                If ImportMailBtn.Checked Then Exit Sub
                'CheckBox
                If hitTestGrid.Column = 0 Then
                    ' Clicks in the select column record the row on datagridBoolColumn0 and
                    ' select that grid row.
                    datagridBoolColumn0.oldRow = 0
                    datagridBoolColumn0.currentRow = hitTestGrid.Row
                    Me.AttchDataGrid.Select(hitTestGrid.Row)
                End If
                'in file column
                If hitTestGrid.Column = 1 Then
                ElseIf hitTestGrid.Column = 2 Then
                    comboControl2 = New ComboBox
                    With comboControl2
                        .Cursor = Cursors.Arrow
                        .DropDownStyle = ComboBoxStyle.DropDown
                        .Dock = DockStyle.Fill
                        ' RsType is shared with DocTypecmb_GotFocus, so the walk ends with
                        ' MoveFirst to leave the cursor at the start for the next reader.
                        If RsType.EOF = False Then
                            RsType.MoveFirst()
                            While RsType.EOF = False
                                .Items.Add(RsType.Fields("Description").Value.ToString)
                                RsType.MoveNext()
                            End While
                            RsType.MoveFirst()
                        End If
                    End With
                    datagridtextBox2.TextBox.Controls.Add(comboControl2)
                    comboControl2.BringToFront()
                    Me.datagridtextBox2.TextBox.BackColor = Color.White
                    ' The editor starts with the cell's text, and its SelectedIndexChanged handler
                    ' writes the chosen text back to the hit row.
                    If Not Me.AttchDataGrid.Item(hitTestGrid.Row, hitTestGrid.Column).ToString = "" Then
                        comboControl2.Text = Me.AttchDataGrid.Item(hitTestGrid.Row, hitTestGrid.Column).ToString
                    Else
                        comboControl2.Text = ""
                    End If
                ElseIf hitTestGrid.Column = 3 Then
                    comboControl3 = New ComboBox
                    loadingSubject = True
                    With comboControl3
                        .Cursor = Cursors.Arrow
                        .DropDownStyle = ComboBoxStyle.DropDown
                        .Dock = DockStyle.Fill
                        If RsSubjNos.EOF = False Then
                            RsSubjNos.MoveFirst()
                            arrSubNos = New ArrayList
                            While RsSubjNos.EOF = False
                                ' v1 is the description shown and v3 the TableCode, which the
                                ' subject handler stores in hidden column 7.
                                arrSubNos.Add(New Global.TorreVia.ArrayRec5(RsSubjNos.Fields("Description").Value.ToString, "", RsSubjNos.Fields("TableCode").Value.ToString, "", ""))
                                RsSubjNos.MoveNext()
                            End While
                            RsSubjNos.MoveFirst()
                            .DataSource = arrSubNos
                            .DisplayMember = "v1"
                            .ValueMember = "v3"
                            ' Mono binds the list only with a binding context of its own.
                            .BindingContext = Me.BindingContext
                        End If
                    End With
                    datagridtextBox3.TextBox.Controls.Add(comboControl3)
                    comboControl3.BringToFront()
                    Me.datagridtextBox3.TextBox.BackColor = Color.White
                    If Not Me.AttchDataGrid.Item(hitTestGrid.Row, hitTestGrid.Column).ToString = "" Then
                        comboControl3.Text = Me.AttchDataGrid.Item(hitTestGrid.Row, hitTestGrid.Column).ToString
                    Else
                        comboControl3.Text = ""
                    End If
                    loadingSubject = False
                ElseIf hitTestGrid.Column = 4 Then
                    comboControl4 = New ComboBox
                    With comboControl4
                        .Cursor = Cursors.Arrow
                        .DropDownStyle = ComboBoxStyle.DropDown
                        .Dock = DockStyle.Fill
                        ' The sub-subject list depends on the row's subject code in column 7, so
                        ' if no subject was picked in this row the combo opens empty and only
                        ' takes typed text.
                        If Not Me.AttchDataGrid.Item(hitTestGrid.Row, 7).ToString = "" Then
                            RsSubSubj = New ADODB.Recordset
                            ' Mode 0 with the subject code as key fetches that subject's
                            ' sub-subjects.
                            RsSubSubj = oai.GetRecordsetToForm("", "TatSbjcmb", 0, Me.AttchDataGrid.Item(hitTestGrid.Row, 7).ToString, "", False)
                            If RsSubSubj.EOF = False Then
                                RsSubSubj.MoveFirst()
                                While RsSubSubj.EOF = False
                                    .Items.Add(RsSubSubj.Fields("SubDescription").Value.ToString)
                                    RsSubSubj.MoveNext()
                                End While
                                RsSubSubj.MoveFirst()
                            End If
                        End If
                    End With
                    datagridtextBox4.TextBox.Controls.Add(comboControl4)
                    comboControl4.BringToFront()
                    Me.datagridtextBox4.TextBox.BackColor = Color.White

                    If Not Me.AttchDataGrid.Item(hitTestGrid.Row, hitTestGrid.Column).ToString = "" Then
                        comboControl4.Text = Me.AttchDataGrid.Item(hitTestGrid.Row, hitTestGrid.Column).ToString
                    Else
                        comboControl4.Text = ""
                    End If
                ElseIf hitTestGrid.Column = 5 Then
                    ' Columns 5 and 6 get plain text boxes, whose TextChanged handlers copy every
                    ' change into the hit row.
                    txtBoxCntrl5 = New TextBox()
                    With txtBoxCntrl5
                        .Dock = DockStyle.Fill
                        .Cursor = Cursors.Arrow
                    End With
                    datagridtextBox5.TextBox.Controls.Add(txtBoxCntrl5)
                    txtBoxCntrl5.BringToFront()
                    Me.datagridtextBox5.TextBox.BackColor = Color.White
                    txtBoxCntrl5.Text = Me.AttchDataGrid.Item(hitTestGrid.Row, 5).ToString
                ElseIf hitTestGrid.Column = 6 Then
                    txtBoxCntrl6 = New TextBox()
                    With txtBoxCntrl6
                        .Dock = DockStyle.Fill
                        .Cursor = Cursors.Arrow
                    End With
                    datagridtextBox6.TextBox.Controls.Add(txtBoxCntrl6)
                    txtBoxCntrl6.BringToFront()
                    Me.datagridtextBox6.TextBox.BackColor = Color.White
                    txtBoxCntrl6.Text = Me.AttchDataGrid.Item(hitTestGrid.Row, 6).ToString

                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message + CStr(i) + "  - combo_KeyDown")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the combo text to the last hit cell, which is in column 4 while this editor is the
    ''' one shown.
    ''' </summary>
    Private Sub comboControl4_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboControl4.SelectedIndexChanged
        Me.AttchDataGrid.Item(hitTestGrid.Row, hitTestGrid.Column) = comboControl4.Text
    End Sub

    ''' <summary>
    ''' Keeps the subject code in column 7 in step with the subject text in column 3, and clears the
    ''' sub-subject in column 4 when the subject changes. For example, choosing a different subject
    ''' stores its TableCode in column 7 and empties column 4, while choosing the same subject again
    ''' leaves both as they are.
    ''' </summary>
    Private Sub comboControl3_SelectedIndexChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboControl3.SelectedIndexChanged
        ' The selection that binding the editor makes is not the user's and leaves the row as it is.
        If loadingSubject Then Exit Sub
        Try
            If comboControl3.SelectedIndex > -1 Then
                ' start value member
                If comboControl3.Text <> Me.AttchDataGrid.Item(hitTestGrid.Row, 3).ToString Then
                    Me.AttchDataGrid.Item(hitTestGrid.Row, 7) = comboControl3.SelectedValue.ToString
                    Me.AttchDataGrid.Item(hitTestGrid.Row, 4) = ""
                End If
            Else
                ' With no list item chosen, the code and the sub-subject are both cleared, so
                ' typed text in column 3 carries no code.
                Me.AttchDataGrid.Item(hitTestGrid.Row, 7) = ""
                Me.AttchDataGrid.Item(hitTestGrid.Row, 4) = ""
            End If
            ' The text is written last, after the comparison above has read the cell's previous
            ' value.
            Me.AttchDataGrid.Item(hitTestGrid.Row, hitTestGrid.Column) = comboControl3.Text
        Catch ex As Exception
            MsgBox(Err.Description + "comboControl3_SelectedIndexChanged1 = valus member")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the chosen document type into column 2 of the last hit row.
    ''' </summary>
    Private Sub comboControl2_SelectedIndexChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboControl2.SelectedIndexChanged
        Me.AttchDataGrid.Item(hitTestGrid.Row, hitTestGrid.Column) = comboControl2.Text
    End Sub

    ''' <summary>
    ''' The three import buttons are kept exclusive by hand, so checking one clears the other two.
    ''' The Enabled test means nothing changes when dataLoad has disabled this button.
    ''' </summary>
    Private Sub ImportAttchBtn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportAttchBtn.CheckedChanged
        If ImportAttchBtn.Enabled = True Then
            If ImportAttchBtn.Checked = True Then
                ImportMailBtn.Checked = False
                ImportBothBtn.Checked = False
                cbSelectAll.Enabled = True
                cbFileName.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mail-only import turns off and clears the attachment options and rewrites the select column
    ''' of the grid.
    ''' </summary>
    Private Sub ImportMailBtn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportMailBtn.CheckedChanged
        Try
            If ImportMailBtn.Checked = True Then
                ImportAttchBtn.Checked = False
                ImportBothBtn.Checked = False
                cbSelectAll.Enabled = False
                cbSelectAll.Checked = False
                cbFileName.Enabled = False
                cbFileName.Checked = False

                Dim rowIndex As Int32
                ' The loop covers rows 0 to numOfRowInGrid - 2, and the last row is written
                ' separately below. Each write also sets datagridBoolColumn0's currentRow and
                ' resets oldRow to 0, the same pair the mouse handler sets for a click in column
                ' 0.
                For rowIndex = 0 To numOfRowInGrid - 1 - 1
                    Me.AttchDataGrid.Item(rowIndex, 0) = False
                    Me.datagridBoolColumn0.currentRow = rowIndex
                    Me.datagridBoolColumn0.oldRow = 0
                Next
                Me.AttchDataGrid.Item(numOfRowInGrid - 1, 0) = True
                Me.datagridBoolColumn0.currentRow = numOfRowInGrid - 1
                Me.datagridBoolColumn0.oldRow = 0
            End If
            Me.AttchDataGrid.Refresh() ' paints now, so the armed last row flips before a Save
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ImportBothBtn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportBothBtn.CheckedChanged
        If ImportBothBtn.Enabled = True Then
            If ImportBothBtn.Checked = True Then
                ImportMailBtn.Checked = False
                ImportAttchBtn.Checked = False
                cbSelectAll.Enabled = True
                cbFileName.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Closing runs frmGlobMail_Closing, which closes oai's connection.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates and saves according to the mail count and the import mode, then restores the
    ''' cursor, reports success and closes the form. Every early exit after a failed check restores
    ''' the cursor first.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' DocData needs oai before any save call.
        DocData.oai = oai
        Dim description, docType, extension As String
        Dim i As Int32, j As Int32
        Dim oldCursor As Cursor = Me.Cursor
        Me.Cursor = Cursors.WaitCursor
        Dim subjName, tatSubjName, senderName, toWhom As String

        If numSelectedMails = 1 Then
            ' The mail item is handed to DocData before any save. The index argument is 0 in the
            ' mail saves and i + 1, matching oMI.Attachments(i + 1), in the attachment saves.
            DocData.mailItemDD = oMI
            If ImportMailBtn.Checked Then


                If SetCheckMustFields(2) = False Then Me.Cursor = oldCursor : Exit Sub
                ' With TatFlag set and a sub-file chosen, tatcmb's value replaces the file's value
                ' as the second argument; otherwise the main file's value is passed.
                If oai.TatFlag Then
                    If tatcmb.SelectedIndex = -1 Then
                        DocData.SaveFileInMish(Custcmb.SelectedValue.ToString(), Filecmb.SelectedValue.ToString(), "msg", DocTypecmb.Text, Subjectcmb.Text, TatSbjcmb.Text, Descrtxt.Text, txttobox.Text, AccountCmb.Text, 0, Date_18msk.CtlText.ToString())
                    Else
                        DocData.SaveFileInMish(Custcmb.SelectedValue.ToString(), tatcmb.SelectedValue.ToString(), "msg", DocTypecmb.Text, Subjectcmb.Text, TatSbjcmb.Text, Descrtxt.Text, txttobox.Text, AccountCmb.Text, 0, Date_18msk.CtlText.ToString())
                    End If
                Else
                    DocData.SaveFileInMish(Custcmb.SelectedValue.ToString(), Filecmb.SelectedValue.ToString(), "msg", DocTypecmb.Text, Subjectcmb.Text, TatSbjcmb.Text, Descrtxt.Text, txttobox.Text, AccountCmb.Text, 0, Date_18msk.CtlText.ToString())
                End If
            Else
                If ImportAttchBtn.Checked Then
                    ' Attachment-only import skips SetCheckMustFields, because CheckMustFieldsGrid
                    ' checks customer, file and employee as well as the required fields of each
                    ' selected row.
                    If CheckMustFieldsGrid() = False Then Me.Cursor = oldCursor : Exit Sub

                    ' The loop runs over all of oMI's attachments, and numOfRowInGrid holds the
                    ' same count, so each i has a grid row.
                    For i = 0 To oMI.Attachments.Count - 1

                        ' Reset per attachment so nothing carries over from the previous row.
                        ' docType ends up holding the document type (column 2), description the
                        ' description (column 6) and toWhom the recipient (column 5). They take
                        ' the same argument positions as DocTypecmb, Descrtxt and txttobox in
                        ' the mail-only call.
                        docType = ""
                        subjName = ""
                        tatSubjName = ""
                        description = ""
                        toWhom = ""
                        ' Only rows whose select cell reads "True" are saved.
                        If AttchDataGrid.Item(i, 0).ToString = "True" Then
                            'find file extension
                            For j = oMI.Attachments(i + 1).FileName.Length - 1 To 0 Step -1
                                ' Scanning back from the last character stops at the last dot. For
                                ' "report.pdf" (length 10) the dot is at j = 6, so Substring(7, 10
                                ' - 1 - 6) gives "pdf"; a name without a dot ends with an empty
                                ' extension, because each pass clears it.
                                extension = ""
                                If oMI.Attachments(i + 1).FileName.Substring(j, 1) = "." Then
                                    extension = oMI.Attachments(i + 1).FileName.Substring(j + 1, oMI.Attachments(i + 1).FileName.Length - 1 - j)
                                    Exit For
                                End If
                            Next
                            ' For each field, a non-empty row cell overrides the value chosen on
                            ' the form.
                            If AttchDataGrid.Item(i, 2).ToString <> "" Then
                                docType = AttchDataGrid.Item(i, 2).ToString()
                            Else
                                docType = DocTypecmb.Text
                            End If
                            If AttchDataGrid.Item(i, 3).ToString <> "" Then
                                subjName = AttchDataGrid.Item(i, 3).ToString
                            Else
                                subjName = Subjectcmb.Text
                            End If

                            If AttchDataGrid.Item(i, 4).ToString <> "" Then
                                tatSubjName = AttchDataGrid.Item(i, 4).ToString
                            Else
                                tatSubjName = TatSbjcmb.Text
                            End If

                            If AttchDataGrid.Item(i, 6).ToString <> "" Then
                                description = AttchDataGrid.Item(i, 6).ToString
                            Else
                                ' Without a row description, cbFileName chooses between the
                                ' attachment's file name and the shared description; for example,
                                ' a row for "a.pdf" with no description is saved with "a.pdf" as
                                ' its description when cbFileName is checked.
                                If cbFileName.Checked Then
                                    description = AttchDataGrid.Item(i, 1).ToString
                                Else
                                    description = Descrtxt.Text
                                End If
                            End If

                            If AttchDataGrid.Item(i, 5).ToString <> "" Then
                                toWhom = AttchDataGrid.Item(i, 5).ToString
                            Else
                                toWhom = txttobox.Text
                            End If
                            If oai.TatFlag Then
                                If tatcmb.SelectedIndex = -1 Then ' => you didn't choose a sub in the combo

                                    DocData.SaveFileInMish(Custcmb.SelectedValue.ToString(), Filecmb.SelectedValue.ToString(), extension, docType, subjName, tatSubjName, description, toWhom, AccountCmb.Text, i + 1, Date_18msk.CtlText.ToString())
                                Else
                                    DocData.SaveFileInMish(Custcmb.SelectedValue.ToString(), tatcmb.SelectedValue.ToString(), extension, docType, subjName, tatSubjName, description, toWhom, AccountCmb.Text, i + 1, Date_18msk.CtlText.ToString())
                                End If
                            Else
                                DocData.SaveFileInMish(Custcmb.SelectedValue.ToString(), Filecmb.SelectedValue.ToString(), extension, docType, subjName, tatSubjName, description, toWhom, AccountCmb.Text, i + 1, Date_18msk.CtlText.ToString())
                            End If
                        End If
                    Next
                Else
                    ' Both-mode import runs both checks before anything is saved, so a failing
                    ' grid check also stops the mail save.
                    If SetCheckMustFields(2) = False Then Me.Cursor = oldCursor : Exit Sub
                    If CheckMustFieldsGrid() = False Then Me.Cursor = oldCursor : Exit Sub

                    If oai.TatFlag Then
                        If tatcmb.SelectedIndex = -1 Then
                            DocData.SaveFileInMish(Custcmb.SelectedValue.ToString(), Filecmb.SelectedValue.ToString(), "msg", DocTypecmb.Text, Subjectcmb.Text, TatSbjcmb.Text, Descrtxt.Text, txttobox.Text, AccountCmb.Text, 0, Date_18msk.CtlText.ToString())
                        Else
                            DocData.SaveFileInMish(Custcmb.SelectedValue.ToString(), tatcmb.SelectedValue.ToString(), "msg", DocTypecmb.Text, Subjectcmb.Text, TatSbjcmb.Text, Descrtxt.Text, txttobox.Text, AccountCmb.Text, 0, Date_18msk.CtlText.ToString())
                        End If
                    Else
                        DocData.SaveFileInMish(Custcmb.SelectedValue.ToString(), Filecmb.SelectedValue.ToString(), "msg", DocTypecmb.Text, Subjectcmb.Text, TatSbjcmb.Text, Descrtxt.Text, txttobox.Text, AccountCmb.Text, 0, Date_18msk.CtlText.ToString())
                    End If


                    ' Same per-row loop as attachment-only import, run after the mail itself was
                    ' saved.
                    For i = 0 To oMI.Attachments.Count - 1
                        docType = ""
                        subjName = ""
                        tatSubjName = ""
                        description = ""
                        toWhom = ""
                        If AttchDataGrid.Item(i, 0).ToString = "True" Then
                            For j = oMI.Attachments(i + 1).FileName.Length - 1 To 0 Step -1
                                extension = ""
                                If oMI.Attachments(i + 1).FileName.Substring(j, 1) = "." Then
                                    extension = oMI.Attachments(i + 1).FileName.Substring(j + 1, oMI.Attachments(i + 1).FileName.Length - 1 - j)

                                    Exit For
                                End If
                            Next
                            If AttchDataGrid.Item(i, 2).ToString <> "" Then
                                docType = AttchDataGrid.Item(i, 2).ToString()
                            Else
                                docType = DocTypecmb.Text
                            End If
                            If AttchDataGrid.Item(i, 3).ToString <> "" Then
                                subjName = AttchDataGrid.Item(i, 3).ToString
                            Else
                                subjName = Subjectcmb.Text
                            End If

                            If AttchDataGrid.Item(i, 4).ToString <> "" Then
                                tatSubjName = AttchDataGrid.Item(i, 4).ToString
                            Else
                                tatSubjName = TatSbjcmb.Text
                            End If

                            If AttchDataGrid.Item(i, 6).ToString <> "" Then
                                description = AttchDataGrid.Item(i, 6).ToString
                            Else
                                If cbFileName.Checked Then
                                    description = AttchDataGrid.Item(i, 1).ToString
                                Else
                                    description = Descrtxt.Text
                                End If
                            End If

                            If AttchDataGrid.Item(i, 5).ToString <> "" Then
                                toWhom = AttchDataGrid.Item(i, 5).ToString
                            Else
                                toWhom = txttobox.Text
                            End If
                            If oai.TatFlag Then
                                If tatcmb.SelectedIndex = -1 Then ' => you didn't choose a sub in the combo

                                    DocData.SaveFileInMish(Custcmb.SelectedValue.ToString(), Filecmb.SelectedValue.ToString(), extension, docType, subjName, tatSubjName, description, toWhom, AccountCmb.Text, i + 1, Date_18msk.CtlText.ToString())
                                Else
                                    DocData.SaveFileInMish(Custcmb.SelectedValue.ToString(), tatcmb.SelectedValue.ToString(), extension, docType, subjName, tatSubjName, description, toWhom, AccountCmb.Text, i + 1, Date_18msk.CtlText.ToString())
                                End If
                            Else

                                DocData.SaveFileInMish(Custcmb.SelectedValue.ToString(), Filecmb.SelectedValue.ToString(), extension, docType, subjName, tatSubjName, description, toWhom, AccountCmb.Text, i + 1, Date_18msk.CtlText.ToString())
                            End If
                        End If
                    Next
                End If

            End If
            ' After saving, the description box takes the original subject, and the mail's subject
            ' gets the "SAVEDMIS - " prefix and is saved in Outlook. A missing subject becomes the
            ' bare prefix, a present but empty one is left unchanged, and errors here are ignored.
            Try
                If oMI.Subject Is Nothing = False Then
                    If IsDBNull(oMI.Subject) = False Then
                        If oMI.Subject.ToString <> "" Then
                            Descrtxt.Text = oMI.Subject.ToString()
                            oMI.Subject = "SAVEDMIS - " + oMI.Subject.ToString()
                        End If
                    Else
                        oMI.Subject = "SAVEDMIS - "
                    End If
                Else
                    oMI.Subject = "SAVEDMIS - "
                End If
                oMI.Save()
            Catch ex As Exception
            End Try

        Else

            ' Mode 5 leaves description and recipient unchecked, because each mail supplies
            ' its own subject and sender below. Like mode 2 it checks customer, file and
            ' employee.
            If SetCheckMustFields(5) = False Then Me.Cursor = oldCursor : Exit Sub

            Try

                'Get collection of selected items
                Dim thisSelection As Outlook.Selection = oai.oApp.ActiveExplorer().Selection
                Dim itemSelected As Object
                ' The explorer selection is walked again, and each mail item is saved with the
                ' shared combo values together with its own subject, sender and received date.
                For Each itemSelected In thisSelection

                    MyItem = New OutlookItem(itemSelected)
                    If MyItem.ObjectClass = Outlook.OlObjectClass.olMail Then


                        oMI = itemSelected
                        DocData.mailItemDD = oMI
                        ' Both values are cleared per mail; the subject falls back to a fixed
                        ' placeholder text and the sender to the employee combo's text when
                        ' missing or empty.
                        description = "" : senderName = ""
                        If oMI.Subject Is Nothing = False Then
                            If IsDBNull(oMI.Subject) = False Then
                                If oMI.Subject.ToString <> "" Then
                                    description = oMI.Subject.ToString()
                                Else
                                    description = "אי-מייל"
                                End If
                            Else
                                description = "אי-מייל"
                            End If
                        Else
                            description = "אי-מייל"
                        End If


                        If oMI.SenderName Is Nothing = False Then
                            If IsDBNull(oMI.SenderName) = False Then
                                If oMI.SenderName.ToString <> "" Then
                                    senderName = oMI.SenderName.ToString()
                                Else
                                    senderName = AccountCmb.Text
                                End If
                            Else
                                senderName = AccountCmb.Text
                            End If
                        Else
                            senderName = AccountCmb.Text
                        End If

                        If oai.TatFlag Then
                            If tatcmb.SelectedIndex = -1 Then
                                ' The date argument comes from each mail's ReceivedTime formatted
                                ' dd/MM/yyyy, not from Date_18msk.
                                DocData.SaveFileInMish(Custcmb.SelectedValue.ToString(), Filecmb.SelectedValue.ToString(), "msg", DocTypecmb.Text, Subjectcmb.Text, TatSbjcmb.Text, description, senderName, AccountCmb.Text, 0, Format(oMI.ReceivedTime.Date, "dd/MM/yyyy").ToString())
                            Else
                                DocData.SaveFileInMish(Custcmb.SelectedValue.ToString(), tatcmb.SelectedValue.ToString(), "msg", DocTypecmb.Text, Subjectcmb.Text, TatSbjcmb.Text, description, senderName, AccountCmb.Text, 0, Format(oMI.ReceivedTime.Date, "dd/MM/yyyy").ToString())
                            End If
                        Else

                            DocData.SaveFileInMish(Custcmb.SelectedValue.ToString(), Filecmb.SelectedValue.ToString(), "msg", DocTypecmb.Text, Subjectcmb.Text, TatSbjcmb.Text, description, senderName, AccountCmb.Text, 0, Format(oMI.ReceivedTime.Date, "dd/MM/yyyy").ToString())
                        End If

                        Try
                            If oMI.Subject Is Nothing = False Then
                                If IsDBNull(oMI.Subject) = False Then
                                    If oMI.Subject.ToString <> "" Then
                                        Descrtxt.Text = oMI.Subject.ToString()
                                        oMI.Subject = "SAVEDMIS - " + oMI.Subject.ToString()
                                    End If
                                Else
                                    oMI.Subject = "SAVEDMIS - "
                                End If
                            Else
                                oMI.Subject = "SAVEDMIS - "
                            End If
                            ' Each saved mail is also flagged complete and saved; an error for one
                            ' mail is shown and the loop moves on to the next.
                            oMI.FlagStatus = Outlook.OlFlagStatus.olFlagComplete
                            oMI.Save()
                        Catch ex As Exception
                            MsgBox(Err.Description)
                        End Try
                    End If
                Next
                thisSelection = Nothing
                MyItem = Nothing
            Catch ex As Exception
                MsgBox(Err.Description)
            End Try
        End If

        Me.Cursor = oldCursor
        Try
            ' The close also runs frmGlobMail_Closing, which closes oai's connection.
            MsgBox("פעולה הסתיימה בהצלחה", , "משפטית")
            Me.Close()
        Catch ex As Exception
            MsgBox("Botton1 - me.close " + Err.Description)
        End Try
    End Sub


    ''' <summary>
    ''' Enable callback for both Boolean columns; it sets every cell it is asked about to enabled.
    ''' </summary>
    Sub SetEnableValues(ByVal sender As Object, ByVal e As DataGridEnableEventArgs)
        e.EnableValue = True
    End Sub

    Sub SetBoolValues(ByVal sender As Object, ByVal e As BoolValueChangedEventArgs)
        Dim boolvalue As Boolean = e.BoolValue
    End Sub

    Private Sub SetCellFormat(ByVal sender As Object, ByVal e As DataGridFormatCellEventArgs)

    End Sub

    ''' <summary>
    ''' Commits the select-column edit on e.Row, repaints the row and reopens the edit. The column
    ''' is found by the name "בחר", which is arrColNames(0).
    ''' </summary>
    Private Sub BoolValueChanged(ByVal sender As Object, ByVal e As BoolValueChangedEventArgs)
        Try

            AttchDataGrid.EndEdit(AttchDataGrid.TableStyles(0).GridColumnStyles("בחר"), e.Row, False)

            RefreshRow(e.Row)
            AttchDataGrid.BeginEdit(AttchDataGrid.TableStyles(0).GridColumnStyles("בחר"), e.Row)

        Catch ex As Exception
            MsgBox(Err.Description + "BoolValueChange")
        End Try
    End Sub

    ''' <summary>
    ''' Invalidates the strip to the right of the row's column 0 cell. For example, if that cell
    ''' spans x 0 to 50, the rectangle starts at x 50 and is as wide as the whole grid, covering
    ''' every later cell of the row.
    ''' </summary>
    Private Sub RefreshRow(ByVal row As Integer)

        ' Invalidate all cells in the alerted row. This call forces
        ' a repaint of the cell.
        Dim r As Rectangle = AttchDataGrid.GetCellBounds(row, 0)
        r = New Rectangle(r.Right, r.Top, AttchDataGrid.Width, r.Height)
        AttchDataGrid.Invalidate(r)

    End Sub

    ''' <summary>
    ''' Fills the type list on first focus only; once items exist the guard stops a refill, and
    ''' MoveFirst leaves RsType ready for the grid editor.
    ''' </summary>
    Private Sub DocTypecmb_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DocTypecmb.GotFocus
        Try
            If RsType.EOF = False And DocTypecmb.Items.Count = 0 Then
                RsType.MoveFirst()
                While RsType.EOF = False
                    DocTypecmb.Items.Add(RsType.Fields("Description").Value.ToString)
                    RsType.MoveNext()
                End While
                RsType.MoveFirst()
            End If

        Catch ex As Exception
            MsgBox(ex.Message + "  - DocTypecmb_GotFocus")
        End Try
    End Sub

    ''' <summary>
    ''' Binds the subjects on first focus; once bound, Items.Count reflects arrSubNos, so later
    ''' focus does not rebind.
    ''' </summary>
    Private Sub Subjectcmb_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Subjectcmb.GotFocus
        Try
            If RsSubjNos.EOF = False And Subjectcmb.Items.Count = 0 Then
                arrSubNos = New ArrayList
                RsSubjNos.MoveFirst()
                While RsSubjNos.EOF = False
                    arrSubNos.Add(New Global.TorreVia.ArrayRec5(RsSubjNos.Fields("Description").Value.ToString, "", RsSubjNos.Fields("TableCode").Value.ToString, "", ""))
                    RsSubjNos.MoveNext()
                End While
                Subjectcmb.DataSource = arrSubNos
                Subjectcmb.DisplayMember = "v1"
                Subjectcmb.ValueMember = "v3"
                RsSubjNos.MoveFirst()
            End If
        Catch ex As Exception
            MsgBox(ex.Message + "  - Subjectcmb")
        End Try
    End Sub

    ''' <summary>
    ''' Any subject change empties the sub-subject combo and reloads it for the new subject's
    ''' TableCode, so a sub-subject of the previous subject cannot remain. With no subject selected,
    ''' SelectedValue is Nothing and the ToString call raises, which the Catch reports.
    ''' </summary>
    Private Sub Subjectcmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Subjectcmb.SelectedIndexChanged
        Try
            TatSbjcmb.DataSource = Nothing
            TatSbjcmb.Items.Clear()
            TatSbjcmb.Text = ""
            RsSubSubj = New ADODB.Recordset
            RsSubSubj = oai.GetRecordsetToForm("", "TatSbjcmb", 0, Subjectcmb.SelectedValue.ToString, "", False)
            If RsSubSubj.EOF = False Then
                RsSubSubj.MoveFirst()
                While RsSubSubj.EOF = False
                    TatSbjcmb.Items.Add(RsSubSubj.Fields("SubDescription").Value.ToString)
                    RsSubSubj.MoveNext()
                End While
                RsSubSubj.MoveFirst()
            End If
        Catch ex As Exception
            MsgBox(ex.Message + "  - Subjectcmb_SelectedIndexChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Validation for the two modes that save attachments. Unlike SetCheckMustFields it stops at
    ''' the first problem through Exit Try. Customer, file and employee are checked first; then, for
    ''' each selected row, a required field passes when either its grid cell or its form control is
    ''' filled, and at least one row must be selected.
    ''' </summary>
    Private Function CheckMustFieldsGrid() As Boolean
        Dim i As Int32
        Dim message As String
        Dim selectOne As Boolean = False
        message = ""
        CheckMustFieldsGrid = True

        Try
            If Custcmb.SelectedIndex = -1 Then
                message = "לא נבחר לקוח"
                CheckMustFieldsGrid = False
                Exit Try
            End If
            If Filecmb.SelectedIndex = -1 Then
                message = "לא נבחר תיק"
                CheckMustFieldsGrid = False
                Exit Try
            End If
            If AccountCmb.SelectedIndex = -1 Then
                message = "לא נבחר עובד"
                CheckMustFieldsGrid = False
                Exit Try
            End If

            ' i starts at the Int32 default 0 and walks rows 0 to numOfRowInGrid - 1.
            While i < numOfRowInGrid
                If AttchDataGrid.Item(i, 0).ToString = "True" Then
                    ' Required fields are recognized by the red label colors that
                    ' SetCheckMustFields(1) set in dataLoad, compared through the colors' ToString
                    ' text.
                    selectOne = True
                    'DocTypecmb
                    If lbltype.ForeColor.ToString = Color.Red.ToString Then
                        If AttchDataGrid.Item(i, 2).ToString = "" Then
                            If DocTypecmb.SelectedIndex = -1 Then
                                message = "לא נבחר סוג מסמך"
                                CheckMustFieldsGrid = False
                                Exit Try

                            End If
                        End If
                    End If
                    'Subjectcmb
                    If lblsubj.ForeColor.ToString = Color.Red.ToString Then
                        If AttchDataGrid.Item(i, 3).ToString = "" Then
                            If Subjectcmb.SelectedIndex = -1 Then
                                message = "לא נבחר נושא מסמך"
                                CheckMustFieldsGrid = False
                                Exit Try

                            End If
                        End If
                    End If
                    'TatSbjcmb
                    If lblsubsubj.ForeColor.ToString = Color.Red.ToString Then
                        If AttchDataGrid.Item(i, 4).ToString = "" Then
                            If TatSbjcmb.SelectedIndex = -1 Then
                                message = "לא נבחר תת נושא"
                                CheckMustFieldsGrid = False
                                Exit Try

                            End If
                        End If
                    End If
                    'descr
                    If lbldescr.ForeColor.ToString = Color.Red.ToString Then
                        If AttchDataGrid.Item(i, 6).ToString = "" Then
                            If Descrtxt.Text = "" Then
                                message = "לא נבחר תאור"
                                CheckMustFieldsGrid = False
                                Exit Try

                            End If
                        End If
                    End If
                    'recipient
                    If lblto.ForeColor.ToString = Color.Red.ToString Then
                        If AttchDataGrid.Item(i, 5).ToString = "" Then
                            If txttobox.Text = "" Then
                                message = "לא נבחר נמען/שולח"
                                CheckMustFieldsGrid = False
                                Exit Try

                            End If
                        End If
                    End If
                End If

                i = i + 1
            End While
            ' With every row unselected, or with no rows, the method fails with the no-file
            ' message.
            If selectOne = False Then
                message = "לא נבחר קובץ ליבוא"
                CheckMustFieldsGrid = False
                Exit Try
            End If
        Catch ex As Exception
            MsgBox(ex.Message + " oai - frmGlobMail_dataLoad - MastColors")
        End Try

        If message <> "" Then
            MsgBox(message, MsgBoxStyle.Critical, "Contoso Software")
        End If

    End Function

    ''' <summary>
    ''' Copies the recipient text into column 5 of the last hit row on every change, including the
    ''' change made when the editor is preset on creation.
    ''' </summary>
    Private Sub txtBoxCntrl5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBoxCntrl5.TextChanged
        Me.AttchDataGrid.Item(hitTestGrid.Row, 5) = txtBoxCntrl5.Text

    End Sub

    ''' <summary>
    ''' Copies the description text into column 6 of the last hit row on every change.
    ''' </summary>
    Private Sub txtBoxCntrl6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBoxCntrl6.TextChanged
        Me.AttchDataGrid.Item(hitTestGrid.Row, 6) = txtBoxCntrl6.Text
    End Sub

    ''' <summary>
    ''' Rewrites the select column: in the loop, rows 0 to numOfRowInGrid - 2 take the box's checked
    ''' state, and the last row is written separately after it. Any exception is discarded by the
    ''' empty Catch.
    ''' </summary>
    Private Sub cbSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSelectAll.CheckedChanged
        Try


            Dim rowIndex As Int32
            If cbSelectAll.Checked Then

                For rowIndex = 0 To numOfRowInGrid - 1 - 1
                    Me.AttchDataGrid.Item(rowIndex, 0) = True
                    Me.datagridBoolColumn0.currentRow = rowIndex
                    Me.datagridBoolColumn0.oldRow = 0
                Next
                Me.AttchDataGrid.Item(numOfRowInGrid - 1, 0) = False
                Me.datagridBoolColumn0.currentRow = numOfRowInGrid - 1
                Me.datagridBoolColumn0.oldRow = 0
            Else
                For rowIndex = 0 To numOfRowInGrid - 1 - 1
                    Me.AttchDataGrid.Item(rowIndex, 0) = False
                    Me.datagridBoolColumn0.currentRow = rowIndex
                    Me.datagridBoolColumn0.oldRow = 0
                Next
                Me.AttchDataGrid.Item(numOfRowInGrid - 1, 0) = True
                Me.datagridBoolColumn0.currentRow = numOfRowInGrid - 1
                Me.datagridBoolColumn0.oldRow = 0
            End If
            Me.AttchDataGrid.Refresh() ' paints now, so the armed last row flips before a Save
        Catch ex As Exception
        End Try


    End Sub



    ''' <summary>
    ''' Clears the customer, file and sub-file lists and the search box and leaves reverse search,
    ''' so the next Enter starts a fresh forward search. The type, subject and employee choices are
    ''' kept.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Custcmb.DataSource = Nothing
        Custcmb.Items.Clear()
        Filecmb.DataSource = Nothing
        Filecmb.Items.Clear()
        FileBimshTB.Text = ""
        tatcmb.DataSource = Nothing
        tatcmb.Items.Clear()
        searchPos.Checked = False

    End Sub

    ''' <summary>
    ''' On Enter, starts a reverse search: finds files by the typed text in the field that Label1
    ''' names, then selecting the first file makes Filecmb_SelectedIndexChanged load that file's
    ''' customer.
    ''' </summary>
    Private Sub FileBimshTB_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FileBimshTB.KeyDown
        fileRs = New ADODB.Recordset


        If e.KeyValue = Keys.Enter Then
            ' searchPos is set first, so the selection changes below take the reverse-search
            ' branches.
            searchPos.Checked = True
            Try
                Custcmb.DataSource = Nothing
                Custcmb.Items.Clear()

                Filecmb.DataSource = Nothing
                Filecmb.Items.Clear()
                arrCust = New ArrayList
                arrFile = New ArrayList
                ' Label1's text selects the pair of query modes: 3/4, 5/6 or 7/8. lblFile's
                ' text picks one mode from each pair.
                If Label1.Text = "תיק אזרחי" Then
                    If lblFile.Text = "שם תיק" Then

                        If incCloseFile.Checked Then
                            fileRs = oai.GetRecordsetToForm(FileBimshTB.Text, "Filecmb", 3, "", "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(FileBimshTB.Text, "Filecmb", 3, "", "", False)
                        End If

                    Else


                        If incCloseFile.Checked Then
                            fileRs = oai.GetRecordsetToForm(FileBimshTB.Text, "Filecmb", 4, "", "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(FileBimshTB.Text, "Filecmb", 4, "", "", False)
                        End If
                    End If
                ElseIf Label1.Text = "מס פוליסה" Then
                    If lblFile.Text = "שם תיק" Then
                        If incCloseFile.Checked Then
                            fileRs = oai.GetRecordsetToForm(FileBimshTB.Text, "Filecmb", 5, "", "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(FileBimshTB.Text, "Filecmb", 5, "", "", False)
                        End If
                    Else
                        If incCloseFile.Checked Then
                            fileRs = oai.GetRecordsetToForm(FileBimshTB.Text, "Filecmb", 6, "", "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(FileBimshTB.Text, "Filecmb", 6, "", "", False)
                        End If
                    End If
                ElseIf Label1.Text = "מס תביעה" Then
                    If lblFile.Text = "שם תיק" Then
                        If incCloseFile.Checked Then
                            fileRs = oai.GetRecordsetToForm(FileBimshTB.Text, "Filecmb", 7, "", "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(FileBimshTB.Text, "Filecmb", 7, "", "", False)
                        End If
                    Else
                        If incCloseFile.Checked Then
                            fileRs = oai.GetRecordsetToForm(FileBimshTB.Text, "Filecmb", 8, "", "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(FileBimshTB.Text, "Filecmb", 8, "", "", False)
                        End If
                    End If
                End If
            Catch ex As Exception
                MsgBox("FileBimshTB_KeyDown - 1 - " & ex.Message)
            End Try
            Try
                If fileRs.EOF = False Then
                    fileRs.MoveFirst()
                    While fileRs.EOF = False
                        arrFile.Add(New Global.TorreVia.ArrayRec5(fileRs.Fields("Description").Value.ToString, fileRs.Fields("FrmtFileNo").Value.ToString, fileRs.Fields("File_No").Value.ToString, "", ""))
                        fileRs.MoveNext()
                    End While
                    Filecmb.DataSource = arrFile
                    If lblFile.Text = "שם תיק" Then
                        Filecmb.DisplayMember = "v1"
                    Else
                        Filecmb.DisplayMember = "v2"
                    End If
                    Filecmb.ValueMember = "v3"
                    Filecmb.SelectedIndex = -1
                    Filecmb.SelectedIndex = 0
                End If
            Catch ex As Exception
                MsgBox(ex.Message + " custRs.EOF - Custcmb_KeyDown")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' lblCust's text is the state Custcmb_KeyDown and the customer loads read to choose mode 1 or
    ''' 2 and DisplayMember v1 or v2.
    ''' </summary>
    Private Sub lblCust_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCust.Click
        If lblCust.Text = "שם לקוח" Then
            lblCust.Text = "מס לקוח"
        Else
            lblCust.Text = "שם לקוח"
        End If
    End Sub
    ''' <summary>
    ''' lblFile's text picks the query mode and DisplayMember in every file load, including the
    ''' FileBimshTB search.
    ''' </summary>
    Private Sub lblFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFile.Click
        If lblFile.Text = "שם תיק" Then
            lblFile.Text = "מס תיק"
        Else
            lblFile.Text = "שם תיק"
        End If
    End Sub
    ''' <summary>
    ''' Cycles through the three search fields in order; any other text is left as it is.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        If Label1.Text = "תיק אזרחי" Then
            Label1.Text = "מס פוליסה"
        ElseIf Label1.Text = "מס פוליסה" Then
            Label1.Text = "מס תביעה"
        ElseIf Label1.Text = "מס תביעה" Then
            Label1.Text = "תיק אזרחי"
        End If
    End Sub
    ''' <summary>
    ''' Runs on every close, including the one in Load when no mail is selected.
    ''' </summary>
    Private Sub frmGlobMail_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        oai.closeConnection()
    End Sub
    Private Sub tatcmb_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tatcmb.SelectedIndexChanged

    End Sub
End Class
