''' <summary>
''' Lets a user file the mail item held by oaiIW, its attachments, or both, under a customer, a file
''' and optionally a sub-file, with document type, subject, sub-subject, description, to-whom,
''' employee and date, by calling DocData.SaveFileInMish once per item. On load it fills defaults
''' from the mail and opens lookup recordsets through oai.GetRecordsetToForm. After that, the
''' customer, file and sub-file combos are refilled by new queries on Enter or on a selection
''' change, and searchPos decides whether a customer leads to its files or a chosen file leads back
''' to its customers. Attachments are rows of a DataTable shown in AttchDataGrid; clicking a cell
''' lays a fresh combo or text box over that column's editor, and the editor's change handler writes
''' back to the row and column kept in hitTestGrid. Mandatory-field flags from oai.dcfn first turn
''' labels red, and the save checks later read those colours, so the marking call must run before
''' any save.
''' </summary>
Public Class frmMishMail
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


    ''' <summary>
    ''' Cell hit by the latest MouseDown on the grid. It is stored before the bounds checks, and the
    ''' change handlers of every overlay editor write to its Row and Column, so each edit lands in
    ''' the cell clicked last.
    ''' </summary>
    Private hitTestGrid As DataGrid.HitTestInfo
    ''' <summary>
    ''' Names of the nine grid columns, used at once as header text, column-style MappingName and
    ''' DataTable column name. Elsewhere columns are addressed by index: 0 select, 1 attachment file
    ''' name, 2 document type, 3 subject, 4 sub-subject, 5 to-whom, 6 description, 7 subject code, 8
    ''' hidden flag.
    ''' </summary>
    Private arrColNames() As String
    ''' <summary>
    ''' Scratch array holding one DataTable row in column order, rebuilt for each attachment in
    ''' dataLoad and handed to LoadDataRow.
    ''' </summary>
    Private arrRowValues() As Object
    ''' <summary>
    ''' Highest column index that MouseDown accepts; CreateGrid sets it to 8, the last of the nine
    ''' columns.
    ''' </summary>
    Private lastColInGrid As Integer
    ''' <summary>
    ''' Number of attachment rows loaded into the grid. MouseDown rejects rows at or past it,
    ''' CheckMustFieldsGrid scans up to it, and a value of zero makes dataLoad disable the
    ''' attachment import choices.
    ''' </summary>
    Private numOfRowInGrid As Integer

    ' Create brushes and other objects used to draw.
    Private disabledBackBrush As Brush
    Private disabledTextBrush As Brush
    Private alertBackBrush As Brush
    Private alertFont As Font
    Private alertTextBrush As Brush
    Private currentRowFont As Font
    Private currentRowBackBrush As Brush

    Public Rs As ADODB.Recordset = New ADODB.RecordsetClass
    ''' <summary>
    ''' Document types, opened in the Load handler and kept open while the form lives. DocTypecmb
    ''' and the column 2 editor both walk it and rewind it with MoveFirst, so each reader finds it
    ''' at the first record.
    ''' </summary>
    Private RsType As ADODB.Recordset = New ADODB.RecordsetClass
    Private RsSubj As ADODB.Recordset = New ADODB.RecordsetClass
    ''' <summary>
    ''' Subjects with Description and TableCode, opened at load and reused by Subjectcmb and the
    ''' column 3 editor. Each of them builds its own new ArrayList from it.
    ''' </summary>
    Private RsSubjNos As ADODB.Recordset = New ADODB.RecordsetClass
    ''' <summary>
    ''' Sub-subjects of a single subject, replaced by a new query whenever a subject is chosen in
    ''' Subjectcmb or the column 4 editor opens.
    ''' </summary>
    Private RsSubSubj As ADODB.Recordset = New ADODB.RecordsetClass

    ''' <summary>
    ''' Result sets for the customer, file, sub-file and employee lists. Each is replaced by a fresh
    ''' query before the combo that shows it is refilled.
    ''' </summary>
    Private custRs As ADODB.Recordset = New ADODB.RecordsetClass
    Private fileRs As ADODB.Recordset = New ADODB.RecordsetClass
    Private tatRs As ADODB.Recordset = New ADODB.RecordsetClass
    Private accountRs As ADODB.Recordset = New ADODB.RecordsetClass
    ''' <summary>
    ''' Must be assigned before the form is shown, since the Load handler reads its SystemName,
    ''' TatFlag, BMCustNo and BMFileNo, and every list query goes through its GetRecordsetToForm.
    ''' </summary>
    Public oai As OutAddIn
    ''' <summary>
    ''' Must also be assigned before Load. Its thisMail supplies the attachments, subject, sender
    ''' name and received time, and after filing it gets a new subject and is saved.
    ''' </summary>
    Public oaiIW As InspectorWrapper
    ''' <summary>
    ''' Does the filing itself. Button1 hands it oai and the mail item, then calls SaveFileInMish
    ''' once per item saved.
    ''' </summary>
    Public DocData As New MishDocData
    ''' <summary>
    ''' Data sources of the customer, file, sub-file, subject and employee combos. A new ArrayList
    ''' is made before each refill instead of clearing the old one, so a combo still bound to the
    ''' old list is not changed under it.
    ''' </summary>
    Private arrCust As New ArrayList
    Private arrFile As New ArrayList
    Private arrSub As New ArrayList
    Private arrSubNos As New ArrayList
    Private arrAccount As New ArrayList

    Private TypeDoc() As String
    Private SubjDoc() As String
    Private mustFieldsMarked As Boolean

    ''' <summary>
    ''' InitializeComponent has to run first because CreateGrid uses AttchDataGrid and binds its
    ''' table. By the time the Load handler calls dataLoad, the grid's columns and table style
    ''' already exist.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Win Form Designer.
        InitializeComponent()
        CreateGrid()
        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    ''' <summary>
    ''' Backing table of AttchDataGrid, named "atachments" in CreateGrid. The table style's
    ''' MappingName and the Contains test there both depend on that name.
    ''' </summary>
    Private WithEvents dataTable As System.Data.DataTable
    Private WithEvents dtp As New DateTimePicker
    Private WithEvents txtbx As New TextBox
    ''' <summary>
    ''' Typed references to the nine column styles, taken from the grid's installed table style at
    ''' the end of CreateGrid. MouseDown parents its overlay editors on the text columns' TextBox
    ''' controls, and the select handlers set currentRow and oldRow on column 0.
    ''' </summary>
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
    ''' Overlay editors for document type, subject and sub-subject. MouseDown assigns a new ComboBox
    ''' on each click. Because the fields are WithEvents, the Handles clauses move to the newest
    ''' control, so only the latest combo writes back to the grid.
    ''' </summary>
    Private WithEvents comboControl2 As System.Windows.Forms.ComboBox
    Private WithEvents comboControl3 As System.Windows.Forms.ComboBox
    Private WithEvents comboControl4 As System.Windows.Forms.ComboBox
    ' True while the subject editor is bound and given its cell's text.
    Private loadingSubject As Boolean

    Private WithEvents txtBoxCntrl1 As New TextBox
    ''' <summary>
    ''' Text boxes laid over the to-whom and description columns. Like the combos, they are
    ''' recreated on each click, and the WithEvents binding follows the newest one.
    ''' </summary>
    Private WithEvents txtBoxCntrl5 As New TextBox
    Private WithEvents txtBoxCntrl6 As New TextBox

    ''' <summary>
    ''' The captions set here hold state as well as text. The search handlers compare the lblCust,
    ''' lblFile and lblSub text to choose query mode 1 or 2 and to show v1 or v2, so BMCustNo and
    ''' BMFileNo choose the starting search style.
    ''' </summary>
    Private Sub frmMishMail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Me.Text & " -  מע' " & oai.SystemName
        ' Sub-file controls appear only when TatFlag is on. When a sub-file is chosen, the save
        ' then uses its value in place of the file's.
        If oai.TatFlag = True Then
            Me.lblSub.Visible = True
            Me.tatcmb.Visible = True
            Me.tatcmb.DropDownWidth = 700
        End If
        If oai.BMCustNo = True Then
            Me.lblCust.Text = "מס לקוח"
        Else
            Me.lblCust.Text = "שם לקוח"
        End If
        If oai.BMFileNo = True Then
            Me.lblFile.Text = "מס תיק"
            Me.lblSub.Text = "מס תת"
        Else
            Me.lblFile.Text = "שם תיק"
            Me.lblSub.Text = "שם תת"
        End If
        ' Mail-only import is the starting choice, and it is checked before dataLoad has filled
        ' the grid.
        Me.ImportMailBtn.Checked = True
        dataLoad()
        Try
            ' The type and subject lookups are read after dataLoad and kept open for the editors
            ' and combos. If the query throws, the initial unopened recordsets stay in place and
            ' the error is only shown in a message box.
            RsType = oai.GetRecordsetToForm("", "DocTypecmb", 0, "", "", False)
            RsSubjNos = oai.GetRecordsetToForm("", "Subjectcmb", 0, "", "", False)
        Catch exp As Exception
            MsgBox(exp.Message & " MishMailLoad - MailItem.Attachments.getTypeSubjRs")
        End Try

    End Sub

    ''' <summary>
    ''' Fills the form from the mail item: one grid row per attachment, the description from the
    ''' subject, the to-whom box from the sender name, the date from the received time, the
    ''' mandatory-field colours, and the employee list with the current account preselected. Each
    ''' part has its own Try, so a failure in one part leaves the others loaded.
    ''' </summary>
    Private Sub dataLoad()
        Dim i, j, numOfCol, rowIndex, icharStartMnt As Integer
        Dim dblValue, dblCurrentvalue As Double
        Dim maxDate As New Date(3000, 1, 1)
        Dim lastDate As New Date
        lastDate = maxDate

        Try
            disabledBackBrush = New SolidBrush(System.Drawing.SystemColors.InactiveCaptionText)
            disabledTextBrush = New SolidBrush(System.Drawing.SystemColors.GrayText)
            alertBackBrush = New SolidBrush(System.Drawing.SystemColors.HotTrack)
            alertFont = New Font(AttchDataGrid.Font.Name, AttchDataGrid.Font.Size, FontStyle.Bold)
            alertTextBrush = New SolidBrush(System.Drawing.Color.White)
            currentRowFont = New Font(AttchDataGrid.Font.Name, AttchDataGrid.Font.Size, FontStyle.Bold)
            currentRowBackBrush = New SolidBrush(System.Drawing.Color.FromArgb(255, 200, 200))

            Try
                Dim first As Boolean = True
                numOfRowInGrid = 0
                If oaiIW.thisMail.Attachments.Count > 0 Then
                    ' Mono's DataGrid fails on the first row added to an empty read-only grid, so
                    ' the rows are loaded while the grid is unbound.
                    AttchDataGrid.DataSource = Nothing
                    ' Attachments are 1-based, so grid row i shows Attachments.Item(i + 1). With
                    ' three attachments, rows 0 to 2 hold items 1 to 3 and numOfRowInGrid ends at
                    ' 3. Button1 relies on the same offset when it passes ind + 1.
                    For i = 0 To (oaiIW.thisMail.Attachments.Count - 1)
                        If first = True Then
                            arrRowValues = New Object() {False, oaiIW.thisMail.Attachments.Item(i + 1).FileName, "", "", "", "", "", "", True}
                            first = False
                        Else
                            arrRowValues = New Object() {False, oaiIW.thisMail.Attachments.Item(i + 1).FileName, "", "", "", "", "", "", False}
                            first = True
                        End If
                        ' LoadDataRow with True accepts the row at once, so the loaded rows carry
                        ' no pending changes.
                        dataTable.LoadDataRow(arrRowValues, True)
                        numOfRowInGrid = i + 1
                    Next i
                    AttchDataGrid.DataSource = dataTable
                End If
                ' With no attachments, the attachment and both-import choices stay disabled, which
                ' keeps the form in mail-only mode. Their CheckedChanged handlers also ignore
                ' changes while disabled.
                If numOfRowInGrid = 0 Then 'mean that there is no attachement
                    ImportAttchBtn.Enabled = False
                    ImportBothBtn.Enabled = False
                    cbSelectAll.Enabled = False
                    cbSelectAll.Checked = False
                End If
            Catch exp As Exception
                MsgBox(exp.Message & " MishMailLoad - MailItem.Attachments.LoadDataTable")
            End Try

            Try
                ' The subject and sender name become the defaults for the description and to-whom
                ' boxes, which the save uses for the mail and for any attachment cell left empty.
                ' Each check stops before calling ToString on a missing value, and any other
                ' failure is ignored so the box keeps its current text.
                If Not oaiIW.thisMail.Subject Is Nothing Then
                    If Not IsDBNull(oaiIW.thisMail.Subject) Then
                        If oaiIW.thisMail.Subject.ToString <> "" Then
                            Descrtxt.Text = oaiIW.thisMail.Subject.ToString
                        End If
                    End If
                End If
            Catch
            End Try
            Try
                If Not oaiIW.thisMail.SenderName Is Nothing Then
                    If Not IsDBNull(oaiIW.thisMail.SenderName) Then
                        If oaiIW.thisMail.SenderName.ToString <> "" Then
                            txttobox.Text = oaiIW.thisMail.SenderName.ToString
                        End If
                    End If
                End If
            Catch
            End Try


        Catch sqlExp As SqlClient.SqlException
            MsgBox(sqlExp.Message.ToString)
        End Try

        Try
            ' A received time with empty text, or one not before maxDate, counts as absent, and
            ' today's date is used instead. Either way only the date is written, in dd/MM/yyyy
            ' form, and the save later passes that text on unchanged.
            If (oaiIW.thisMail.ReceivedTime.ToString <> "") And (oaiIW.thisMail.ReceivedTime < maxDate) Then
                Me.Date_18msk.CtlText = Format(oaiIW.thisMail.ReceivedTime.Date, "dd/MM/yyyy").ToString()
            Else
                Me.Date_18msk.CtlText = Format(Now, "dd/MM/yyyy").ToString()
            End If
        Catch exp As Exception
            MsgBox(exp.Message & " oai.m_olMailItem.ReceivedTime.ToString - frmMishMail_DataLoad")
        End Try
        ' Mode 1 only colours the labels of mandatory fields red. CheckMustFieldsGrid later reads
        ' those colours, so this call must come before any save.
        mustFieldsMarked = SetCheckMustFields(1)
        Dim index As Integer
        Try
            AccountCmb.DataSource = Nothing
            Me.AccountCmb.Items.Clear()
            arrAccount = New ArrayList
            ' All employees are listed with mode 1. The combo shows v1 and returns v3, but the
            ' save passes AccountCmb.Text, the shown text, rather than the value.
            accountRs = oai.GetRecordsetToForm("", "AccountCmb", 1, "", "", False)
        Catch exp As Exception
            MsgBox(exp.Message & " oai - frmMishMail_dataLoad - AccountCmb")
        End Try
        Try
            If accountRs.EOF = False Then
                accountRs.MoveFirst()
                While accountRs.EOF = False
                    arrAccount.Add(New ArrayRec5(accountRs.Fields("Name_009").Value.ToString(), "", accountRs.Fields("Account_No").Value.ToString(), "", ""))
                    ' rowIndex counts records as they are read, so index ends at the position of
                    ' the record whose Account_No equals oai.currAccountNo. If the third record
                    ' matches, index is 2 and that employee is preselected. With no match, index
                    ' stays 0 and the first employee is selected; with several matches, the last
                    ' one wins.
                    If accountRs.Fields("Account_No").Value.ToString() = oai.currAccountNo Then
                        index = rowIndex
                    End If
                    rowIndex = rowIndex + 1
                    accountRs.MoveNext()
                End While
                Me.AccountCmb.DataSource = arrAccount
                Me.AccountCmb.DisplayMember = "v1"
                Me.AccountCmb.ValueMember = "v3"
                Me.AccountCmb.SelectedIndex = index
            End If
            ' The recordset can be closed once copied, because the combo is bound to arrAccount
            ' and not to the recordset.
            accountRs.Close()
            accountRs = Nothing
        Catch exp As Exception
            MsgBox(exp.Message & " accountRs.EOF - frmMishMail_Load")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the five Must flags from oai.dcfn. In mode 1 it colours the matching labels red; in
    ''' mode 2 it checks that each flagged control has a value and that a customer, file and
    ''' employee are selected. Each failing check overwrites msg, so only the last failure is shown:
    ''' with no customer and no employee chosen, the message names the employee. Mode 1 never sets
    ''' returnVal to False, and an exception ends the checks early and returns whatever was found up
    ''' to then.
    ''' </summary>
    Private Function SetCheckMustFields(ByVal OperationType As Integer) As Boolean 'OperationType=1 for colors, 2 for checks
        Dim msg As String = ""
        Dim returnVal As Boolean = True
        Try
            If Not IsDBNull(oai.dcfn.Fields("MustDocType")) Then
                If oai.dcfn.Fields("MustDocType").Value.ToString <> "" Then
                    ' CBool on the text accepts forms such as "True", "False", "1" or "0". Text it
                    ' cannot convert throws, which jumps to the Catch and skips all the remaining
                    ' flags.
                    If CBool(oai.dcfn.Fields("MustDocType").Value.ToString) Then
                        If OperationType = 1 Then
                            Me.lbltype.ForeColor = Color.Red
                        Else
                            If Me.DocTypecmb.SelectedIndex = -1 Then
                                msg = "לא נבחר סוג מסמך"
                                returnVal = False
                            End If
                        End If
                    End If
                End If
            End If

            If Not IsDBNull(oai.dcfn.Fields("MustSubject")) Then
                If oai.dcfn.Fields("MustSubject").Value.ToString <> "" Then
                    If CBool(oai.dcfn.Fields("MustSubject").Value.ToString) Then
                        If OperationType = 1 Then
                            Me.lblsubj.ForeColor = Color.Red
                        Else
                            If Me.Subjectcmb.SelectedIndex = -1 Then
                                msg = "לא נבחר נושא מסמך"
                                returnVal = False
                            End If
                        End If
                    End If
                End If
            End If

            If Not IsDBNull(oai.dcfn.Fields("MustSubsubject")) Then
                If oai.dcfn.Fields("MustSubsubject").Value.ToString <> "" Then
                    If CBool(oai.dcfn.Fields("MustSubsubject").Value.ToString) Then
                        If OperationType = 1 Then
                            Me.lblsubsubj.ForeColor = Color.Red
                        Else
                            If Me.TatSbjcmb.SelectedIndex = -1 Then
                                msg = "לא נבחר תתנושא"
                                returnVal = False
                            End If
                        End If
                    End If
                End If
            End If

            If Not IsDBNull(oai.dcfn.Fields("MustDescription")) Then
                If oai.dcfn.Fields("MustDescription").Value.ToString <> "" Then
                    If CBool(oai.dcfn.Fields("MustDescription").Value.ToString) Then
                        If OperationType = 1 Then
                            Me.lbldescr.ForeColor = Color.Red
                        Else
                            If Me.Descrtxt.Text = "" Then
                                msg = "לא נבחר תאור"
                                returnVal = False
                            End If
                        End If
                    End If
                End If
            End If

            If Not IsDBNull(oai.dcfn.Fields("MustOfficeName")) Then
                If oai.dcfn.Fields("MustOfficeName").Value.ToString <> "" Then
                    If CBool(oai.dcfn.Fields("MustOfficeName").Value.ToString) Then
                        If OperationType = 1 Then
                            Me.lblto.ForeColor = Color.Red
                        Else
                            If Me.txttobox.Text = "" Then
                                msg = "לא נבחר נמען/שולח"
                                returnVal = False
                            End If
                        End If
                    End If
                End If
            End If

            ' Customer, file and employee are required in mode 2 whatever the flags say. They are
            ' checked last, so their message replaces any earlier flag message.
            If OperationType = 2 Then
                If Me.Custcmb.SelectedIndex = -1 Then
                    msg = "לא נבחר לקוח"
                    returnVal = False
                End If
                If Me.Filecmb.SelectedIndex = -1 Then
                    msg = "לא נבחר תיק"
                    returnVal = False
                End If
                If Me.AccountCmb.SelectedIndex = -1 Then
                    msg = "לא נבחר עובד"
                    returnVal = False
                End If
            End If
        Catch exp As Exception
            MsgBox(exp.Message & " oai - frmMishMail_dataLoad - MastColors")
        End Try
        If msg <> "" Then
            MsgBox(msg, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Critical, "מערכות אופק")
        End If
        Return returnVal
    End Function

    ''' <summary>
    ''' Switching the caption changes nothing already loaded. The next sub-file query uses mode 1 or
    ''' 2, and shows v1 or v2, according to the new text.
    ''' </summary>
    Private Sub lblSub_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSub.DoubleClick
        If Me.lblSub.Text = "שם תת" Then
            Me.lblSub.Text = "מס תת"
        Else
            Me.lblSub.Text = "שם תת"
        End If
    End Sub

    ''' <summary>
    ''' On Enter, focus moves on to the file combo if a customer is already selected. Otherwise
    ''' customers are searched by the typed text, closed files included when incCloseFile is
    ''' checked, and the first match is selected.
    ''' </summary>
    Private Sub Custcmb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Custcmb.KeyDown
        custRs = New ADODB.RecordsetClass
        If e.KeyValue = Keys.Enter Then
            e.SuppressKeyPress = True
            ' Typing a customer goes back to customer-first searching, so later file selections no
            ' longer reload the customer list.
            If Me.searchPos.Checked = True Then Me.searchPos.Checked = False
            If Me.Custcmb.SelectedIndex > -1 Then
                Me.Filecmb.Focus()
                Exit Sub
            End If
            Try
                Me.Custcmb.DataSource = Nothing
                Me.Custcmb.Items.Clear()
                Me.arrCust = New ArrayList
                ' The same caption picks mode 1 or 2 here and v1 or v2 below, so the search and
                ' the shown text always agree. incCloseFile changes only the last argument.
                If Me.lblCust.Text = "שם לקוח" Then
                    If Me.incCloseFile.Checked = True Then
                        custRs = oai.GetRecordsetToForm(Me.Custcmb.Text, "Custcmb", 1, "", "", True)
                    Else
                        custRs = oai.GetRecordsetToForm(Me.Custcmb.Text, "Custcmb", 1, "", "", False)
                    End If
                Else
                    If Me.incCloseFile.Checked = True Then
                        custRs = oai.GetRecordsetToForm(Me.Custcmb.Text, "Custcmb", 2, "", "", True)
                    Else
                        custRs = oai.GetRecordsetToForm(Me.Custcmb.Text, "Custcmb", 2, "", "", False)
                    End If
                End If
            Catch exp As Exception
                MsgBox(exp.Message & " -  oai - Custcmb_KeyDown")
            End Try
            Try
                If custRs.EOF = False Then
                    custRs.MoveFirst()
                    While custRs.EOF = False
                        ' Each record becomes an ArrayRec5 built from name_009, FrmtAccountNo and
                        ' Account_No. The combo shows v1 or v2 by caption, and its value v3 is the
                        ' key that file queries and the save receive.
                        Me.arrCust.Add(New ArrayRec5(custRs.Fields("name_009").Value.ToString(), custRs.Fields("FrmtAccountNo").Value.ToString(), custRs.Fields("Account_No").Value.ToString(), "", ""))
                        custRs.MoveNext()
                    End While
                    Me.Custcmb.DataSource = arrCust
                    If Me.lblCust.Text = "שם לקוח" Then
                        Me.Custcmb.DisplayMember = "v1"
                    Else
                        Me.Custcmb.DisplayMember = "v2"
                    End If

                    Me.Custcmb.ValueMember = "v3"
                    ' Passing through -1 makes the change to 0 raise SelectedIndexChanged even
                    ' when the index was already 0, so the first customer's files are always
                    ' loaded.
                    Me.Custcmb.SelectedIndex = -1
                    Me.Custcmb.SelectedIndex = 0
                    Me.Filecmb.Focus()
                End If
            Catch exp As Exception
                MsgBox(exp.Message & " custRs.EOF - Custcmb_KeyDown")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads the files of the selected customer, with SelectedValue as the customer key, and
    ''' selects the first. It does nothing while searchPos is set, because in that mode the customer
    ''' list is built from a chosen file, and reloading files here would replace that file.
    ''' </summary>
    Private Sub Custcmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Custcmb.SelectedIndexChanged
        fileRs = New ADODB.RecordsetClass
        If Me.Custcmb.Text <> "" And Me.Custcmb.SelectedIndex >= 0 And Me.searchPos.Checked = False Then
            Try
                Me.Filecmb.DataSource = Nothing
                Me.Filecmb.Items.Clear()
                Me.arrFile = New ArrayList
                If Me.lblFile.Text = "שם תיק" Then
                    If Me.incCloseFile.Checked = True Then
                        fileRs = oai.GetRecordsetToForm("", "Filecmb", 1, Me.Custcmb.SelectedValue.ToString, "", True)
                    Else
                        fileRs = oai.GetRecordsetToForm("", "Filecmb", 1, Me.Custcmb.SelectedValue.ToString, "", False)
                    End If
                Else
                    If Me.incCloseFile.Checked = True Then
                        fileRs = oai.GetRecordsetToForm("", "Filecmb", 2, Me.Custcmb.SelectedValue.ToString, "", True)
                    Else
                        fileRs = oai.GetRecordsetToForm("", "Filecmb", 2, Me.Custcmb.SelectedValue.ToString, "", False)
                    End If
                End If
            Catch exp As Exception
                MsgBox(exp.Message & " -  oai - Custcmb_SelectedIndexChanged")
            End Try
            Try
                If fileRs.EOF = False Then
                    fileRs.MoveFirst()
                    While fileRs.EOF = False
                        Me.arrFile.Add(New ArrayRec5(fileRs.Fields("Description").Value.ToString(), fileRs.Fields("FrmtFileNo").Value.ToString(), fileRs.Fields("File_No").Value.ToString(), "", ""))
                        fileRs.MoveNext()
                    End While
                    Me.Filecmb.DataSource = arrFile
                    If Me.lblFile.Text = "שם תיק" Then
                        Me.Filecmb.DisplayMember = "v1"
                    Else
                        Me.Filecmb.DisplayMember = "v2"
                    End If
                    Me.Filecmb.ValueMember = "v3"
                    ' Once the first file is selected, Filecmb_SelectedIndexChanged runs. With
                    ' TatFlag on and searchPos off, it goes on to load that file's sub-files.
                    Me.Filecmb.SelectedIndex = 0
                End If
            Catch exp As Exception
                MsgBox(exp.Message & " fileRs.EOF - Custcmb_SelectedIndexChanged")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A click reruns the selection handler, so the file list is reloaded for the shown customer
    ''' even when the selection did not change.
    ''' </summary>
    Private Sub Custcmb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Custcmb.Click
        Custcmb_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' A click reruns the selection handler, reloading the customers or sub-files that follow from
    ''' the shown file.
    ''' </summary>
    Private Sub Filecmb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Filecmb.Click
        Filecmb_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' On Enter with a file already selected, focus moves to the sub-file combo, or to the document
    ''' type when TatFlag is off. Otherwise the typed text is searched within the selected customer
    ''' (mode 1 or 2), or, when no customer is selected and its box is empty, across all customers
    ''' (mode 9 or 10). With customer text typed but nothing selected, no query is made and the file
    ''' list is left as it was.
    ''' </summary>
    Private Sub Filecmb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Filecmb.KeyDown
        fileRs = New ADODB.RecordsetClass
        If e.KeyValue = Keys.Enter Then
            e.SuppressKeyPress = True
            If Me.Filecmb.SelectedIndex > -1 Then
                If oai.TatFlag = True Then
                    Me.tatcmb.Focus()
                Else
                    Me.DocTypecmb.Focus()
                End If
                Exit Sub
            End If
            Try
                If Me.searchPos.Checked = False And Me.Custcmb.SelectedIndex <> -1 Then
                    Me.Filecmb.DataSource = Nothing
                    Me.Filecmb.Items.Clear()
                    Me.arrFile = New ArrayList
                    If Me.lblFile.Text = "שם תיק" Then
                        If Me.incCloseFile.Checked = True Then
                            fileRs = oai.GetRecordsetToForm(Me.Filecmb.Text, "Filecmb", 1, Me.Custcmb.SelectedValue.ToString, "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(Me.Filecmb.Text, "Filecmb", 1, Me.Custcmb.SelectedValue.ToString, "", False)
                        End If
                    Else
                        If Me.incCloseFile.Checked = True Then
                            fileRs = oai.GetRecordsetToForm(Me.Filecmb.Text, "Filecmb", 2, Me.Custcmb.SelectedValue.ToString, "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(Me.Filecmb.Text, "Filecmb", 2, Me.Custcmb.SelectedValue.ToString, "", False)
                        End If
                    End If
                ElseIf Me.Custcmb.SelectedIndex = -1 And Me.Custcmb.Text = "" Then
                    Me.Filecmb.DataSource = Nothing
                    Me.Filecmb.Items.Clear()
                    ' Setting searchPos before the list is bound makes the first-file selection
                    ' load that file's customers rather than only its sub-files.
                    Me.searchPos.Checked = True
                    Me.arrFile = New ArrayList
                    If Me.lblFile.Text = "שם תיק" Then
                        If Me.incCloseFile.Checked = True Then
                            fileRs = oai.GetRecordsetToForm(Me.Filecmb.Text, "Filecmb", 9, "", "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(Me.Filecmb.Text, "Filecmb", 9, "", "", False)
                        End If
                    Else
                        If Me.incCloseFile.Checked = True Then
                            fileRs = oai.GetRecordsetToForm(Me.Filecmb.Text, "Filecmb", 10, "", "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(Me.Filecmb.Text, "Filecmb", 10, "", "", False)
                        End If
                    End If
                End If
            Catch exp As Exception
                MsgBox(exp.Message & " -  oai - Filecmb_KeyDown")
            End Try
            Try
                If fileRs.EOF = False Then
                    fileRs.MoveFirst()
                    While fileRs.EOF = False
                        Me.arrFile.Add(New ArrayRec5(fileRs.Fields("Description").Value.ToString(), fileRs.Fields("FrmtFileNo").Value.ToString(), fileRs.Fields("File_No").Value.ToString(), "", ""))
                        fileRs.MoveNext()
                    End While
                    Me.Filecmb.DataSource = arrFile
                    If Me.lblFile.Text = "שם תיק" Then
                        Me.Filecmb.DisplayMember = "v1"
                    Else
                        Me.Filecmb.DisplayMember = "v2"
                    End If
                    Me.Filecmb.ValueMember = "v3"
                    ' Passing through -1 forces the selection event for the first file even if
                    ' index 0 was already set, so the follow-on customer or sub-file load always
                    ' runs.
                    Filecmb.SelectedIndex = -1
                    Me.Filecmb.SelectedIndex = 0
                End If
            Catch exp As Exception
            End Try
        End If
    End Sub


    ''' <summary>
    ''' There are three cases, by TatFlag and searchPos. File-first without sub-files loads the
    ''' file's customers (mode 3 or 4, keyed by the file value). Customer-first with sub-files loads
    ''' the file's sub-files (mode 1 or 2, keyed by file and customer values). File-first with
    ''' sub-files does both, customers first, because the sub-file query reads
    ''' Custcmb.SelectedValue. Customer-first without sub-files does nothing, and errors in every
    ''' case are swallowed without a message.
    ''' </summary>
    Private Sub Filecmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Filecmb.SelectedIndexChanged
        tatRs = New ADODB.RecordsetClass
        If Me.searchPos.Checked = True And Me.Filecmb.SelectedIndex >= 0 And oai.TatFlag = False Then
            Try
                Me.Custcmb.DataSource = Nothing
                Me.Custcmb.Items.Clear()
                Me.arrCust = New ArrayList
                If Me.lblCust.Text = "שם לקוח" Then
                    If Me.incCloseFile.Checked = True Then
                        custRs = oai.GetRecordsetToForm(Me.Filecmb.SelectedValue.ToString, "Custcmb", 3, "", "", True)
                    Else
                        custRs = oai.GetRecordsetToForm(Me.Filecmb.SelectedValue.ToString, "Custcmb", 3, "", "", False)
                    End If
                Else
                    If Me.incCloseFile.Checked = True Then
                        custRs = oai.GetRecordsetToForm(Me.Filecmb.SelectedValue.ToString, "Custcmb", 4, "", "", True)
                    Else
                        custRs = oai.GetRecordsetToForm(Me.Filecmb.SelectedValue.ToString, "Custcmb", 4, "", "", False)
                    End If
                End If
            Catch exp As Exception
            End Try
            Try
                If custRs.EOF = False Then
                    custRs.MoveFirst()
                    While custRs.EOF = False
                        Me.arrCust.Add(New ArrayRec5(custRs.Fields("name_009").Value.ToString(), custRs.Fields("FrmtAccountNo").Value.ToString(), custRs.Fields("Account_No").Value.ToString, "", ""))
                        custRs.MoveNext()
                    End While
                    Me.Custcmb.DataSource = arrCust
                    If Me.lblCust.Text = "שם לקוח" Then
                        Me.Custcmb.DisplayMember = "v1"
                    Else
                        Me.Custcmb.DisplayMember = "v2"
                    End If
                    Me.Custcmb.ValueMember = "v3"
                    Me.Custcmb.SelectedIndex = -1
                    ' Selecting the first customer raises Custcmb_SelectedIndexChanged. Because
                    ' searchPos is still set, that handler leaves the chosen file alone.
                    Me.Custcmb.SelectedIndex = 0
                End If
            Catch exp As Exception
            End Try
        ElseIf Me.Filecmb.Text <> "" And oai.TatFlag = True And Me.Filecmb.SelectedIndex >= 0 And Me.searchPos.Checked = False Then
            Try
                Me.tatcmb.DataSource = Nothing
                Me.tatcmb.Items.Clear()
                Me.arrSub = New ArrayList
                If Me.lblSub.Text = "שם תת" Then
                    ' The typed tatcmb text is the search text, and the file and customer values
                    ' are the keys. The last argument is False here whatever incCloseFile shows.
                    tatRs = oai.GetRecordsetToForm(Me.tatcmb.Text, "tatcmb", 1, Me.Filecmb.SelectedValue.ToString, Me.Custcmb.SelectedValue.ToString, False)
                Else
                    tatRs = oai.GetRecordsetToForm(Me.tatcmb.Text, "tatcmb", 2, Me.Filecmb.SelectedValue.ToString, Me.Custcmb.SelectedValue.ToString, False)
                End If
            Catch exp As Exception
            End Try
            Try
                If tatRs.EOF = False Then
                    tatRs.MoveFirst()
                    While tatRs.EOF = False
                        Me.arrSub.Add(New ArrayRec5(tatRs.Fields("Description").Value.ToString(), tatRs.Fields("FrmtFileNo").Value.ToString(), tatRs.Fields("File_No").Value.ToString(), "", ""))
                        tatRs.MoveNext()
                    End While
                    Me.tatcmb.DataSource = arrSub
                    If Me.lblSub.Text = "שם תת" Then
                        Me.tatcmb.DisplayMember = "v1"
                    Else
                        Me.tatcmb.DisplayMember = "v2"
                    End If
                    Me.tatcmb.ValueMember = "v3"
                    ' No sub-file is preselected. While tatcmb stays at -1, the save files under
                    ' the main file's value.
                    Me.tatcmb.SelectedIndex = -1
                End If
            Catch exp As Exception
            End Try
        ElseIf Me.Filecmb.Text <> "" And oai.TatFlag = True And Me.Filecmb.SelectedIndex >= 0 And Me.searchPos.Checked = True Then
            Try
                Me.Custcmb.DataSource = Nothing
                Me.Custcmb.Items.Clear()
                Me.arrCust = New ArrayList
                If Me.lblCust.Text = "שם לקוח" Then
                    If Me.incCloseFile.Checked = True Then
                        custRs = oai.GetRecordsetToForm(Me.Filecmb.SelectedValue.ToString, "Custcmb", 3, "", "", True)
                    Else
                        custRs = oai.GetRecordsetToForm(Me.Filecmb.SelectedValue.ToString, "Custcmb", 3, "", "", False)
                    End If
                Else
                    If Me.incCloseFile.Checked = True Then
                        custRs = oai.GetRecordsetToForm(Me.Filecmb.SelectedValue.ToString, "Custcmb", 4, "", "", True)
                    Else
                        custRs = oai.GetRecordsetToForm(Me.Filecmb.SelectedValue.ToString, "Custcmb", 4, "", "", False)
                    End If
                End If
            Catch exp As Exception
            End Try
            Try
                If custRs.EOF = False Then
                    custRs.MoveFirst()
                    While custRs.EOF = False
                        Me.arrCust.Add(New ArrayRec5(custRs.Fields("name_009").Value.ToString(), custRs.Fields("FrmtAccountNo").Value.ToString(), custRs.Fields("Account_No").Value.ToString, "", ""))
                        custRs.MoveNext()
                    End While
                    Me.Custcmb.DataSource = arrCust
                    If Me.lblCust.Text = "שם לקוח" Then
                        Me.Custcmb.DisplayMember = "v1"
                    Else
                        Me.Custcmb.DisplayMember = "v2"
                    End If
                    Me.Custcmb.ValueMember = "v3"
                    Me.Custcmb.SelectedIndex = -1
                    Me.Custcmb.SelectedIndex = 0
                End If
            Catch exp As Exception
            End Try
            Try
                Me.tatcmb.DataSource = Nothing
                Me.tatcmb.Items.Clear()
                Me.arrSub = New ArrayList
                If Me.lblSub.Text = "שם תת" Then
                    tatRs = oai.GetRecordsetToForm(Me.tatcmb.Text, "tatcmb", 1, Me.Filecmb.SelectedValue.ToString, Me.Custcmb.SelectedValue.ToString, False)
                Else
                    tatRs = oai.GetRecordsetToForm(Me.tatcmb.Text, "tatcmb", 2, Me.Filecmb.SelectedValue.ToString, Me.Custcmb.SelectedValue.ToString, False)
                End If
            Catch exp As Exception
            End Try
            Try
                If tatRs.EOF = False Then
                    tatRs.MoveFirst()
                    While tatRs.EOF = False
                        Me.arrSub.Add(New ArrayRec5(tatRs.Fields("Description").Value.ToString(), tatRs.Fields("FrmtFileNo").Value.ToString(), tatRs.Fields("File_No").Value.ToString(), "", ""))
                        tatRs.MoveNext()
                    End While
                    Me.tatcmb.DataSource = arrSub
                    If Me.lblSub.Text = "שם תת" Then
                        Me.tatcmb.DisplayMember = "v1"
                    Else
                        Me.tatcmb.DisplayMember = "v2"
                    End If
                    Me.tatcmb.ValueMember = "v3"
                    Me.tatcmb.SelectedIndex = -1
                End If
            Catch exp As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Enter searches the current file's sub-files by the typed text and selects the first. A file
    ''' and a customer must both be selected, since their SelectedValue is read for the query, and a
    ''' failure is reported in a message box.
    ''' </summary>
    Private Sub tatcmb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tatcmb.KeyDown
        tatRs = New ADODB.RecordsetClass
        If e.KeyValue = Keys.Enter Then
            e.SuppressKeyPress = True
            Try
                Me.tatcmb.DataSource = Nothing
                Me.tatcmb.Items.Clear()
                Me.arrSub = New ArrayList
                If Me.lblSub.Text = "שם תת" Then
                    tatRs = oai.GetRecordsetToForm(Me.tatcmb.Text, "tatcmb", 1, Me.Filecmb.SelectedValue.ToString, Me.Custcmb.SelectedValue.ToString, False)
                Else
                    tatRs = oai.GetRecordsetToForm(Me.tatcmb.Text, "tatcmb", 2, Me.Filecmb.SelectedValue.ToString, Me.Custcmb.SelectedValue.ToString, False)
                End If
            Catch exp As Exception
                MsgBox(exp.Message & " oai - tatcmb_KeyDown")
            End Try
            Try
                If tatRs.EOF = False Then
                    tatRs.MoveFirst()
                    While tatRs.EOF = False
                        Me.arrSub.Add(New ArrayRec5(tatRs.Fields("Description").Value.ToString(), tatRs.Fields("FrmtFileNo").Value.ToString(), tatRs.Fields("File_No").Value.ToString(), "", ""))
                        tatRs.MoveNext()
                    End While
                    Me.tatcmb.DataSource = arrSub
                    If Me.lblSub.Text = "שם תת" Then
                        Me.tatcmb.DisplayMember = "v1"
                    Else
                        Me.tatcmb.DisplayMember = "v2"
                    End If
                    Me.tatcmb.ValueMember = "v3"
                    Me.tatcmb.SelectedIndex = 0
                End If
            Catch exp As Exception
                MsgBox(exp.Message & " tatRs.EOF - tatcmb_KeyDown")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds the nine column styles and the nine DataTable columns in the same order, so a grid
    ''' column index equals a table column index. Columns 7 and 8 get width 0: column 7 carries the
    ''' subject code that the column 4 editor queries by, and column 8 stays out of view.
    ''' </summary>
    Private Sub CreateGrid()
        Dim textColumn As DataGridEnableTextBoxColumn
        Dim boolColumn As DataGridEnableBoolColumn
        Dim columnX As DataColumn = Nothing
        Dim i As Integer
        Dim gridStyle As New DataGridTableStyle
        arrColNames = New String() {"בחר", "שם קובץ מצורף", "סוג מסמך", "נושא", "תת נושא", "שם נמען", "תאור", "SubjCode", "z"}
        dataTable = New DataTable("atachments")

        boolColumn = New DataGridEnableBoolColumn(0, AttchDataGrid)
        boolColumn.HeaderText = arrColNames(0)
        boolColumn.MappingName = arrColNames(0)
        boolColumn.Width = 50
        AddHandler boolColumn.SetCellFormat, AddressOf SetCellFormat
        AddHandler boolColumn.CheckCellEnabled, AddressOf SetEnableValues
        AddHandler boolColumn.BoolValueChanged, AddressOf SetBoolValues
        gridStyle.GridColumnStyles.Add(boolColumn)

        ' Text columns 1 to 7 get width 120, except description (6), which gets 220, and the
        ' subject code (7), which gets 0.
        For i = 1 To 7
            textColumn = New DataGridEnableTextBoxColumn(i, AttchDataGrid)
            textColumn.HeaderText = arrColNames(i)
            textColumn.MappingName = arrColNames(i)
            If i = 6 Then
                textColumn.Width = 220
            ElseIf i = 7 Then
                textColumn.Width = 0
            Else
                textColumn.Width = 120
            End If
            AddHandler textColumn.SetCellFormat, AddressOf SetCellFormat
            gridStyle.GridColumnStyles.Add(textColumn)
        Next i

        boolColumn = New DataGridEnableBoolColumn(8, AttchDataGrid)
        boolColumn.HeaderText = arrColNames(8)
        boolColumn.MappingName = arrColNames(8)
        boolColumn.Width = 0
        AddHandler boolColumn.SetCellFormat, AddressOf SetCellFormat
        AddHandler boolColumn.CheckCellEnabled, AddressOf SetEnableValues
        AddHandler boolColumn.BoolValueChanged, AddressOf SetBoolValues
        gridStyle.GridColumnStyles.Add(boolColumn)

        ' The select column and column 8 are Boolean with default False. The text columns default
        ' to an empty string, so untouched cells read "", which the save fallbacks and
        ' CheckMustFieldsGrid compare against.
        columnX = New DataColumn(arrColNames(0))
        columnX.DataType = Type.GetType("System.Boolean")
        columnX.DefaultValue = False
        dataTable.Columns.Add(columnX)

        For i = 1 To 7
            columnX = New DataColumn(arrColNames(i))
            columnX.DataType = Type.GetType("System.String")
            columnX.DefaultValue = ""
            dataTable.Columns.Add(columnX)
        Next

        columnX = New DataColumn(arrColNames(8))
        columnX.DataType = Type.GetType("System.Boolean")
        columnX.DefaultValue = False
        dataTable.Columns.Add(columnX)
        ' Matches the last index of arrColNames; MouseDown ignores hits beyond it.
        lastColInGrid = 8
        AttchDataGrid.DataSource = dataTable

        ' The style applies only when its MappingName equals the table name. The Contains test
        ' uses the same literal, so renaming the table means changing both.
        If Not AttchDataGrid.TableStyles.Contains("atachments") Then
            gridStyle.MappingName = dataTable.TableName
            AttchDataGrid.TableStyles.Add(gridStyle)
            gridStyle.RowHeadersVisible = False
            gridStyle.PreferredRowHeight = 22
            AttchDataGrid.BackgroundColor = System.Drawing.Color.White
        End If
        ' Reading the styles back from the installed table style gives the column objects the grid
        ' actually draws with. MouseDown parents its editors on their TextBox controls.
        datagridBoolColumn0 = AttchDataGrid.TableStyles(0).GridColumnStyles(0)
        AddHandler datagridBoolColumn0.BoolValueChanged, AddressOf SetBoolValues
        datagridtextBox1 = AttchDataGrid.TableStyles(0).GridColumnStyles(1)
        datagridtextBox2 = AttchDataGrid.TableStyles(0).GridColumnStyles(2)
        datagridtextBox3 = AttchDataGrid.TableStyles(0).GridColumnStyles(3)
        datagridtextBox4 = AttchDataGrid.TableStyles(0).GridColumnStyles(4)
        datagridtextBox5 = AttchDataGrid.TableStyles(0).GridColumnStyles(5)
        datagridtextBox6 = AttchDataGrid.TableStyles(0).GridColumnStyles(6)
        datagridtextBox7 = AttchDataGrid.TableStyles(0).GridColumnStyles(7)
        datagridBoolColumn8 = AttchDataGrid.TableStyles(0).GridColumnStyles(8)
        AddHandler datagridBoolColumn0.BoolValueChanged, AddressOf SetBoolValues
    End Sub

    ''' <summary>
    ''' Clicks outside the data cells, and every click in mail-only mode, are ignored. Column 1
    ''' stays read-only. Columns 2 to 6 get an editor laid over the column's own TextBox and filled
    ''' with the cell's current text, which then writes back as it changes. A new editor is created
    ''' and added to that TextBox's controls on each click.
    ''' </summary>
    Private Sub AttchDataGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AttchDataGrid.MouseDown
        Try
            hitTestGrid = AttchDataGrid.HitTest(e.X, e.Y)
            If Not hitTestGrid Is Nothing Then
                ' With three attachments, rows 0 to 2 and columns 0 to 8 pass. A click on a header
                ' gives row -1 and leaves.
                If hitTestGrid.Column < 0 Or hitTestGrid.Column > lastColInGrid Or hitTestGrid.Row < 0 Or hitTestGrid.Row > numOfRowInGrid - 1 Then Exit Sub
                If ImportMailBtn.Checked = True Then
                    Exit Sub
                ElseIf hitTestGrid.Column = 0 Then
                    datagridBoolColumn0.oldRow = 0
                    datagridBoolColumn0.currentRow = hitTestGrid.Row
                    AttchDataGrid.Select(hitTestGrid.Row)
                ElseIf hitTestGrid.Column = 1 Then
                    Exit Sub
                ElseIf hitTestGrid.Column = 2 Then
                    comboControl2 = New System.Windows.Forms.ComboBox
                    comboControl2.Cursor = System.Windows.Forms.Cursors.Arrow
                    comboControl2.DropDownStyle = ComboBoxStyle.DropDown
                    comboControl2.Dock = DockStyle.Fill
                    ' Document types are listed by their Description text only, so the cell stores
                    ' the description, not a code.
                    If RsType.EOF = False Then
                        RsType.MoveFirst()
                        While RsType.EOF = False
                            comboControl2.Items.Add(RsType.Fields("Description").Value.ToString)
                            RsType.MoveNext()
                        End While
                        RsType.MoveFirst()
                    End If
                    datagridtextBox2.TextBox.Controls.Add(comboControl2)
                    comboControl2.BringToFront()
                    datagridtextBox2.TextBox.BackColor = System.Drawing.Color.White
                    ' An untouched cell holds the default "", so the editor opens blank; otherwise
                    ' it shows the cell's current text.
                    If AttchDataGrid.Item(hitTestGrid.Row, hitTestGrid.Column).ToString <> "" Then
                        comboControl2.Text = AttchDataGrid.Item(hitTestGrid.Row, hitTestGrid.Column).ToString
                    Else
                        comboControl2.Text = ""
                    End If
                ElseIf hitTestGrid.Column = 3 Then
                    comboControl3 = New System.Windows.Forms.ComboBox
                    loadingSubject = True
                    comboControl3.Cursor = System.Windows.Forms.Cursors.Arrow
                    comboControl3.DropDownStyle = ComboBoxStyle.DropDown
                    comboControl3.Dock = DockStyle.Fill
                    ' The subject editor binds to a new list, so Subjectcmb, which may still be
                    ' bound to the previous arrSubNos, is not affected. Its value member is
                    ' TableCode, which the change handler copies into column 7.
                    If RsSubjNos.EOF = False Then
                        RsSubjNos.MoveFirst()
                        arrSubNos = New ArrayList
                        While RsSubjNos.EOF = False
                            arrSubNos.Add(New ArrayRec5(RsSubjNos.Fields("Description").Value.ToString(), "", RsSubjNos.Fields("TableCode").Value.ToString(), "", ""))
                            RsSubjNos.MoveNext()
                        End While
                        RsSubjNos.MoveFirst()
                        comboControl3.DataSource = arrSubNos
                        comboControl3.DisplayMember = "v1"
                        comboControl3.ValueMember = "v3"
                        ' Mono binds the list only with a binding context of its own.
                        comboControl3.BindingContext = Me.BindingContext
                    End If
                    datagridtextBox3.TextBox.Controls.Add(comboControl3)
                    comboControl3.BringToFront()
                    datagridtextBox3.TextBox.BackColor = System.Drawing.Color.White
                    If AttchDataGrid.Item(hitTestGrid.Row, hitTestGrid.Column).ToString <> "" Then
                        comboControl3.Text = AttchDataGrid.Item(hitTestGrid.Row, hitTestGrid.Column).ToString
                    Else
                        comboControl3.Text = ""
                    End If
                    loadingSubject = False
                ElseIf hitTestGrid.Column = 4 Then
                    comboControl4 = New System.Windows.Forms.ComboBox
                    comboControl4.Cursor = System.Windows.Forms.Cursors.Arrow
                    comboControl4.DropDownStyle = ComboBoxStyle.DropDown
                    comboControl4.Dock = DockStyle.Fill
                    ' Sub-subjects are queried by the subject code stored in column 7 of the same
                    ' row. With no subject picked in that row, no query runs and the list stays
                    ' empty.
                    If AttchDataGrid.Item(hitTestGrid.Row, 7).ToString <> "" Then
                        RsSubSubj = New ADODB.RecordsetClass
                        RsSubSubj = oai.GetRecordsetToForm("", "TatSbjcmb", 0, AttchDataGrid.Item(hitTestGrid.Row, 7).ToString, "", False)
                        If RsSubSubj.EOF = False Then
                            RsSubSubj.MoveFirst()
                            While RsSubSubj.EOF = False
                                comboControl4.Items.Add(RsSubSubj.Fields("SubDescription").Value.ToString)
                                RsSubSubj.MoveNext()
                            End While
                            RsSubSubj.MoveFirst()
                        End If
                    End If
                    datagridtextBox4.TextBox.Controls.Add(comboControl4)
                    comboControl4.BringToFront()
                    datagridtextBox4.TextBox.BackColor = System.Drawing.Color.White
                    If AttchDataGrid.Item(hitTestGrid.Row, hitTestGrid.Column).ToString <> "" Then
                        comboControl4.Text = AttchDataGrid.Item(hitTestGrid.Row, hitTestGrid.Column).ToString
                    Else
                        comboControl4.Text = ""
                    End If
                ElseIf hitTestGrid.Column = 5 Then
                    txtBoxCntrl5 = New System.Windows.Forms.TextBox
                    txtBoxCntrl5.Dock = DockStyle.Fill
                    txtBoxCntrl5.Cursor = System.Windows.Forms.Cursors.Arrow
                    datagridtextBox5.TextBox.Controls.Add(txtBoxCntrl5)
                    txtBoxCntrl5.BringToFront()
                    datagridtextBox5.TextBox.BackColor = System.Drawing.Color.White
                    ' The text boxes write on every TextChanged, so setting the initial text here
                    ' writes the same value back into the cell.
                    txtBoxCntrl5.Text = AttchDataGrid.Item(hitTestGrid.Row, 5).ToString
                ElseIf hitTestGrid.Column = 6 Then
                    txtBoxCntrl6 = New System.Windows.Forms.TextBox
                    txtBoxCntrl6.Dock = DockStyle.Fill
                    txtBoxCntrl6.Cursor = System.Windows.Forms.Cursors.Arrow
                    datagridtextBox6.TextBox.Controls.Add(txtBoxCntrl6)
                    txtBoxCntrl6.BringToFront()
                    datagridtextBox6.TextBox.BackColor = System.Drawing.Color.White
                    txtBoxCntrl6.Text = AttchDataGrid.Item(hitTestGrid.Row, 6).ToString
                End If
            End If
        Catch exp As Exception
            Dim i As Integer
            MsgBox(exp.Message & CStr(i) & "  - combo_KeyDown")
        End Try
    End Sub

    ''' <summary>
    ''' Stores the chosen sub-subject text in the clicked cell, which the save prefers over
    ''' TatSbjcmb.
    ''' </summary>
    Private Sub comboControl4_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboControl4.SelectedIndexChanged
        AttchDataGrid.Item(hitTestGrid.Row, hitTestGrid.Column) = comboControl4.Text()
    End Sub

    ''' <summary>
    ''' Keeps the subject, its code and the sub-subject consistent in the clicked row. Picking a
    ''' different subject stores its TableCode in column 7 and clears column 4, since the old
    ''' sub-subject belonged to the old subject. Picking the subject already in the cell leaves both
    ''' alone, and losing the selection clears both. Example: the row shows subject A and the user
    ''' picks B, so column 7 gets B's code, column 4 becomes "" and column 3 becomes B.
    ''' </summary>
    Private Sub comboControl3_SelectedIndexChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboControl3.SelectedIndexChanged
        ' The selection that binding the editor makes is not the user's and leaves the row as it is.
        If loadingSubject Then Exit Sub
        Try
            If comboControl3.SelectedIndex > -1 Then
                If comboControl3.Text <> AttchDataGrid.Item(hitTestGrid.Row, 3).ToString Then
                    AttchDataGrid.Item(hitTestGrid.Row, 7) = comboControl3.SelectedValue.ToString
                    AttchDataGrid.Item(hitTestGrid.Row, 4) = ""
                End If
            Else
                AttchDataGrid.Item(hitTestGrid.Row, 7) = ""
                AttchDataGrid.Item(hitTestGrid.Row, 4) = ""
            End If
            AttchDataGrid.Item(hitTestGrid.Row, hitTestGrid.Column) = comboControl3.Text
        Catch
            MsgBox(Err.Description + "comboControl3_SelectedIndexChanged1 = valus member")
        End Try
    End Sub

    ''' <summary>
    ''' Stores the chosen document type description in the clicked cell, which the save prefers over
    ''' DocTypecmb.
    ''' </summary>
    Private Sub comboControl2_SelectedIndexChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboControl2.SelectedIndexChanged
        AttchDataGrid.Item(hitTestGrid.Row, hitTestGrid.Column) = comboControl2.Text()
    End Sub

    ''' <summary>
    ''' Attachment-only import. The three import choices are kept exclusive here, and select-all and
    ''' the file-name description option are enabled. Changes are ignored while the button is
    ''' disabled, as dataLoad leaves it when there are no attachments.
    ''' </summary>
    Private Sub ImportAttchBtn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportAttchBtn.CheckedChanged
        If ImportAttchBtn.Enabled = True Then
            If Me.ImportAttchBtn.Checked = True Then
                ImportMailBtn.Checked = False
                ImportBothBtn.Checked = False
                cbSelectAll.Enabled = True
                cbFileName.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mail-only import unchecks the other two choices and disables and clears select-all and the
    ''' file-name option, since neither applies when only the mail is filed.
    ''' </summary>
    Private Sub ImportMailBtn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportMailBtn.CheckedChanged
        Dim i As Integer
        Try
            If Me.ImportMailBtn.Checked = True Then
                ImportAttchBtn.Checked = False
                ImportBothBtn.Checked = False
                cbSelectAll.Enabled = False
                cbSelectAll.Checked = False
                cbFileName.Enabled = False
                cbFileName.Checked = False
                For i = 0 To numOfRowInGrid - 2
                    AttchDataGrid.Item(i, 0) = False
                    datagridBoolColumn0.currentRow = i
                    datagridBoolColumn0.oldRow = 0
                Next
                AttchDataGrid.Item(numOfRowInGrid - 1, 0) = True
                datagridBoolColumn0.currentRow = numOfRowInGrid - 1
                datagridBoolColumn0.oldRow = 0
            End If
            AttchDataGrid.Refresh() ' paints now, so the armed last row flips before a Save
        Catch exp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Import of the mail together with its attachments, kept exclusive with the other two choices
    ''' and enabling the same options as attachment-only import.
    ''' </summary>
    Private Sub ImportBothBtn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportBothBtn.CheckedChanged
        If ImportBothBtn.Enabled = True Then
            If Me.ImportBothBtn.Checked = True Then
                ImportMailBtn.Checked = False
                ImportAttchBtn.Checked = False
                cbSelectAll.Enabled = True
                cbFileName.Enabled = True
            End If

        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves according to the chosen import. Mail-only calls SaveFileInMish once with extension
    ''' "msg" and index 0. Attachment-only validates with CheckMustFieldsGrid, then calls it for
    ''' each selected row with that row's extension and index ind + 1. The combined mode runs both
    ''' validations and then both kinds of call. A failed validation restores the cursor and returns
    ''' before anything is saved.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' DocData needs the add-in object and the mail item before any SaveFileInMish call.
        DocData.oai = oai
        DocData.mailItemDD = oaiIW.thisMail
        Dim docType, subject, fileExtention As String
        Dim ind, charPos As Integer
        Dim myCursor As System.Windows.Forms.Cursor = Me.Cursor
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        If Me.ImportMailBtn.Checked = True Then
            ' Mail-only mode checks only the form fields; grid cells play no part.
            If SetCheckMustFields(2) = False Then
                Me.Cursor = myCursor
                Exit Sub
            Else
                ' With sub-files on and one chosen, its value replaces the file value as the
                ' target key; otherwise the file's value is used.
                If oai.TatFlag = True Then

                    If Me.tatcmb.SelectedIndex = -1 Then

                        DocData.SaveFileInMish(Me.Custcmb.SelectedValue.ToString, Me.Filecmb.SelectedValue.ToString, "msg", Me.DocTypecmb.Text, Me.Subjectcmb.Text, Me.TatSbjcmb.Text, Me.Descrtxt.Text, Me.txttobox.Text, Me.AccountCmb.Text, 0, Me.Date_18msk.CtlText.ToString)
                    Else
                        DocData.SaveFileInMish(Me.Custcmb.SelectedValue.ToString, Me.tatcmb.SelectedValue.ToString, "msg", Me.DocTypecmb.Text, Me.Subjectcmb.Text, Me.TatSbjcmb.Text, Me.Descrtxt.Text, Me.txttobox.Text, Me.AccountCmb.Text, 0, Me.Date_18msk.CtlText.ToString)
                    End If
                Else
                    DocData.SaveFileInMish(Me.Custcmb.SelectedValue.ToString, Me.Filecmb.SelectedValue.ToString, "msg", Me.DocTypecmb.Text, Me.Subjectcmb.Text, Me.TatSbjcmb.Text, Me.Descrtxt.Text, Me.txttobox.Text, Me.AccountCmb.Text, 0, Me.Date_18msk.CtlText.ToString)
                End If
            End If
        ElseIf Me.ImportAttchBtn.Checked = True Then
            ' Attachment-only mode applies the flag rules per selected row through
            ' CheckMustFieldsGrid instead of calling SetCheckMustFields(2).
            If CheckMustFieldsGrid() = False Then
                Me.Cursor = myCursor
                Exit Sub
            Else
                For ind = 0 To oaiIW.thisMail.Attachments.Count - 1
                    docType = ""
                    subject = ""
                    Dim subSubject As String = ""
                    Dim toWhom As String = ""
                    Dim descr1 As String = ""
                    ' Only rows whose select cell reads "True" are saved. ind is also the 0-based
                    ' attachment index, so ind + 1 names the same attachment in the 1-based
                    ' collection.
                    If AttchDataGrid.Item(ind, 0).ToString = "True" Then
                        ' Scans the file name from its end for the last dot and keeps what
                        ' follows. "report.v2.pdf" gives "pdf" and "notes." gives "". A name with
                        ' no dot ends with "", because each step resets the value before testing.
                        For charPos = (oaiIW.thisMail.Attachments.Item(ind + 1).FileName.Length - 1) To 0 Step -1
                            fileExtention = ""
                            If oaiIW.thisMail.Attachments.Item(ind + 1).FileName.Substring(charPos, 1) = "." Then
                                fileExtention = oaiIW.thisMail.Attachments.Item(ind + 1).FileName.Substring(charPos + 1, oaiIW.thisMail.Attachments.Item(ind + 1).FileName.Length - 1 - charPos)
                                Exit For
                            End If
                        Next
                        ' Each field takes the row's own cell when it is filled, and otherwise the
                        ' form-level control. One set of form values serves every attachment, and
                        ' cells only override it.
                        If AttchDataGrid.Item(ind, 2).ToString <> "" Then
                            docType = AttchDataGrid.Item(ind, 2).ToString
                        Else
                            docType = Me.DocTypecmb.Text
                        End If
                        If AttchDataGrid.Item(ind, 3).ToString <> "" Then
                            subject = AttchDataGrid.Item(ind, 3).ToString
                        Else
                            subject = Me.Subjectcmb.Text
                        End If
                        If AttchDataGrid.Item(ind, 4).ToString <> "" Then
                            subSubject = AttchDataGrid.Item(ind, 4).ToString
                        Else
                            subSubject = Me.TatSbjcmb.Text
                        End If
                        ' Description falls back in two steps: the row's cell, then the attachment
                        ' file name when cbFileName is checked, then Descrtxt. Example: cell
                        ' empty, box checked, attachment "a.pdf" gives the description "a.pdf".
                        If AttchDataGrid.Item(ind, 6).ToString <> "" Then
                            descr1 = AttchDataGrid.Item(ind, 6).ToString
                        Else
                            If Me.cbFileName.Checked = True Then
                                descr1 = AttchDataGrid.Item(ind, 1).ToString
                            Else
                                descr1 = Me.Descrtxt.Text
                            End If
                        End If
                        If AttchDataGrid.Item(ind, 5).ToString <> "" Then
                            toWhom = AttchDataGrid.Item(ind, 5).ToString
                        Else
                            toWhom = Me.txttobox.Text
                        End If

                        If oai.TatFlag = True Then
                            ' Same target choice as the mail save: the sub-file value when one is
                            ' chosen, the file value otherwise.
                            If Me.tatcmb.SelectedIndex = -1 Then
                                DocData.SaveFileInMish(Me.Custcmb.SelectedValue.ToString, Me.Filecmb.SelectedValue.ToString, fileExtention, docType, subject, subSubject, descr1, toWhom, Me.AccountCmb.Text, ind + 1, Me.Date_18msk.CtlText.ToString)
                            Else
                                DocData.SaveFileInMish(Me.Custcmb.SelectedValue.ToString, Me.tatcmb.SelectedValue.ToString, fileExtention, docType, subject, subSubject, descr1, toWhom, Me.AccountCmb.Text, ind + 1, Me.Date_18msk.CtlText.ToString)
                            End If
                        Else
                            DocData.SaveFileInMish(Me.Custcmb.SelectedValue.ToString, Me.Filecmb.SelectedValue.ToString, fileExtention, docType, subject, subSubject, descr1, toWhom, Me.AccountCmb.Text, ind + 1, Me.Date_18msk.CtlText.ToString)
                        End If
                    End If
                Next
            End If

        Else
            ' Combined mode checks the form fields first and returns on the first failure, so the
            ' grid check and its message appear only once the form fields pass.
            If SetCheckMustFields(2) = False Then
                Me.Cursor = myCursor
                Exit Sub
            ElseIf CheckMustFieldsGrid() = False Then
                Me.Cursor = myCursor
                Exit Sub
            Else
                If oai.TatFlag = True Then

                    If Me.tatcmb.SelectedIndex = -1 Then

                        DocData.SaveFileInMish(Me.Custcmb.SelectedValue.ToString, Me.Filecmb.SelectedValue.ToString, "msg", Me.DocTypecmb.Text, Me.Subjectcmb.Text, Me.TatSbjcmb.Text, Me.Descrtxt.Text, Me.txttobox.Text, Me.AccountCmb.Text, 0, Me.Date_18msk.CtlText.ToString)
                    Else
                        DocData.SaveFileInMish(Me.Custcmb.SelectedValue.ToString, Me.tatcmb.SelectedValue.ToString, "msg", Me.DocTypecmb.Text, Me.Subjectcmb.Text, Me.TatSbjcmb.Text, Me.Descrtxt.Text, Me.txttobox.Text, Me.AccountCmb.Text, 0, Me.Date_18msk.CtlText.ToString)
                    End If
                Else
                    DocData.SaveFileInMish(Me.Custcmb.SelectedValue.ToString, Me.Filecmb.SelectedValue.ToString, "msg", Me.DocTypecmb.Text, Me.Subjectcmb.Text, Me.TatSbjcmb.Text, Me.Descrtxt.Text, Me.txttobox.Text, Me.AccountCmb.Text, 0, Me.Date_18msk.CtlText.ToString)
                End If
                ' The mail is saved first with index 0, then each selected attachment, using the
                ' same cell-or-form fallbacks as the attachment-only branch.
                For ind = 0 To oaiIW.thisMail.Attachments.Count - 1
                    docType = ""
                    subject = ""
                    Dim subSubject As String = ""
                    Dim toWhom As String = ""
                    Dim descr1 As String = ""
                    If AttchDataGrid.Item(ind, 0).ToString = "True" Then
                        For charPos = (oaiIW.thisMail.Attachments.Item(ind + 1).FileName.Length - 1) To 0 Step -1
                            fileExtention = ""
                            If oaiIW.thisMail.Attachments.Item(ind + 1).FileName.Substring(charPos, 1) = "." Then
                                fileExtention = oaiIW.thisMail.Attachments.Item(ind + 1).FileName.Substring(charPos + 1, oaiIW.thisMail.Attachments.Item(ind + 1).FileName.Length - 1 - charPos)
                                Exit For
                            End If
                        Next
                        If AttchDataGrid.Item(ind, 2).ToString <> "" Then
                            docType = AttchDataGrid.Item(ind, 2).ToString
                        Else
                            docType = Me.DocTypecmb.Text
                        End If
                        If AttchDataGrid.Item(ind, 3).ToString <> "" Then
                            subject = AttchDataGrid.Item(ind, 3).ToString
                        Else
                            subject = Me.Subjectcmb.Text
                        End If
                        If AttchDataGrid.Item(ind, 4).ToString <> "" Then
                            subSubject = AttchDataGrid.Item(ind, 4).ToString
                        Else
                            subSubject = Me.TatSbjcmb.Text
                        End If
                        If AttchDataGrid.Item(ind, 6).ToString <> "" Then
                            descr1 = AttchDataGrid.Item(ind, 6).ToString
                        Else
                            If Me.cbFileName.Checked = True Then
                                descr1 = AttchDataGrid.Item(ind, 1).ToString
                            Else
                                descr1 = Me.Descrtxt.Text
                            End If
                        End If
                        If AttchDataGrid.Item(ind, 5).ToString <> "" Then
                            toWhom = AttchDataGrid.Item(ind, 5).ToString
                        Else
                            toWhom = Me.txttobox.Text
                        End If

                        If oai.TatFlag = True Then
                            If Me.tatcmb.SelectedIndex = -1 Then
                                DocData.SaveFileInMish(Me.Custcmb.SelectedValue.ToString, Me.Filecmb.SelectedValue.ToString, fileExtention, docType, subject, subSubject, descr1, toWhom, Me.AccountCmb.Text, ind + 1, Me.Date_18msk.CtlText.ToString)
                            Else
                                DocData.SaveFileInMish(Me.Custcmb.SelectedValue.ToString, Me.tatcmb.SelectedValue.ToString, fileExtention, docType, subject, subSubject, descr1, toWhom, Me.AccountCmb.Text, ind + 1, Me.Date_18msk.CtlText.ToString)
                            End If
                        Else
                            DocData.SaveFileInMish(Me.Custcmb.SelectedValue.ToString, Me.Filecmb.SelectedValue.ToString, fileExtention, docType, subject, subSubject, descr1, toWhom, Me.AccountCmb.Text, ind + 1, Me.Date_18msk.CtlText.ToString)
                        End If
                    End If
                Next
            End If
        End If
        Try
            ' The subject gains the "SAVEDMIS - " prefix and the mail is saved, marking the item
            ' as filed. A missing subject becomes the bare prefix. A failure here is only
            ' reported, and the completion message and Close still follow.
            If Not oaiIW.thisMail.Subject Is Nothing Then
                If Not IsDBNull(oaiIW.thisMail.Subject) Then
                    If oaiIW.thisMail.Subject.ToString <> "" Then
                        Descrtxt.Text = oaiIW.thisMail.Subject.ToString
                        oaiIW.thisMail.Subject = "SAVEDMIS - " & oaiIW.thisMail.Subject.ToString
                    End If
                Else
                    oaiIW.thisMail.Subject = "SAVEDMIS - "
                End If
            Else
                oaiIW.thisMail.Subject = "SAVEDMIS - "
            End If
            oaiIW.thisMail.Save()
        Catch exp As Exception
            MsgBox("Button1 - SAVEDMIS " & exp.Message)
        End Try
        Me.Cursor = myCursor
        Try
            MsgBox("פעולה הסתיימה בהצלחה", MsgBoxStyle.ApplicationModal, "משפטית")
            Me.Close()
        Catch exp As Exception
            MsgBox("Botton1 - me.close " & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Handler for CheckCellEnabled on both Boolean columns. It marks every cell enabled, whatever
    ''' the row.
    ''' </summary>
    Public Sub SetEnableValues(ByVal sender As Object, ByVal e As DataGridEnableEventArgs)
        e.EnableValue = True
    End Sub
    Public Sub SetBoolValues(ByVal sender As Object, ByVal e As BoolValueChangedEventArgs)
        Dim cancel As Boolean = e.BoolValue
    End Sub
    Private Sub SetCellFormat(ByVal sender As Object, ByVal e As DataGridFormatCellEventArgs)
    End Sub

    Private Sub BoolValueChanged(ByVal sender As System.Object, ByVal e As BoolValueChangedEventArgs)
        Try
            ' The select column is found by its header text, so this literal must match arrColNames(0)
            ' in CreateGrid.
            AttchDataGrid.EndEdit(Me.AttchDataGrid.TableStyles(0).GridColumnStyles("בחר"), e.Row, False)
            RefreshRow(e.Row)
            AttchDataGrid.BeginEdit(Me.AttchDataGrid.TableStyles(0).GridColumnStyles("בחר"), e.Row)
        Catch
            MsgBox(Err.Description & "BoolValueChange")
        End Try
    End Sub

    ''' <summary>
    ''' Repaints one row to the right of the select column. The rectangle starts at column 0's right
    ''' edge and spans the grid's width at that row's height. With column 0 at X 0 and width 50, it
    ''' starts at X 50.
    ''' </summary>
    Private Sub RefreshRow(ByVal row As Integer)
        Dim rect As System.Drawing.Rectangle = AttchDataGrid.GetCellBounds(row, 0)
        rect = New System.Drawing.Rectangle(rect.Right, rect.Top, AttchDataGrid.Width, rect.Height)
        AttchDataGrid.Invalidate(rect)
    End Sub

    ''' <summary>
    ''' Fills the document types on first focus only, since Items.Count is non-zero afterwards.
    ''' Rewinding keeps RsType at its first record for the column 2 editor.
    ''' </summary>
    Private Sub DocTypecmb_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DocTypecmb.GotFocus
        Try
            If RsType.EOF = False And Me.DocTypecmb.Items.Count = 0 Then
                RsType.MoveFirst()
                While RsType.EOF = False
                    Me.DocTypecmb.Items.Add(RsType.Fields("Description").Value.ToString())
                    RsType.MoveNext()
                End While
                RsType.MoveFirst()
            End If
        Catch exp As Exception
            MsgBox(exp.Message & "  - DocTypecmb_GotFocus")
        End Try
    End Sub

    ''' <summary>
    ''' Binds the subjects on first focus, showing Description and returning TableCode, which
    ''' Subjectcmb_SelectedIndexChanged uses to query sub-subjects.
    ''' </summary>
    Private Sub Subjectcmb_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Subjectcmb.GotFocus
        Try
            If RsSubjNos.EOF = False And Me.Subjectcmb.Items.Count = 0 Then
                arrSubNos = New ArrayList
                RsSubjNos.MoveFirst()
                While RsSubjNos.EOF = False
                    arrSubNos.Add(New ArrayRec5(RsSubjNos.Fields("Description").Value.ToString(), "", RsSubjNos.Fields("TableCode").Value.ToString(), "", ""))
                    RsSubjNos.MoveNext()
                End While
                Me.Subjectcmb.DataSource = arrSubNos
                Me.Subjectcmb.DisplayMember = "v1"
                Me.Subjectcmb.ValueMember = "v3"
                RsSubjNos.MoveFirst()
            End If
        Catch exp As Exception
            MsgBox(exp.Message & "  - Subjectcmb")
        End Try
    End Sub

    ''' <summary>
    ''' Clears the sub-subject list and its text before reloading, so a sub-subject of the previous
    ''' subject cannot stay chosen. The list holds SubDescription text only, and the save passes
    ''' TatSbjcmb.Text.
    ''' </summary>
    Private Sub Subjectcmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Subjectcmb.SelectedIndexChanged
        Try
            Me.TatSbjcmb.DataSource = Nothing
            Me.TatSbjcmb.Items.Clear()
            Me.TatSbjcmb.Text = ""
            RsSubSubj = New ADODB.RecordsetClass
            RsSubSubj = oai.GetRecordsetToForm("", "TatSbjcmb", 0, Me.Subjectcmb.SelectedValue.ToString, "", False)
            If RsSubSubj.EOF = False Then
                RsSubSubj.MoveFirst()
                While RsSubSubj.EOF = False
                    Me.TatSbjcmb.Items.Add(RsSubSubj.Fields("SubDescription").Value.ToString)
                    RsSubSubj.MoveNext()
                End While
                RsSubSubj.MoveFirst()
            End If
        Catch exp As Exception
            MsgBox(exp.Message & "  - Subjectcmb_SelectedIndexChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Validates attachment import. Customer, file and employee come first, and only the first
    ''' missing one is reported. Then, for each selected row, each field whose label is red must be
    ''' filled either in the row's cell or in the form control the save falls back to; the first gap
    ''' ends the scan with its message. The red labels come from SetCheckMustFields(1), so this
    ''' check enforces no flag unless that ran first.
    ''' </summary>
    Private Function CheckMustFieldsGrid() As Boolean
        Dim i As Integer = 0
        Dim anyRowSelected As Boolean = False
        Dim msg As String = ""
        Dim returnVal As Boolean = True

        Try
            If Me.Custcmb.SelectedIndex = -1 Then
                msg = "לא נבחר לקוח"
                returnVal = False
            ElseIf Me.Filecmb.SelectedIndex = -1 Then
                msg = "לא נבחר תיק"
                returnVal = False
            ElseIf Me.AccountCmb.SelectedIndex = -1 Then
                msg = "לא נבחר עובד"
                returnVal = False
            Else

                ' i walks every grid row; rows not selected are skipped.
                While i < Me.numOfRowInGrid
                    If Me.AttchDataGrid.Item(i, 0).ToString = "True" Then
                        anyRowSelected = True
                        ' The label colour stands in for the flag read from oai.dcfn. Colours are
                        ' compared by their ToString text, so the label must have been set with
                        ' Color.Red itself, as SetCheckMustFields does.
                        If Me.lbltype.ForeColor.ToString = System.Drawing.Color.Red.ToString Then
                            If Me.AttchDataGrid.Item(i, 2).ToString = "" Then
                                If Me.DocTypecmb.SelectedIndex = -1 Then
                                    msg = "לא נבחר סוג מסמך"
                                    returnVal = False
                                    Exit While
                                End If
                            End If
                        End If
                        If Me.lblsubj.ForeColor.ToString = System.Drawing.Color.Red.ToString Then
                            If Me.AttchDataGrid.Item(i, 3).ToString = "" Then
                                If Me.Subjectcmb.SelectedIndex = -1 Then
                                    msg = "לא נבחר נושא מסמך"
                                    returnVal = False
                                    Exit While
                                End If
                            End If
                        End If

                        If Me.lblsubsubj.ForeColor.ToString = System.Drawing.Color.Red.ToString Then
                            If Me.AttchDataGrid.Item(i, 4).ToString = "" Then
                                If Me.TatSbjcmb.SelectedIndex = -1 Then
                                    msg = "לא נבחר תת נושא"
                                    returnVal = False
                                    Exit While
                                End If
                            End If
                        End If

                        If Me.lbldescr.ForeColor.ToString = System.Drawing.Color.Red.ToString Then
                            If Me.AttchDataGrid.Item(i, 6).ToString = "" Then
                                If Me.Descrtxt.Text = "" Then
                                    msg = "לא נבחר תאור"
                                    returnVal = False
                                    Exit While
                                End If
                            End If
                        End If

                        If Me.lblto.ForeColor.ToString = System.Drawing.Color.Red.ToString Then
                            If Me.AttchDataGrid.Item(i, 5).ToString = "" Then
                                If Me.txttobox.Text = "" Then
                                    msg = "לא נבחר נמען/שולח"
                                    returnVal = False
                                    Exit While
                                End If
                            End If
                        End If
                    End If
                    i = i + 1
                End While
                ' anyRowSelected is set only by a row whose select cell reads "True", so an empty selection
                ' is rejected here.
                If anyRowSelected = False Then
                    msg = "לא נבחר קובץ ליבוא"
                    returnVal = False
                End If
            End If
        Catch exp As Exception
            MsgBox(exp.Message & " oai - frmMishMail_dataLoad - MastColors")
        End Try
        If msg <> "" Then
            MsgBox(msg, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Critical, "מערכות אופק")
        End If
        Return returnVal

    End Function

    ''' <summary>
    ''' Copies every keystroke of the to-whom editor into column 5 of the row from the last
    ''' MouseDown.
    ''' </summary>
    Private Sub txtBoxCntrl5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBoxCntrl5.TextChanged
        AttchDataGrid.Item(hitTestGrid.Row, 5) = txtBoxCntrl5.Text()
    End Sub

    ''' <summary>
    ''' Copies every keystroke of the description editor into column 6 of the row from the last
    ''' MouseDown.
    ''' </summary>
    Private Sub txtBoxCntrl6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBoxCntrl6.TextChanged
        AttchDataGrid.Item(hitTestGrid.Row, 6) = txtBoxCntrl6.Text()
    End Sub

    Private Sub cbSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSelectAll.CheckedChanged
        Dim i As Integer
        Try
            If cbSelectAll.Checked = True Then
                For i = 0 To numOfRowInGrid - 2
                    AttchDataGrid.Item(i, 0) = True
                    datagridBoolColumn0.currentRow = i
                    datagridBoolColumn0.oldRow = 0
                Next
                AttchDataGrid.Item(numOfRowInGrid - 1, 0) = False
                datagridBoolColumn0.currentRow = numOfRowInGrid - 1
                datagridBoolColumn0.oldRow = 0

            ElseIf cbSelectAll.Checked = False Then
                For i = 0 To numOfRowInGrid - 2
                    AttchDataGrid.Item(i, 0) = False
                    datagridBoolColumn0.currentRow = i
                    datagridBoolColumn0.oldRow = 0
                Next
                AttchDataGrid.Item(numOfRowInGrid - 1, 0) = True
                datagridBoolColumn0.currentRow = numOfRowInGrid - 1
                datagridBoolColumn0.oldRow = 0
            End If
            AttchDataGrid.Refresh() ' paints now, so the armed last row flips before a Save

        Catch exp As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Enter searches files directly by the typed key across all customers. Label1's caption picks
    ''' the key kind (modes 3/4, 5/6 or 7/8): the odd mode when lblFile shows "שם תיק", the even one
    ''' otherwise. searchPos is set, so selecting the first file then loads its customers. Both
    ''' lists are emptied first, and if Label1 shows none of its three captions no query is made.
    ''' </summary>
    Private Sub FileBimshTB_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FileBimshTB.KeyDown
        fileRs = New ADODB.RecordsetClass
        If e.KeyValue = Keys.Enter Then
            Me.searchPos.Checked = True
            Try
                Me.Custcmb.DataSource = Nothing
                Me.Custcmb.Items.Clear()
                Me.Filecmb.DataSource = Nothing
                Me.Filecmb.Items.Clear()
                Me.arrCust = New ArrayList
                Me.arrFile = New ArrayList
                If Me.Label1.Text = "תיק אזרחי" Then
                    If Me.lblFile.Text = "שם תיק" Then
                        If Me.incCloseFile.Checked = True Then
                            fileRs = oai.GetRecordsetToForm(Me.FileBimshTB.Text, "Filecmb", 3, "", "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(Me.FileBimshTB.Text, "Filecmb", 3, "", "", False)
                        End If
                    Else
                        If Me.incCloseFile.Checked = True Then
                            fileRs = oai.GetRecordsetToForm(Me.FileBimshTB.Text, "Filecmb", 4, "", "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(Me.FileBimshTB.Text, "Filecmb", 4, "", "", False)
                        End If
                    End If
                ElseIf Me.Label1.Text = "מס פוליסה" Then
                    If Me.lblFile.Text = "שם תיק" Then
                        If Me.incCloseFile.Checked = True Then
                            fileRs = oai.GetRecordsetToForm(Me.FileBimshTB.Text, "Filecmb", 5, "", "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(Me.FileBimshTB.Text, "Filecmb", 5, "", "", False)
                        End If
                    Else
                        If Me.incCloseFile.Checked = True Then
                            fileRs = oai.GetRecordsetToForm(Me.FileBimshTB.Text, "Filecmb", 6, "", "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(Me.FileBimshTB.Text, "Filecmb", 6, "", "", False)
                        End If
                    End If

                ElseIf Me.Label1.Text = "מס תביעה" Then
                    If Me.lblFile.Text = "שם תיק" Then
                        If Me.incCloseFile.Checked = True Then
                            fileRs = oai.GetRecordsetToForm(Me.FileBimshTB.Text, "Filecmb", 7, "", "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(Me.FileBimshTB.Text, "Filecmb", 7, "", "", False)
                        End If
                    Else
                        If Me.incCloseFile.Checked = True Then
                            fileRs = oai.GetRecordsetToForm(Me.FileBimshTB.Text, "Filecmb", 8, "", "", True)
                        Else
                            fileRs = oai.GetRecordsetToForm(Me.FileBimshTB.Text, "Filecmb", 8, "", "", False)
                        End If
                    End If
                End If
            Catch exp As Exception
                MsgBox("FileBimshTB_KeyDown - 1 - " + exp.Message)
            End Try
            Try
                If fileRs.EOF = False Then
                    fileRs.MoveFirst()
                    While fileRs.EOF = False
                        Me.arrFile.Add(New ArrayRec5(fileRs.Fields("Description").Value.ToString(), fileRs.Fields("FrmtFileNo").Value.ToString(), fileRs.Fields("File_No").Value.ToString(), "", ""))
                        fileRs.MoveNext()
                    End While
                    Me.Filecmb.DataSource = arrFile
                    If Me.lblFile.Text = "שם תיק" Then
                        Me.Filecmb.DisplayMember = "v1"
                    Else
                        Me.Filecmb.DisplayMember = "v2"
                    End If
                    Me.Filecmb.ValueMember = "v3"
                    Filecmb.SelectedIndex = -1
                    Me.Filecmb.SelectedIndex = 0
                End If
            Catch exp As Exception
                MsgBox(exp.Message & " custRs.EOF - Custcmb_KeyDown")
            End Try
        End If


    End Sub


    ''' <summary>
    ''' Empties the customer, file and sub-file lists and the direct-search box, and returns to
    ''' customer-first searching.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Custcmb.DataSource = Nothing
        Me.Custcmb.Items.Clear()
        Me.Filecmb.DataSource = Nothing
        Me.Filecmb.Items.Clear()
        Me.FileBimshTB.Text = ""
        Me.tatcmb.DataSource = Nothing
        Me.tatcmb.Items.Clear()
        Me.searchPos.Checked = False
    End Sub

    ''' <summary>
    ''' Cycles Label1 through its three captions in a fixed order. Each step returns at once, so one
    ''' click moves exactly one step, and any other text is left unchanged. FileBimshTB_KeyDown
    ''' reads the caption to pick the search kind.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        If Me.Label1.Text = "תיק אזרחי" Then
            Me.Label1.Text = "מס פוליסה"
            Exit Sub
        End If
        If Me.Label1.Text = "מס פוליסה" Then
            Me.Label1.Text = "מס תביעה"
            Exit Sub
        End If
        If Me.Label1.Text = "מס תביעה" Then
            Me.Label1.Text = "תיק אזרחי"
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Toggles between the two file captions. From the next load on, "שם תיק" gives query mode 1
    ''' and shows v1, and the other gives mode 2 and v2.
    ''' </summary>
    Private Sub lblFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblFile.Click
        If Me.lblFile.Text = "שם תיק" Then
            Me.lblFile.Text = "מס תיק"
        Else
            Me.lblFile.Text = "שם תיק"
        End If
    End Sub

    ''' <summary>
    ''' Toggles between the two customer captions. From the next search on, "שם לקוח" gives mode 1
    ''' and shows v1, and the other gives mode 2 and v2.
    ''' </summary>
    Private Sub lblCust_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCust.Click
        If Me.lblCust.Text = "שם לקוח" Then
            Me.lblCust.Text = "מס לקוח"
        Else
            Me.lblCust.Text = "שם לקוח"
        End If
    End Sub

    ''' <summary>
    ''' Runs on every close, including the one after a save, so oai.closeConnection is called each
    ''' time the form goes away.
    ''' </summary>
    Private Sub frmMishMail_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        oai.closeConnection()

    End Sub

    Private Sub AttchDataGrid_Navigate(ByVal sender As System.Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles AttchDataGrid.Navigate

    End Sub

    Private Sub frmMishMail_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub
End Class
