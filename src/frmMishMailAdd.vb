' Lets the user find stored documents by customer, file and optional sub-file, or with a filtered
' search, lists them in a grid, and attaches the ticked ones to the current mail item. Pressing
' Enter in a selector queries oai.GetRecordsetToForm and binds the result as ArrayRec5 items.
' Choosing an entry then cascades: a customer loads its files, a file loads its sub-files and its
' document list, and with searchPos on the order reverses so a file is found first and its
' customer second. setDocsList and Button4_Click both refill the shared dataTable and set
' numOfRowInGrid, and Button2_Click walks those rows to attach the checked ones. The texts of
' lblCust, lblFile and lblSub double as the mode switch that picks the query variant and the
' displayed ArrayRec5 member, and oai must be assigned before the form loads.
Imports ADODB

Public Class frmMishMailAdd

    ''' <summary>
    ''' Result of the last HitTest in dgDocs_MouseDown, kept only for that handler.
    ''' </summary>
    Private hitTestGrid As DataGrid.HitTestInfo
    ''' <summary>
    ''' Column names of dataTable, also used as MappingName of the grid column styles; positions
    ''' match the indexes used with dgDocs.Item elsewhere: 0 checkbox, 4 description, 9 file path,
    ''' 10 alternation flag.
    ''' </summary>
    Dim arrColNames() As String
    ''' <summary>
    ''' One row of 11 values in column order, rebuilt for each record before LoadDataRow.
    ''' </summary>
    Dim arrRowValues() As Object
    ''' <summary>
    ''' Holds the highest column index (10), not the column count; dgDocs_MouseDown ignores clicks
    ''' in columns above it.
    ''' </summary>
    Dim numOfColInGrid As Double
    ''' <summary>
    ''' Rows loaded by the latest listing. It is reset to 0 at the start of each load, bounds the
    ''' attach loop in Button2_Click and the row check in dgDocs_MouseDown.
    ''' </summary>
    Dim numOfRowInGrid As Double
    ''' <summary>
    ''' The one table bound to dgDocs. Both loaders clear and refill it without replacing it, so the
    ''' table style mapped to its name in CreateGrid stays attached.
    ''' </summary>
    Private WithEvents dataTable As System.Data.DataTable
    Private WithEvents dtp As New DateTimePicker
    Private WithEvents txtbx As New System.Windows.Forms.TextBox
    ''' <summary>
    ''' Typed references to the column styles, taken from the finished table style at the end of
    ''' CreateGrid; the number in each name is the column position.
    ''' </summary>
    Private WithEvents datagridBoolColumn10 As DataGridEnableBoolColumn
    Private WithEvents datagridBoolColumn0 As DataGridEnableBoolColumn
    Private WithEvents datagridtextBox1 As DataGridEnableTextBoxColumn
    Private WithEvents datagridtextBox2 As DataGridEnableTextBoxColumn
    Private WithEvents datagridtextBox3 As DataGridEnableTextBoxColumn
    Private WithEvents datagridtextBox4 As DataGridEnableTextBoxColumn
    Private WithEvents datagridtextBox5 As DataGridEnableTextBoxColumn
    Private WithEvents datagridtextBox6 As DataGridEnableTextBoxColumn
    Private WithEvents datagridtextBox7 As DataGridEnableTextBoxColumn
    Private WithEvents datagridtextBox8 As DataGridEnableTextBoxColumn
    Private WithEvents datagridtextBox9 As DataGridEnableTextBoxColumn

    Private disabledBackBrush As Brush
    Private disabledTextBrush As Brush
    Private alertBackBrush As Brush
    Private alertFont As Font
    Private alertTextBrush As Brush
    Private currentRowFont As Font
    Private currentRowBackBrush As Brush
    Public Rs As New ADODB.Recordset
    ''' <summary>
    ''' Document-type list loaded in the Load handler and read into DocTypecmb on its first focus.
    ''' </summary>
    Dim RsType As New ADODB.Recordset
    Dim RsSubj As New ADODB.Recordset
    ''' <summary>
    ''' Subject list loaded in the Load handler and bound to Subjectcmb on its first focus.
    ''' </summary>
    Dim RsSubjNos As New ADODB.Recordset
    Dim RsSubSubj As New ADODB.Recordset
    Dim custRs As New ADODB.Recordset
    Dim fileRs As New ADODB.Recordset
    Dim tatRs As New ADODB.Recordset
    Dim accountRs As New ADODB.Recordset
    ''' <summary>
    ''' Source of every query, the connection and the settings read here (TatFlag, BMCustNo,
    ''' BMFileNo, dcfn, win4groupdir, currSys, codbc). The Load handler reads it at once, so it must
    ''' be set before the form is shown.
    ''' </summary>
    Public oai As OutAddIn
    ''' <summary>
    ''' Its thisMail receives the attachments added in Button2_Click.
    ''' </summary>
    Public oaiIW As InspectorWrapper
    Public DocData As New MishDocData
    ''' <summary>
    ''' Lists bound as DataSource of the selectors. Each search binds a new list rather than
    ''' changing the bound one.
    ''' </summary>
    Dim arrCust As New ArrayList
    Dim arrFile As New ArrayList
    Dim arrSub As New ArrayList
    Dim arrAccount As New ArrayList
    Dim arrSubNos As New ArrayList
    Dim TypeDoc() As String
    Dim SubjDoc() As String
    Dim aBool As Boolean

    ''' <summary>
    ''' InitializeComponent must run first, because CreateGrid binds and styles dgDocs, which the
    ''' designer code creates.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        CreateGrid()

    End Sub

    ''' <summary>
    ''' The label texts set here pick the initial mode. Every search handler compares them: the
    ''' customer label text used when BMCustNo is False selects query mode 1 and display member v1,
    ''' and the other text selects mode 2 and v2. The same holds for lblFile and lblSub.
    ''' </summary>
    Private Sub frmMishMailAdd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The sub-file label and selector are shown only when TatFlag is on; otherwise the file
        ' selection alone decides the document list.
        If oai.TatFlag = True Then
            lblSub.Visible = True
            tatcmb.Visible = True
            tatcmb.DropDownWidth = 700
        End If
        If oai.BMCustNo = True Then
            lblCust.Text = "מס לקוח"
        Else
            lblCust.Text = "שם לקוח"
        End If
        If oai.BMFileNo = True Then
            lblFile.Text = "מס תיק"
            lblSub.Text = "מס תת"
        Else
            lblFile.Text = "שם תיק"
            lblSub.Text = "שם תת"
        End If
        Me.Text = Me.Text & " -  מע' " & oai.SystemName
        Try
            ' Both lists are read with mode 0 and no filter and kept for the form's lifetime. If
            ' the call fails, a message is shown and the form still opens.
            RsType = oai.GetRecordsetToForm("", "DocTypecmb", 0, "", "", False)
            RsSubjNos = oai.GetRecordsetToForm("", "Subjectcmb", 0, "", "", False)
        Catch ex As Exception
            MsgBox(ex.Message & " MishMailLoad - MailItem.Attachments.getTypeSubjRs")
        End Try
    End Sub

    ''' <summary>
    ''' A click reruns the change handler, so the file list reloads even when the same customer
    ''' stays selected.
    ''' </summary>
    Private Sub Custcmb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Custcmb.Click
        Custcmb_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Enter either confirms the current customer or searches with the typed text. Other keys do
    ''' nothing beyond replacing custRs with a fresh Recordset.
    ''' </summary>
    Private Sub Custcmb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Custcmb.KeyDown
        custRs = New ADODB.Recordset
        Dim sql As String
        If e.KeyValue = Keys.Enter Then
            ' Stops the Enter key from being processed further by the combo box.
            e.SuppressKeyPress = True
            ' With an entry already selected, Enter only moves to the file selector.
            If Custcmb.SelectedIndex > -1 Then
                Filecmb.Focus()
            Else
                Try
                    ' DataSource is cleared before Items.Clear, because a bound ComboBox does not
                    ' allow its Items to be changed.
                    Custcmb.DataSource = Nothing
                    Custcmb.Items.Clear()
                    arrCust = New ArrayList
                    ' The label text chooses name search (mode 1) or number search (mode 2). The
                    ' last argument is True when incCloseFile is checked.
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
                    MsgBox(ex.Message & " -  oai - Custcmb_KeyDown")
                End Try
                Try
                    If custRs.EOF = False Then
                        custRs.MoveFirst()
                        Do While custRs.EOF = False
                            ' v1 holds name_009, v2 FrmtAccountNo and v3 Account_No. v3 is the
                            ' value member passed to the file queries.
                            arrCust.Add(New ArrayRec5(custRs.Fields("name_009").Value.ToString, custRs.Fields("FrmtAccountNo").Value.ToString, custRs.Fields("Account_No").Value.ToString, "", ""))
                            custRs.MoveNext()
                        Loop
                        Custcmb.DataSource = arrCust
                        If lblCust.Text = "שם לקוח" Then
                            Custcmb.DisplayMember = "v1"
                        Else
                            Custcmb.DisplayMember = "v2"
                        End If
                        Custcmb.ValueMember = "v3"
                        ' Going from -1 to 0 is a real change, so SelectedIndexChanged fires and
                        ' loads the files of the first customer, even when binding had already
                        ' selected it.
                        Custcmb.SelectedIndex = -1
                        Custcmb.SelectedIndex = 0
                        Filecmb.Focus()
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message & " custRs.EOF - Custcmb_KeyDown")
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the files of the chosen customer. It is skipped while searchPos is on, because then
    ''' the customer list was built from the chosen file, and reloading files would replace that
    ''' choice.
    ''' </summary>
    Private Sub Custcmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Custcmb.SelectedIndexChanged
        fileRs = New ADODB.Recordset
        Dim sql As String
        If Custcmb.Text <> "" And Custcmb.SelectedIndex >= 0 And searchPos.Checked = False Then
            Try
                Filecmb.DataSource = Nothing
                Filecmb.Items.Clear()
                arrFile = New ArrayList
                If lblFile.Text = "שם תיק" Then
                    If incCloseFile.Checked Then
                        ' The customer's Account_No (v3) is the filter, and the empty search text
                        ' returns all of the customer's files in the chosen mode.
                        fileRs = oai.GetRecordsetToForm("", "Filecmb", 1, Custcmb.SelectedValue.ToString, "", True)
                    Else
                        fileRs = oai.GetRecordsetToForm("", "Filecmb", 1, Custcmb.SelectedValue.ToString, "", False)
                    End If
                Else
                    If incCloseFile.Checked Then
                        fileRs = oai.GetRecordsetToForm("", "Filecmb", 2, Custcmb.SelectedValue.ToString, "", True)
                    Else
                        fileRs = oai.GetRecordsetToForm("", "Filecmb", 2, Custcmb.SelectedValue.ToString, "", False)
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message & " -  oai - Custcmb_SelectedIndexChanged")
            End Try
            Try
                If fileRs.EOF = False Then
                    fileRs.MoveFirst()
                    Do While fileRs.EOF = False
                        ' v1 holds Description, v2 FrmtFileNo and v3 File_No. File_No is what
                        ' setDocsList and the customer and sub-file queries receive.
                        arrFile.Add(New ArrayRec5(fileRs.Fields("Description").Value.ToString, fileRs.Fields("FrmtFileNo").Value.ToString, fileRs.Fields("File_No").Value.ToString, "", ""))
                        fileRs.MoveNext()
                    Loop
                    Filecmb.DataSource = arrFile
                    If lblFile.Text = "שם תיק" Then
                        Filecmb.DisplayMember = "v1"
                    Else
                        Filecmb.DisplayMember = "v2"
                    End If
                    Filecmb.ValueMember = "v3"
                    ' Selecting the first file fires Filecmb_SelectedIndexChanged, which lists its
                    ' documents.
                    Filecmb.SelectedIndex = 0
                End If
            Catch ex As Exception
                MsgBox(ex.Message & " fileRs.EOF - Custcmb_SelectedIndexChanged")
            End Try

        End If
    End Sub

    ''' <summary>
    ''' A click reruns the change handler, so the document list reloads for the current file.
    ''' </summary>
    Private Sub Filecmb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Filecmb.Click
        Filecmb_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Enter searches files with the typed text. With a customer chosen, only that customer's files
    ''' are searched. With the customer combo empty, all files are searched and the form switches to
    ''' file-first order.
    ''' </summary>
    Private Sub Filecmb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Filecmb.KeyDown
        fileRs = New ADODB.Recordset
        Dim sql As String
        If e.KeyValue = Keys.Enter Then
            e.SuppressKeyPress = True
            ' With a file already selected, Enter moves on to the sub-file selector only when it
            ' is in use.
            If Filecmb.SelectedIndex > -1 Then
                If oai.TatFlag = True Then
                    tatcmb.Focus()
                End If
            Else
                Try
                    ' Normal order: the search is limited to the selected customer's Account_No.
                    If searchPos.Checked = False And Custcmb.SelectedIndex <> -1 Then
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

                        Filecmb.DataSource = Nothing
                        Filecmb.Items.Clear()

                        ' searchPos is set before the list is bound, so the selection made below
                        ' goes through the reverse branch of Filecmb_SelectedIndexChanged and
                        ' fills the customer list.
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
                    MsgBox(ex.Message & " -  oai - Filecmb_KeyDown")
                End Try
                Try
                    If fileRs.EOF = False Then
                        fileRs.MoveFirst()
                        Do While fileRs.EOF = False
                            arrFile.Add(New ArrayRec5(fileRs.Fields("Description").Value.ToString, fileRs.Fields("FrmtFileNo").Value.ToString, fileRs.Fields("File_No").Value.ToString, "", ""))
                            fileRs.MoveNext()
                        Loop
                        Filecmb.DataSource = arrFile
                        If lblFile.Text = "שם תיק" Then
                            Filecmb.DisplayMember = "v1"
                        Else
                            Filecmb.DisplayMember = "v2"
                        End If
                        Filecmb.ValueMember = "v3"
                        ' Going from -1 to 0 makes SelectedIndexChanged fire for the first match.
                        Filecmb.SelectedIndex = -1
                        Filecmb.SelectedIndex = 0
                    End If
                Catch ex As Exception
                End Try


                ' When nothing was found, SelectedValue is Nothing and the call throws. The empty
                ' Catch then leaves the grid with its previous contents.
                Try
                    setDocsList(Filecmb.SelectedValue.ToString)
                Catch ex As Exception
                End Try

            End If
        End If

    End Sub

    ''' <summary>
    ''' Three cases. In reverse order without sub-files, the chosen file fills the customer list. In
    ''' normal order with sub-files, it fills the sub-file list. In reverse order with sub-files, it
    ''' fills both, customers first. In every case the file's documents are then listed.
    ''' </summary>
    Private Sub Filecmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Filecmb.SelectedIndexChanged
        tatRs = New ADODB.Recordset
        Dim sql As String
        If searchPos.Checked = True And Filecmb.SelectedIndex >= 0 And oai.TatFlag = False Then
            Try
                Custcmb.DataSource = Nothing
                Custcmb.Items.Clear()

                arrCust = New ArrayList
                If lblCust.Text = "שם לקוח" Then
                    If incCloseFile.Checked Then
                        ' Modes 3 and 4 look up customers by File_No instead of by search text.
                        custRs = oai.GetRecordsetToForm(Filecmb.SelectedValue.ToString, "Custcmb", 3, "", "", True)
                    Else
                        custRs = oai.GetRecordsetToForm(Filecmb.SelectedValue.ToString, "Custcmb", 3, "", "", False)
                    End If
                Else
                    If incCloseFile.Checked Then
                        custRs = oai.GetRecordsetToForm(Filecmb.SelectedValue.ToString, "Custcmb", 4, "", "", True)
                    Else
                        custRs = oai.GetRecordsetToForm(Filecmb.SelectedValue.ToString, "Custcmb", 4, "", "", False)
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                If custRs.EOF = False Then
                    custRs.MoveFirst()
                    Do While custRs.EOF = False
                        arrCust.Add(New ArrayRec5(custRs.Fields("name_009").Value.ToString, custRs.Fields("FrmtAccountNo").Value.ToString, custRs.Fields("Account_No").Value.ToString, "", ""))
                        custRs.MoveNext()
                    Loop
                    Custcmb.DataSource = arrCust
                    If lblCust.Text = "שם לקוח" Then
                        Custcmb.DisplayMember = "v1"
                    Else
                        Custcmb.DisplayMember = "v2"
                    End If
                    Custcmb.ValueMember = "v3"
                    ' This selection fires Custcmb_SelectedIndexChanged, but its searchPos check
                    ' keeps it from reloading the file list.
                    Custcmb.SelectedIndex = -1
                    Custcmb.SelectedIndex = 0
                End If
            Catch ex As Exception
            End Try

        ElseIf Filecmb.Text <> "" And oai.TatFlag = True And Filecmb.SelectedIndex >= 0 And searchPos.Checked = False Then
            Try
                tatcmb.DataSource = Nothing
                tatcmb.Items.Clear()
                arrSub = New ArrayList
                If lblSub.Text = "שם תת" Then
                    ' The sub-file query always passes False, so incCloseFile has no effect on
                    ' sub-files.
                    tatRs = oai.GetRecordsetToForm(tatcmb.Text, "tatcmb", 1, Filecmb.SelectedValue.ToString, Custcmb.SelectedValue.ToString, False)
                Else
                    tatRs = oai.GetRecordsetToForm(tatcmb.Text, "tatcmb", 2, Filecmb.SelectedValue.ToString, Custcmb.SelectedValue.ToString, False)
                End If
            Catch ex As Exception
            End Try
            Try
                If tatRs.EOF = False Then
                    tatRs.MoveFirst()
                    Do While tatRs.EOF = False
                        arrSub.Add(New ArrayRec5(tatRs.Fields("Description").Value.ToString, tatRs.Fields("FrmtFileNo").Value.ToString, tatRs.Fields("File_No").Value.ToString, "", ""))
                        tatRs.MoveNext()
                    Loop
                    tatcmb.DataSource = arrSub

                    If lblSub.Text = "שם תת" Then
                        tatcmb.DisplayMember = "v1"
                    Else
                        tatcmb.DisplayMember = "v2"
                    End If
                    tatcmb.ValueMember = "v3"
                    ' The sub-file list is left without a selection, so the main file's documents
                    ' stay listed until a sub-file is picked.
                    tatcmb.SelectedIndex = -1
                End If
            Catch ex As Exception
            End Try
        ElseIf Filecmb.Text <> "" And oai.TatFlag = True And Filecmb.SelectedIndex >= 0 And searchPos.Checked = True Then
            Try
                Custcmb.DataSource = Nothing
                Custcmb.Items.Clear()
                arrCust = New ArrayList
                If lblCust.Text = "שם לקוח" Then
                    If incCloseFile.Checked Then
                        custRs = oai.GetRecordsetToForm(Filecmb.SelectedValue.ToString, "Custcmb", 3, "", "", True)
                    Else
                        custRs = oai.GetRecordsetToForm(Filecmb.SelectedValue.ToString, "Custcmb", 3, "", "", False)
                    End If
                Else
                    If incCloseFile.Checked Then
                        custRs = oai.GetRecordsetToForm(Filecmb.SelectedValue.ToString, "Custcmb", 4, "", "", True)
                    Else
                        custRs = oai.GetRecordsetToForm(Filecmb.SelectedValue.ToString, "Custcmb", 4, "", "", False)
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                If custRs.EOF = False Then
                    custRs.MoveFirst()
                    Do While custRs.EOF = False
                        arrCust.Add(New ArrayRec5(custRs.Fields("name_009").Value.ToString, custRs.Fields("FrmtAccountNo").Value.ToString, custRs.Fields("Account_No").Value.ToString, "", ""))
                        custRs.MoveNext()
                    Loop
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
                    tatRs = oai.GetRecordsetToForm(tatcmb.Text, "tatcmb", 1, Filecmb.SelectedValue.ToString, Custcmb.SelectedValue.ToString, False)
                Else
                    tatRs = oai.GetRecordsetToForm(tatcmb.Text, "tatcmb", 2, Filecmb.SelectedValue.ToString, Custcmb.SelectedValue.ToString, False)
                End If
            Catch ex As Exception
            End Try
            Try
                If tatRs.EOF = False Then
                    tatRs.MoveFirst()
                    Do While tatRs.EOF = False
                        arrSub.Add(New ArrayRec5(tatRs.Fields("Description").Value.ToString, tatRs.Fields("FrmtFileNo").Value.ToString, tatRs.Fields("File_No").Value.ToString, "", ""))
                        tatRs.MoveNext()
                    Loop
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

        ' Runs after the selectors are filled, so the grid always shows the chosen file's
        ' documents; picking a sub-file later replaces them.
        Try
            If Filecmb.SelectedIndex >= 0 Then
                setDocsList(Filecmb.SelectedValue.ToString)
            End If

        Catch ex As Exception
            MsgBox(Err.Description & " Filecmb_SelectedIndexChange - setDocsList")
        End Try
    End Sub

    ''' <summary>
    ''' Enter filters the sub-files of the current file and customer by the typed text. With no file
    ''' or customer selected, SelectedValue is Nothing and the error is shown.
    ''' </summary>
    Private Sub tatcmb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tatcmb.KeyDown
        tatRs = New ADODB.Recordset
        Dim sql As String
        If e.KeyValue = Keys.Enter Then
            e.SuppressKeyPress = True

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
                        arrSub.Add(New ArrayRec5(tatRs.Fields("Description").Value.ToString, tatRs.Fields("FrmtFileNo").Value.ToString, tatRs.Fields("File_No").Value.ToString, "", ""))
                        tatRs.MoveNext()
                    Loop
                    tatcmb.DataSource = arrSub

                    If lblSub.Text = "שם תת" Then
                        tatcmb.DisplayMember = "v1"
                    Else
                        tatcmb.DisplayMember = "v2"
                    End If
                    tatcmb.ValueMember = "v3"
                    ' The first match is selected, and its documents are listed below.
                    tatcmb.SelectedIndex = 0
                End If
            Catch ex As Exception
                MsgBox(ex.Message & " tatRs.EOF - tatcmb_KeyDown")
            End Try

            Try
                If tatcmb.SelectedIndex > -1 Then
                    setDocsList(tatcmb.SelectedValue.ToString)
                End If
            Catch ex As Exception
                MsgBox(Err.Description & " tatcmb_SelectedIndexChanged - setDocsList")
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Builds the 11-column table and a table style with one column style per column. Columns 1 to
    ''' 9 are strings defaulting to "", and 0 and 10 are Booleans defaulting to False. The style and
    ''' the table are linked by the table name.
    ''' </summary>
    Private Sub CreateGrid()
        Dim dataColumn As System.Data.DataColumn = Nothing
        Dim colcount As Integer
        Dim tableStyle As DataGridTableStyle = New DataGridTableStyle()
        Try
            arrColNames = New String() {"צרף", "תאריך", "סימוכין", "סוג מסמך", "תאור", "נמען", "נושא", "תת נושא", "עובד", "קובץ", "צבע"}
            dataTable = New System.Data.DataTable("atachments")
            dataColumn = New System.Data.DataColumn(arrColNames(0))
            dataColumn.DataType = System.Type.GetType("System.Boolean")
            dataColumn.DefaultValue = False
            dataTable.Columns.Add(dataColumn)
            For colcount = 1 To 9
                dataColumn = New System.Data.DataColumn(arrColNames(colcount))
                dataColumn.DataType = System.Type.GetType("System.String")
                dataColumn.DefaultValue = ""
                dataTable.Columns.Add(dataColumn)
            Next
            dataColumn = New System.Data.DataColumn(arrColNames(10))
            dataColumn.DataType = System.Type.GetType("System.Boolean")
            dataColumn.DefaultValue = False
            dataTable.Columns.Add(dataColumn)

            numOfColInGrid = 10

            ' The table style is matched to this table later through its MappingName "atachments".
            dgDocs.DataSource = Me.dataTable
            ' בחר
            Dim BoolColumnStyle As DataGridEnableBoolColumn = New DataGridEnableBoolColumn(0, Me.dgDocs)
            BoolColumnStyle.HeaderText = arrColNames(0)
            BoolColumnStyle.MappingName = arrColNames(0)
            BoolColumnStyle.Width = 40
            AddHandler BoolColumnStyle.SetCellFormat, AddressOf SetCellFormat
            AddHandler BoolColumnStyle.CheckCellEnabled, AddressOf SetEnableValues
            AddHandler BoolColumnStyle.BoolValueChanged, AddressOf SetBoolValues

            tableStyle.GridColumnStyles.Add(BoolColumnStyle)
            For colcount = 1 To 9
                Dim textColumnStyle As DataGridEnableTextBoxColumn = New DataGridEnableTextBoxColumn(colcount, Me.dgDocs)
                textColumnStyle.HeaderText = arrColNames(colcount)
                textColumnStyle.MappingName = arrColNames(colcount)
                ' The description column is widest (180), the date 70, and the rest 85. The file
                ' path (9) has width 0: it is hidden but still readable through dgDocs.Item(row,
                ' 9).
                If colcount = 4 Then 'תאור
                    textColumnStyle.Width = 180
                ElseIf colcount = 9 Then 'file
                    textColumnStyle.Width = 0
                ElseIf colcount = 1 Then 'תאריך
                    textColumnStyle.Width = 70
                Else
                    textColumnStyle.Width = 85
                End If
                AddHandler textColumnStyle.SetCellFormat, AddressOf SetCellFormat
                tableStyle.GridColumnStyles.Add(textColumnStyle)
            Next
            ' Column 10 is hidden too. It carries the alternating flag set by the loaders.
            BoolColumnStyle = New DataGridEnableBoolColumn(10, Me.dgDocs)
            BoolColumnStyle.HeaderText = arrColNames(10)
            BoolColumnStyle.MappingName = arrColNames(10)
            BoolColumnStyle.Width = 0
            AddHandler BoolColumnStyle.SetCellFormat, AddressOf SetCellFormat
            AddHandler BoolColumnStyle.CheckCellEnabled, AddressOf SetEnableValues
            AddHandler BoolColumnStyle.BoolValueChanged, AddressOf SetBoolValues

            tableStyle.GridColumnStyles.Add(BoolColumnStyle)

            tableStyle.MappingName = dataTable.TableName
            dgDocs.TableStyles.Add(tableStyle)
            tableStyle.RowHeadersVisible = False
            numOfColInGrid = 10
        Catch ex As Exception
            MsgBox("create grid " & Err.Description)
        End Try
        Try
            ' These casts depend on the order in which the styles were added: Boolean at 0 and 10,
            ' text at 1 to 9. Reordering the styles above makes DirectCast throw.
            datagridBoolColumn0 = DirectCast(dgDocs.TableStyles(0).GridColumnStyles(0), DataGridEnableBoolColumn)
            AddHandler datagridBoolColumn0.BoolValueChanged, AddressOf SetBoolValues
            datagridtextBox1 = DirectCast(dgDocs.TableStyles(0).GridColumnStyles(1), DataGridEnableTextBoxColumn)
            datagridtextBox2 = DirectCast(dgDocs.TableStyles(0).GridColumnStyles(2), DataGridEnableTextBoxColumn)
            datagridtextBox3 = DirectCast(dgDocs.TableStyles(0).GridColumnStyles(3), DataGridEnableTextBoxColumn)
            datagridtextBox4 = DirectCast(dgDocs.TableStyles(0).GridColumnStyles(4), DataGridEnableTextBoxColumn)
            datagridtextBox5 = DirectCast(dgDocs.TableStyles(0).GridColumnStyles(5), DataGridEnableTextBoxColumn)
            datagridtextBox6 = DirectCast(dgDocs.TableStyles(0).GridColumnStyles(6), DataGridEnableTextBoxColumn)
            datagridtextBox7 = DirectCast(dgDocs.TableStyles(0).GridColumnStyles(7), DataGridEnableTextBoxColumn)
            datagridtextBox8 = DirectCast(dgDocs.TableStyles(0).GridColumnStyles(8), DataGridEnableTextBoxColumn)
            datagridtextBox9 = DirectCast(dgDocs.TableStyles(0).GridColumnStyles(9), DataGridEnableTextBoxColumn)
            datagridBoolColumn10 = DirectCast(dgDocs.TableStyles(0).GridColumnStyles(10), DataGridEnableBoolColumn)
            AddHandler datagridBoolColumn0.BoolValueChanged, AddressOf SetBoolValues
        Catch ex As Exception
            MsgBox("create grid 1" & Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Lists the documents of one file or sub-file number in the current system, newest first. It
    ''' rebuilds each row's full file path from the record and the office settings in oai.dcfn.
    ''' </summary>
    Private Sub setDocsList(ByVal fileNo As String)

        Dim rowCount As Double
        Dim k As Integer

        Dim sql As String
        Dim docRs As ADODB.Recordset
        Dim frstRow As Boolean = True
        ' Cleared before the query, so a failed open leaves the grid empty with numOfRowInGrid at
        ' 0.
        dataTable.Clear()
        numOfRowInGrid = 0
        Dim strFileName As String


        On Error GoTo L0
        ' k records how far the code got, and the error message reports it.
        k = 1
        ' Single quotes are doubled so a value cannot end the SQL literal. Doc_No DESC orders
        ' documents that share a date.
        sql = "SELECT * FROM TLB035_Word_Doc WHERE file_no = '" & Replace(fileNo, "'", "''") & "' and System_No = '" & Replace(oai.currSys, "'", "''") & "' ORDER BY Doc_Date DESC, Doc_No DESC"
        k = 2
        docRs = New ADODB.Recordset
        k = 3
        docRs.Open(sql, oai.oleDbConn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        k = 4
        If Not docRs.EOF Then
            k = 5
            docRs.MoveFirst()
            k = 6
            rowCount = 0
            Do While docRs.EOF = False
                k = 7
                ' A path that fails to build stays empty rather than the previous row's.
                strFileName = ""
                ' For "P" rows Location is a complete path. The other rows are built from a folder
                ' (Location), Doc_No, VersionNo and extantion.
                If nz(docRs.Fields("InsSimuchin").Value.ToString, "") = "P" Then
                    k = 8
                    ' With New020_3 equal to "1", Location is relative to win4groupdir. The two
                    ' are joined with no separator, so any backslash between them must already be
                    ' in one of them.
                    If oai.dcfn.Fields("New020_3").Value.ToString = "1" Then
                        k = 9
                        strFileName = oai.win4groupdir & nz(docRs.Fields("Location").Value.ToString, "")
                        k = 11
                    Else
                        k = 12
                        strFileName = nz(docRs.Fields("Location").Value.ToString, "")
                        k = 13
                    End If
                    k = 14
                Else
                    k = 15
                    If oai.dcfn.Fields("New020_3").Value.ToString = "1" Then
                        k = 16
                        ' Version "0" gives Doc_No.ext. Any other version is appended to the
                        ' number with no separator: Location "D:\docs", Doc_No "55", VersionNo
                        ' "2", extantion "doc" gives "D:\docs\552.doc". A null VersionNo reads as
                        ' "", not "0", so it takes the second form and yields "55.doc".
                        If docRs.Fields("VersionNo").Value.ToString = "0" Then
                            k = 17
                            strFileName = oai.win4groupdir & nz(docRs.Fields("Location").Value.ToString, "") & "\" & nz(docRs.Fields("Doc_No").Value.ToString, "") & "." & nz(docRs.Fields("extantion").Value.ToString, "")
                            k = 18
                        Else
                            k = 19
                            strFileName = oai.win4groupdir & nz(docRs.Fields("Location").Value.ToString, "") & "\" & nz(docRs.Fields("Doc_No").Value.ToString, "") & docRs.Fields("VersionNo").Value.ToString & "." & nz(docRs.Fields("extantion").Value.ToString, "")
                            k = 20
                        End If
                    ElseIf oai.dcfn.Fields("Office_Name").Value.ToString.StartsWith("ב. פלוני ואלמוני", StringComparison.Ordinal) Then
                        k = 21
                        If docRs.Fields("VersionNo").Value.ToString = "0" Then
                            k = 22
                            ' For offices whose Office_Name starts with the prefix checked above,
                            ' the first 7 characters of Location are replaced by the drive letter
                            ' of win4groupdir plus a colon. Example: win4groupdir "X:\data",
                            ' Location "1234567\Cases\12", Doc_No "55", extantion "doc" gives
                            ' "X:\Cases\12\55.doc". A Location shorter than 7 characters makes
                            ' Substring throw, and the row is listed with no path.
                            strFileName = oai.win4groupdir.Substring(0, 1) & ":" & nz(docRs.Fields("Location").Value.ToString, "").Substring(7, nz(docRs.Fields("Location").Value.ToString, "").Length - 7) & "\" & nz(docRs.Fields("Doc_No").Value.ToString, "") & "." & nz(docRs.Fields("extantion").Value.ToString, "")
                            k = 23
                        Else
                            k = 24
                            strFileName = oai.win4groupdir.Substring(0, 1) & ":" & nz(docRs.Fields("Location").Value.ToString, "").Substring(7, nz(docRs.Fields("Location").Value.ToString, "").Length - 7) & "\" & nz(docRs.Fields("Doc_No").Value.ToString, "") & docRs.Fields("VersionNo").Value.ToString & "." & nz(docRs.Fields("extantion").Value.ToString, "")
                            k = 25
                        End If

                    Else
                        k = 26
                        ' With neither office setting applying, Location is used as it stands.
                        If docRs.Fields("VersionNo").Value.ToString = "0" Then
                            k = 27
                            strFileName = nz(docRs.Fields("Location").Value.ToString, "") & "\" & nz(docRs.Fields("Doc_No").Value.ToString, "") & "." & nz(docRs.Fields("extantion").Value.ToString, "")
                            k = 28
                        Else
                            k = 29
                            strFileName = nz(docRs.Fields("Location").Value.ToString, "") & "\" & nz(docRs.Fields("Doc_No").Value.ToString, "") & docRs.Fields("VersionNo").Value.ToString & "." & nz(docRs.Fields("extantion").Value.ToString, "")
                            k = 31
                        End If
                    End If
                    k = 32
                End If
                k = 33
                ' frstRow flips on every record, so column 10 reads False, True, False and so on
                ' down the list. It starts again at False on each load.
                If frstRow Then
                    k = 34
                    arrRowValues = New Object() {False, nz(docRs.Fields("Doc_Date").Value.ToString, ""), nz(docRs.Fields("Simuchin").Value.ToString, ""), nz(docRs.Fields("DocType").Value.ToString, ""), nz(docRs.Fields("Doc_Description").Value.ToString, ""), nz(docRs.Fields("ToWhomOffice").Value.ToString, ""), _
                    nz(docRs.Fields("DoC_Subject").Value.ToString, ""), nz(docRs.Fields("DocSubsubject").Value.ToString, ""), nz(docRs.Fields("AttorneyName").Value.ToString, ""), strFileName, False}
                    k = 35
                    frstRow = False
                Else
                    k = 36
                    arrRowValues = New Object() {False, nz(docRs.Fields("Doc_Date").Value.ToString, ""), nz(docRs.Fields("Simuchin").Value.ToString, ""), nz(docRs.Fields("DocType").Value.ToString, ""), nz(docRs.Fields("Doc_Description").Value.ToString, ""), nz(docRs.Fields("ToWhomOffice").Value.ToString, ""), _
                    nz(docRs.Fields("DoC_Subject").Value.ToString, ""), nz(docRs.Fields("DocSubsubject").Value.ToString, ""), nz(docRs.Fields("AttorneyName").Value.ToString, ""), strFileName, True}
                    k = 37
                    frstRow = True
                End If
                k = 38
                ' With no primary key on the table, each call adds a new row. Passing True accepts
                ' it at once, so the rows hold no pending changes.
                dataTable.LoadDataRow(arrRowValues, True)
                k = 39
                rowCount += 1
                k = 40
                docRs.MoveNext()
                k = 41
            Loop
            k = 42
            numOfRowInGrid = rowCount
            k = 43
        End If
        ' The recordset is closed as soon as its rows are copied into dataTable.
        docRs.Close()
        docRs = Nothing
        Exit Sub
L0:
        ' Resume Next continues with the statement after the one that failed, so the rest of the
        ' rows are still loaded. A query that failed to open has no rows to go on with.
        MsgBox(Err.Description & ": k = " & k)
        If k <= 3 Then Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns nullValue only when source is DBNull. Callers pass .ToString results, where a DBNull
    ''' field already reads as an empty string.
    ''' </summary>
    Function nz(ByVal source As String, ByVal nullValue As String) As String
        On Error GoTo L0
        If IsDBNull(source) Then
            nz = nullValue
        Else
            nz = source
        End If
        Exit Function
L0:
        MsgBox(Err.Description)
        Resume
    End Function

    ''' <summary>
    ''' Handler for CheckCellEnabled on both Boolean columns: every cell stays enabled.
    ''' </summary>
    Public Sub SetEnableValues(ByVal sender As Object, ByVal e As DataGridEnableEventArgs)
        e.EnableValue = True
        'To change the status of a particular cell or row, 
        'set e.EnableValue = False here.
    End Sub

    ''' <summary>
    ''' The checked state that counts is stored in column 0 of dataTable, which Button2_Click reads
    ''' through dgDocs.Item.
    ''' </summary>
    Public Sub SetBoolValues(ByVal sender As Object, ByVal e As BoolValueChangedEventArgs)
        'Get the bool value that indicates whether or not the
        'column has been checked.
        Dim boolValue As Boolean = e.BoolValue
    End Sub

    Private Sub SetCellFormat(ByVal sender As Object, ByVal e As DataGridFormatCellEventArgs)
    End Sub

    'for bool column
    Private Sub BoolValueChanged(ByVal sender As Object, ByVal e As BoolValueChangedEventArgs)
        ' Commits the checkbox edit in row e.Row, repaints the rest of that row, then reopens the
        ' edit so the checkbox can be toggled again straight away.
        Try
            Me.dgDocs.EndEdit _
            (Me.dgDocs.TableStyles(0).GridColumnStyles("בחר"), e.Row, False)
            RefreshRow(e.Row)
            Me.dgDocs.BeginEdit _
            (Me.dgDocs.TableStyles(0).GridColumnStyles("בחר"), e.Row)
        Catch ex As Exception
            MsgBox(Err.Description & "BoolValueChange")
        End Try
    End Sub
    ''' <summary>
    ''' Invalidates from the right edge of the row's first cell across the grid's width, so every
    ''' cell to the right of the checkbox repaints. With a 40-pixel checkbox column the area starts
    ''' at x = 40; the part past the control's edge is clipped.
    ''' </summary>
    Private Sub RefreshRow(ByVal row As Integer)
        Dim rowBounds As Rectangle
        Try
            rowBounds = Me.dgDocs.GetCellBounds(row, 0)
            rowBounds = New Rectangle(rowBounds.Right, _
                    rowBounds.Top, Me.dgDocs.Width, rowBounds.Height)
            Me.dgDocs.Invalidate(rowBounds)
        Catch ex As Exception
            MsgBox(Err.Description & "RefreshRow")
        End Try

    End Sub
    Private Sub dgDocs_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDocs.MouseDown
        'Checks to see which cell is being clicked and sets
        'currentRow to that row if the column style is text
        'box column style.
        Try
            hitTestGrid = dgDocs.HitTest(e.X, e.Y)
            ' Clicks on headers or outside the loaded rows give negative or out-of-range positions
            ' and are ignored.
            If Not hitTestGrid Is Nothing Then
                If hitTestGrid.Column < 0 Or hitTestGrid.Column > numOfColInGrid Or hitTestGrid.Row < 0 Or hitTestGrid.Row > numOfRowInGrid Then
                    Exit Sub
                End If
                If hitTestGrid.Column = 0 Then
                    ' A click in the checkbox column tells its style which row is current and
                    ' selects that whole row.
                    Me.datagridBoolColumn0.oldRow = 0
                    Me.datagridBoolColumn0.currentRow = hitTestGrid.Row
                    Me.dgDocs.Select(hitTestGrid.Row)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message & "  - dgdocs - MouseDown")
        End Try
    End Sub

    ''' <summary>
    ''' Lists the chosen sub-file's documents. The -1 set by the file handler lists nothing, so the
    ''' file's own list stays.
    ''' </summary>
    Private Sub tatcmb_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tatcmb.SelectedIndexChanged
        Try
            If Me.tatcmb.SelectedIndex > -1 Then
                setDocsList(Me.tatcmb.SelectedValue.ToString)
            End If
        Catch ex As Exception
            MsgBox(Err.Description & " tatcmb_SelectedIndexChanged - setDocsList")
        End Try

    End Sub

    ''' <summary>
    ''' A click reruns the change handler, so the current sub-file's list reloads.
    ''' </summary>
    Private Sub tatcmb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tatcmb.Click
        Me.tatcmb_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Closing raises the Closing handler, which closes oai's connection.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Attaches each checked row's file to oaiIW.thisMail and closes the form after all rows are
    ''' done. On any error, k names the failing step and the form stays open; attachments already
    ''' added stay on the mail.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim k As Integer
        Try
            Dim i As Integer = 0
            Dim strName As String
            Dim ext As String

            Do While i < numOfRowInGrid

                k = 1
                ' Column 0 holds a Boolean, read here through its text "True".
                If Me.dgDocs.Item(i, 0).ToString = "True" Then
                    k = 2
                    ' With cbAttDesc checked, a copy named after the row's description is
                    ' attached. Otherwise the file is attached under its own path and name.
                    If Me.cbAttDesc.Checked Then
                        k = 3
                        ' Characters that Windows forbids in file names are dropped from the
                        ' description.
                        strName = f_remove_symbol(Me.dgDocs.Item(i, 4).ToString)

                        k = 4
                        Dim indx As Integer
                        Dim fullPath As String = Me.dgDocs.Item(i, 9).ToString
                        k = 5
                        ext = ""

                        k = 6
                        ' Scans back from the end for the last "." and stops with indx at its
                        ' 1-based position, so the substring from indx is the extension. For
                        ' "X:\Cases\12\55.doc" the dot is at position 15 and ext is "doc". With no
                        ' dot, indx ends at 0 and ext is the whole path.
                        indx = fullPath.Length
                        Do While indx >= 1
                            k = 7
                            If fullPath.Substring(indx - 1, 1) = "." Then
                                k = 8
                                Exit Do
                            End If
                            k = 10
                            indx -= 1
                        Loop
                        k = 11
                        ext = fullPath.Substring(indx, fullPath.Length - indx)

                        k = 12
                        indx = fullPath.Length
                        Do While indx >= 1
                            k = 13
                            If fullPath.Substring(indx - 1, 1) = "\" Then
                                k = 14
                                Exit Do
                            End If
                            k = 16
                            indx -= 1
                        Loop
                        k = 17
                        ' The copy goes to the fixed folder C:\masig\ as description.extension.
                        ' That folder must exist, or the copy fails. Rows sharing a description
                        ' reuse the same name in turn, since each copy is deleted after attaching.
                        Dim newPathFile As String = "C:\masig\" & strName & "." & ext
                        k = 18
                        ' File.Copy without overwrite throws when the target exists, so a leftover
                        ' copy is removed first.
                        If System.IO.File.Exists(newPathFile) Then
                            k = 19
                            System.IO.File.Delete(newPathFile)
                            k = 20
                        End If

                        k = 21
                        ' In this mode, a row whose source file does not exist is skipped without
                        ' a message.
                        If System.IO.File.Exists(Me.dgDocs.Item(i, 9).ToString) Then
                            k = 22
                            System.IO.File.Copy(Me.dgDocs.Item(i, 9).ToString, newPathFile)

                            k = 23
                            ' Outlook stores the file's contents in the mail item, so the
                            ' temporary copy can be deleted right after.
                            Me.oaiIW.thisMail.Attachments.Add(newPathFile)
                            k = 24
                        End If

                        If System.IO.File.Exists(newPathFile) Then
                            k = 24
                            System.IO.File.Delete(newPathFile)
                            k = 24
                        End If
                        k = 25
                    Else
                        k = 26
                        ' Here a missing file makes Attachments.Add throw, which stops the loop at
                        ' this row.
                        Me.oaiIW.thisMail.Attachments.Add(Me.dgDocs.Item(i, 9).ToString)
                        k = 27
                    End If
                    k = 28
                End If
                k = 29
                i += 1
                k = 30
            Loop
            ' Reached only when every row is processed.
            Me.Close()
        Catch ex As Exception
            MsgBox("Attache - click - ERRNUM = " & k & " " & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every close, whether from Button1, after attaching, or from the window's close
    ''' button.
    ''' </summary>
    Private Sub frmMishMailAdd_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        oai.closeConnection()

    End Sub

    ''' <summary>
    ''' Toggles between name and number mode for the next customer search. The current list keeps
    ''' its display member until a search rebinds it.
    ''' </summary>
    Private Sub lblCust_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCust.Click
        If lblCust.Text = "שם לקוח" Then
            lblCust.Text = "מס לקוח"
        Else
            lblCust.Text = "שם לקוח"
        End If

    End Sub

    ''' <summary>
    ''' Toggles only the file mode; lblSub keeps the text set in the Load handler.
    ''' </summary>
    Private Sub lblFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFile.Click
        If lblFile.Text = "שם תיק" Then
            lblFile.Text = "מס תיק"
        Else
            lblFile.Text = "שם תיק"
        End If

    End Sub

    ''' <summary>
    ''' Clears the selectors and search fields and returns to customer-first order. The grid
    ''' contents and the date fields are left as they are.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Custcmb.DataSource = Nothing
        Custcmb.Items.Clear()

        Filecmb.DataSource = Nothing
        Filecmb.Items.Clear()

        tatcmb.DataSource = Nothing
        tatcmb.Items.Clear()

        searchPos.Checked = False
        DocTypecmb.SelectedIndex = -1
        TatSbjcmb.Text = ""
        Subjectcmb.SelectedIndex = -1
        txttobox.Text = ""
        Descrtxt.Text = ""
    End Sub

    Private Sub DocTypecmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DocTypecmb.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Fills the list on first focus only; the Items.Count check prevents duplicates. MoveFirst
    ''' leaves RsType rewound for later reads.
    ''' </summary>
    Private Sub DocTypecmb_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DocTypecmb.GotFocus
        Try
            If RsType.EOF = False And DocTypecmb.Items.Count = 0 Then
                RsType.MoveFirst()
                Do While RsType.EOF = False
                    DocTypecmb.Items.Add(RsType.Fields("Description").Value.ToString)
                    RsType.MoveNext()
                Loop
                RsType.MoveFirst()
            End If
        Catch ex As Exception
            MsgBox(ex.Message & "  - DocTypecmb_GotFocus")
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the sub-subjects for the chosen subject's TableCode as plain strings, so
    ''' Button4_Click filters by their text. Errors, such as a missing SelectedValue while the list
    ''' is being bound, are ignored.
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
                Do While RsSubSubj.EOF = False
                    TatSbjcmb.Items.Add(RsSubSubj.Fields("SubDescription").Value.ToString)
                    RsSubSubj.MoveNext()
                Loop

                RsSubSubj.MoveFirst()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Binds the subjects on first focus with Description shown (v1) and TableCode as value (v3).
    ''' Binding selects the first subject, which loads its sub-subjects.
    ''' </summary>
    Private Sub Subjectcmb_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Subjectcmb.GotFocus
        Try
            If RsSubjNos.EOF = False And Subjectcmb.Items.Count = 0 Then
                arrSubNos = New ArrayList
                RsSubjNos.MoveFirst()
                Do While RsSubjNos.EOF = False
                    arrSubNos.Add(New ArrayRec5(RsSubjNos.Fields("Description").Value.ToString, "", RsSubjNos.Fields("TableCode").Value.ToString, "", ""))
                    RsSubjNos.MoveNext()
                Loop
                Subjectcmb.DataSource = arrSubNos
                Subjectcmb.DisplayMember = "v1"
                Subjectcmb.ValueMember = "v3"
                RsSubjNos.MoveFirst()
            End If
        Catch ex As Exception
            MsgBox(ex.Message & "  - Subjectcmb")
        End Try
    End Sub

    ''' <summary>
    ''' Lists the documents that match every filled-in filter, for the current system, newest first,
    ''' in the same row format as setDocsList.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim rowCount As Double
        Dim sql As String
        Dim docRs As ADODB.Recordset
        Dim frstRow As Boolean = True

        dataTable.Clear()
        numOfRowInGrid = 0
        Dim strFileName As String

        On Error GoTo L0
        ' (1=1) lets every optional condition start with "and".
        sql = "SELECT * FROM TLB035_Word_Doc WHERE (1=1) "
        ' The customer filter compares Account_No (v3) to account_no_001. Type, subject and
        ' sub-subject below are matched by their displayed text, not by a code.
        If Me.Custcmb.SelectedIndex > -1 Then
            sql = sql & " and account_no_001 = '" & Replace(Me.Custcmb.SelectedValue.ToString, "'", "''") & "'"
        End If
        If Me.Filecmb.SelectedIndex > -1 Then
            sql = sql & " and file_no = '" & Replace(Me.Filecmb.SelectedValue.ToString, "'", "''") & "'"
        End If
        If Me.DocTypecmb.SelectedIndex > -1 Then
            sql = sql & " and DocType = '" & Replace(Me.DocTypecmb.Text, "'", "''") & "'"
        End If
        If Me.Subjectcmb.SelectedIndex > -1 Then
            sql = sql & " and DoC_Subject = '" & Replace(Me.Subjectcmb.Text, "'", "''") & "'"
        End If
        If Me.TatSbjcmb.SelectedIndex > -1 Then
            sql = sql & " and DocSubsubject = '" & Replace(Me.TatSbjcmb.Text, "'", "''") & "'"
        End If
        ' Contains search on the trimmed text. A % or _ typed by the user acts as a LIKE wildcard.
        If Not Me.txttobox.Text = "" Then
            sql = sql & " and ToWhomOffice like '%" & Replace(Trim(Me.txttobox.Text), "'", "''") & "%'"
        End If
        If Not Me.Descrtxt.Text = "" Then
            sql = sql & " and Doc_Description like '%" & Replace(Trim(Descrtxt.Text), "'", "''") & "%'"
        End If

        If IsDate(Me.Date_from.CtlText.ToString()) Then
            ' The mask text is taken as dd/MM/yyyy (day at position 0, month at 3, year at 6) and
            ' rebuilt as MM/dd/yyyy: inside a CAST to smalldatetime for the ODBC connection, and
            ' otherwise in a #...# literal, which Jet reads month first.
            Dim dateFrom As String = Format(New Date(CInt(Me.Date_from.CtlText.Substring(6, 4)), _
                CInt(Me.Date_from.CtlText.Substring(3, 2)), CInt(Me.Date_from.CtlText.Substring(0, 2))), "MM/dd/yyyy")
            If oai.codbc Then
                sql = sql & " and Doc_Date >=  CAST('" & dateFrom & "'  AS smalldatetime) "
            Else
                sql = sql & " and Doc_Date >= #" & dateFrom & "#"
            End If
        End If
        ' The end date is a date with no time, so a Doc_Date that holds a time later on that day
        ' falls outside the range.
        If IsDate(Me.Date_to.CtlText.ToString()) Then
            Dim dateTo As String = Format(New Date(CInt(Me.Date_to.CtlText.Substring(6, 4)), _
                CInt(Me.Date_to.CtlText.Substring(3, 2)), CInt(Me.Date_to.CtlText.Substring(0, 2))), "MM/dd/yyyy")
            If oai.codbc Then
                sql = sql & " and Doc_Date <= CAST('" & dateTo & "'  AS smalldatetime) "
            Else
                sql = sql & " and Doc_Date <= #" & dateTo & "#"
            End If
        End If
        ' The system filter is always added, and rows are ordered by date only.
        sql = sql & " and System_No = '" & Replace(oai.currSys, "'", "''") & "' ORDER BY Doc_Date DESC"
        docRs = New ADODB.Recordset
        docRs.Open(sql, oai.oleDbConn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)

        If Not docRs.EOF Then
            docRs.MoveFirst()
            rowCount = 0
            Do While docRs.EOF = False
                If nz(docRs.Fields("InsSimuchin").Value.ToString, "") = "P" Then
                    ' As in setDocsList, a "P" row's path is Location, with win4groupdir in front
                    ' when New020_3 is "1".
                    If oai.dcfn.Fields("New020_3").Value.ToString = "1" Then
                        strFileName = oai.win4groupdir & nz(docRs.Fields("Location").Value.ToString, "")
                    Else
                        strFileName = nz(docRs.Fields("Location").Value.ToString, "")
                    End If
                ElseIf oai.dcfn.Fields("New020_3").Value.ToString = "1" Then
                    If docRs.Fields("VersionNo").Value.ToString = "0" Then
                        strFileName = oai.win4groupdir & nz(docRs.Fields("Location").Value.ToString, "") & "\" & nz(docRs.Fields("Doc_No").Value.ToString, "") & "." & nz(docRs.Fields("extantion").Value.ToString, "")
                    Else
                        strFileName = oai.win4groupdir & nz(docRs.Fields("Location").Value.ToString, "") & "\" & nz(docRs.Fields("Doc_No").Value.ToString, "") & docRs.Fields("VersionNo").Value.ToString & "." & nz(docRs.Fields("extantion").Value.ToString, "")
                    End If
                ElseIf oai.dcfn.Fields("Office_Name").Value.ToString.StartsWith("ב. פלוני ואלמוני", StringComparison.Ordinal) Then
                    If docRs.Fields("VersionNo").Value.ToString = "0" Then
                        strFileName = oai.win4groupdir.Substring(0, 1) & ":" & nz(docRs.Fields("Location").Value.ToString, "").Substring(7, nz(docRs.Fields("Location").Value.ToString, "").Length - 7) & "\" & nz(docRs.Fields("Doc_No").Value.ToString, "") & "." & nz(docRs.Fields("extantion").Value.ToString, "")
                    Else
                        strFileName = oai.win4groupdir.Substring(0, 1) & ":" & nz(docRs.Fields("Location").Value.ToString, "").Substring(7, nz(docRs.Fields("Location").Value.ToString, "").Length - 7) & "\" & nz(docRs.Fields("Doc_No").Value.ToString, "") & docRs.Fields("VersionNo").Value.ToString & "." & nz(docRs.Fields("extantion").Value.ToString, "")
                    End If

                Else
                    If docRs.Fields("VersionNo").Value.ToString = "0" Then
                        strFileName = nz(docRs.Fields("Location").Value.ToString, "") & "\" & nz(docRs.Fields("Doc_No").Value.ToString, "") & "." & nz(docRs.Fields("extantion").Value.ToString, "")
                    Else
                        strFileName = nz(docRs.Fields("Location").Value.ToString, "") & "\" & nz(docRs.Fields("Doc_No").Value.ToString, "") & docRs.Fields("VersionNo").Value.ToString & "." & nz(docRs.Fields("extantion").Value.ToString, "")
                    End If
                End If
                ' Alternates column 10 as in setDocsList, starting at False.
                If frstRow Then
                    arrRowValues = New Object() {False, nz(docRs.Fields("Doc_Date").Value.ToString, ""), nz(docRs.Fields("Simuchin").Value.ToString, ""), nz(docRs.Fields("DocType").Value.ToString, ""), nz(docRs.Fields("Doc_Description").Value.ToString, ""), nz(docRs.Fields("ToWhomOffice").Value.ToString, ""), _
                    nz(docRs.Fields("DoC_Subject").Value.ToString, ""), nz(docRs.Fields("DocSubsubject").Value.ToString, ""), nz(docRs.Fields("AttorneyName").Value.ToString, ""), strFileName, False}
                    frstRow = False
                Else
                    arrRowValues = New Object() {False, nz(docRs.Fields("Doc_Date").Value.ToString, ""), nz(docRs.Fields("Simuchin").Value.ToString, ""), nz(docRs.Fields("DocType").Value.ToString, ""), nz(docRs.Fields("Doc_Description").Value.ToString, ""), nz(docRs.Fields("ToWhomOffice").Value.ToString, ""), _
                    nz(docRs.Fields("DoC_Subject").Value.ToString, ""), nz(docRs.Fields("DocSubsubject").Value.ToString, ""), nz(docRs.Fields("AttorneyName").Value.ToString, ""), strFileName, True}
                    frstRow = True
                End If
                dataTable.LoadDataRow(arrRowValues, True)
                rowCount += 1
                docRs.MoveNext()
            Loop
            numOfRowInGrid = rowCount
        End If
        docRs.Close()
        docRs = Nothing
        Exit Sub
L0:
        ' The rows listed before the error can still be attached.
        numOfRowInGrid = rowCount
        MsgBox(Err.Description & " - Button4_Click")
    End Sub
    ''' <summary>
    ''' Copies s one character at a time (Mid is 1-based), leaving out / \ : * ? " &lt; and &gt;. An
    ''' empty input, or one made only of these characters, returns Nothing, which Button2_Click
    ''' joins as "", giving a name like ".doc".
    ''' </summary>
    Private Function f_remove_symbol(ByVal s As String)
        On Error GoTo L0
        Dim strResult As String
        Dim i As Integer
        Dim j As Integer

        For i = 1 To Len(s)
            If Mid(s, i, 1) = "/" Or Mid(s, i, 1) = "\" _
            Or Mid(s, i, 1) = ":" Or Mid(s, i, 1) = "*" _
            Or Mid(s, i, 1) = "?" Or Mid(s, i, 1) = """" _
            Or Mid(s, i, 1) = "<" Or Mid(s, i, 1) = ">" Then
                j = 0

            Else
                strResult = strResult & Mid(s, i, 1)
            End If
        Next
        Return strResult
L0:
    End Function

    Private Sub dgDocs_Navigate(ByVal sender As System.Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles dgDocs.Navigate

    End Sub

End Class
