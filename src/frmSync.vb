' A form that lets the user pick an account and inspect Outlook journal entries. On load it fills
' AccountCmb from a recordset that oai supplies and preselects the entry that matches
' oai.currAccountNo. The button reads the items in Outlook's default Journal folder and shows the
' creation time of each journal entry, then stops if no account is chosen. oai must be assigned
' before the form loads, and closing the form clears it.
Imports Microsoft.Office.Interop

Public Class frmSync
    Inherits System.Windows.Forms.Form
    Public oai As OutAddIn
    Public WithEvents colJournal As Microsoft.Office.Interop.Outlook.Items
    ''' <summary>
    ''' Holds the ArrayRec5 rows that become AccountCmb's data source; it is rebuilt on every load.
    ''' </summary>
    Dim arrAccount As ArrayList = New ArrayList
    Dim accountRs As ADODB.Recordset = New ADODB.RecordsetClass

#Region " Windows Form Designer generated code "


#End Region

    Private Sub frmSync_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RadioButton2.Checked = True
        Dim accountIndex As Integer
        Try
            ' A bound ComboBox does not allow Items to be changed, so DataSource is cleared before
            ' Items.Clear.
            AccountCmb.DataSource = Nothing
            AccountCmb.Items.Clear()
            arrAccount = New ArrayList
            ' If this call throws, accountRs keeps its previous value, and any error in reading it
            ' is reported by the second handler.
            accountRs = oai.GetRecordsetToForm("", "AccountCmb", 1, "", "", False)
        Catch ex As Exception
            MsgBox(ex.Message & " oai - frmGlobMail_dataLoad - AccountCmb")
        End Try
        Try
            If Not accountRs.EOF Then
                accountRs.MoveFirst()
                Dim i As Int32 = 0

                Do While Not accountRs.EOF
                    ' The account name goes in as the first constructor argument and the account
                    ' number as the third.
                    arrAccount.Add(New ArrayRec5(accountRs.Fields("Name_009").Value.ToString, "", accountRs.Fields("Account_No").Value.ToString, "", ""))
                    If accountRs.Fields("Account_No").Value.ToString = oai.currAccountNo Then
                        ' accountIndex starts at 0, so if the current account number is not in the list the
                        ' first employee is preselected; with duplicate numbers the last match
                        ' wins.
                        accountIndex = i
                    End If
                    i += 1
                    accountRs.MoveNext()
                Loop
                ' The list is bound only after it is fully built, and SelectedIndex is set last,
                ' once items exist. For example, if the match is the third record, i is 2 and
                ' index 2 is selected.
                AccountCmb.DataSource = arrAccount
                AccountCmb.DisplayMember = "v1"
                AccountCmb.ValueMember = "v3"
                AccountCmb.SelectedIndex = accountIndex
            End If
            ' Runs even when the recordset is empty; in that case the combo stays unbound and
            ' empty.
            accountRs.Close()
            accountRs = Nothing
        Catch ex As Exception
            MsgBox(ex.Message & " accountRs.EOF - frmSync_Load")
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim oItems As Outlook.Items
        Dim objItems As Outlook.Items
        Dim objItem As Outlook.AppointmentItem
        Dim objJournalItem As Outlook.JournalItem
        Dim Explorer1 As Outlook.Explorer
        Dim objFolder As Outlook.MAPIFolder
        Dim objMail As Outlook.MailItem
        Dim olApp As Outlook.Application
        Dim Ftype As String

        Dim objNS As Outlook.NameSpace

        Try
            objNS = oai.oApp.GetNamespace("MAPI")
            objFolder = objNS.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderJournal)
            colJournal = objFolder.Items
        Catch ex As Exception
            MsgBox(ex.Message & " :0 colJournal - Button1_Click")
        End Try
        Dim i As Int32
        Dim sub1 As String
        Try
            ' Outlook collections are 1-based, so the loop runs from 1 to Count. Items of any
            ' other class are skipped, and each journal entry gets its own message box.
            For i = 1 To colJournal.Count
                If colJournal.Item(i).Class = Microsoft.Office.Interop.Outlook.OlObjectClass.olJournal Then

                    objJournalItem = colJournal.Item(i)
                    MsgBox("Outlook.OlObjectClass.olJournal" & objJournalItem.CreationTime.ToString)
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message & " :0.1 For Each objJournalItem In colJournal - Button1_Click")
        End Try

        Try

            'בחירת משתמש אם לא נבחר
            If AccountCmb.SelectedIndex < 0 Or AccountCmb.Text = "" Then
                MsgBox("בחר עובד")
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " :1 accountCmd - Button1_Click")
        End Try
        Try

        Catch ex As Exception

        End Try

        olApp = Nothing
        objNS = Nothing
        oItems = Nothing
        objItems = Nothing
        objItem = Nothing
    End Sub

    Private Sub frmSync_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' After this, the form cannot be shown again until oai is reassigned, because Load calls
        ' into it.
        oai = Nothing
    End Sub
End Class
