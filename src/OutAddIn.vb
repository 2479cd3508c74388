Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop

''' <summary>
''' The add-in's core. Connect hands it Outlook in InitHandler. It reads the settings, wraps every
''' item window in an InspectorWrapper, puts the save button on the main window, and holds what
''' the forms share: the connection to the office database, the TPA020 row of the current system
''' (dcfn) and the lookups behind every list (GetRecordsetToForm).
''' </summary>
Public Class OutAddIn
    Public oApp As Outlook.Application
    Public oleDbConn As ADODB.Connection = New ADODB.Connection
    Public dcfn As ADODB.Recordset = New ADODB.Recordset

    Public allInsp As InspectorWrapperCollection
    Public allInspHelper As InspectorHelperClass
    Public allAttchHelper As AttachmentHelperClass

    ' The settings, read from TorreVia.ini beside the add-in's dll (name=value lines).
    Public currSys As String
    Public SystemName As String
    Public currAccountNo As String
    Public AccDataPath As String
    Public codbc As Boolean
    Public win4group As String
    Public win4groupdir As String
    Public sulam As String
    Public TatFlag As Boolean
    Public BMCustNo As Boolean
    Public BMFileNo As Boolean

    Private WithEvents oInspectors As Outlook.Inspectors
    Private WithEvents CBBGlobMail As CommandBarButton

    Public Sub InitHandler(ByVal app As Outlook.Application, ByVal progId As String)
        Dim cbs As CommandBar
        oApp = app
        Try
            Dim line As String
            For Each line In System.IO.File.ReadAllLines(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Me.GetType().Assembly.Location), "TorreVia.ini"))
                If InStr(line, "=") > 1 Then
                    CallByName(Me, Trim(Left(line, InStr(line, "=") - 1)), CallType.Let, Trim(Mid(line, InStr(line, "=") + 1)))
                End If
            Next
        Catch ex As System.Exception
            MsgBox("InitHandler - TorreVia.ini - " & ex.Message)
        End Try

        allInsp = New InspectorWrapperCollection
        allInspHelper = New InspectorHelperClass
        allInspHelper.oai = Me
        allAttchHelper = New AttachmentHelperClass
        allAttchHelper.oai = Me
        oInspectors = oApp.Inspectors

        Try
            ' One button on the main window saves the mails selected there. Connect deletes it by
            ' this tag when the user unloads the add-in.
            cbs = oApp.ActiveExplorer().CommandBars.Item("Standard")
            CBBGlobMail = cbs.FindControl(, , "chosesys")
            If CBBGlobMail Is Nothing Then
                CBBGlobMail = cbs.Controls.Add(MsoControlType.msoControlButton, , "chosesys")
            End If
            With CBBGlobMail
                .DescriptionText = "שמירת דואר במשפטית"
                .BeginGroup = True
                .Caption = "&שמור"
                .FaceId = 2170
                .Tag = "chosesys"
                .TooltipText = "שמירת דואר במשפטית"
                .Style = MsoButtonStyle.msoButtonIconAndCaption
                .Visible = True
            End With
        Catch ex As SystemException
            MsgBox("InitHandler - chosesys - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lets go of Outlook, the windows' wrappers and the button. It also runs when InitHandler
    ''' never ran.
    ''' </summary>
    Public Sub UnInitHandler()
        Try
            closeConnection()
        Catch ex As SystemException
        End Try
        CBBGlobMail = Nothing
        oInspectors = Nothing
        allInsp = Nothing
        allInspHelper = Nothing
        allAttchHelper = Nothing
        oApp = Nothing
    End Sub

    Private Sub oInspectors_NewInspector(ByVal Inspector As Outlook.Inspector) Handles oInspectors.NewInspector
        allInspHelper.AddInsp(Inspector)
    End Sub

    Private Sub CBBGlobMail_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles CBBGlobMail.Click
        Dim fGlobMail As New frmGlobMail()
        fGlobMail.oai = Me
        showForm(fGlobMail)
    End Sub

    ''' <summary>
    ''' Shows a form the way the item windows' buttons do: it opens the connection and dcfn on the
    ''' current system's TPA020 row (forward-only, read-only), and shows the form when the
    ''' connection is open.
    ''' </summary>
    Friend Sub showForm(ByVal form As System.Windows.Forms.Form)
        Try
            openConnection()
            dcfn.Open(NewCommand("SELECT * FROM TPA020 WHERE TPA020.ID = ?", New Object() {currSys}), , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        Catch ex As SystemException
        End Try

        If oleDbConn.State = ConnectionState.Open Then
            Try
                form.Show()
                System.Windows.Forms.Application.DoEvents()
            Catch ex As SystemException
                MsgBox(form.Name & " Exception: " & Err.Description, MsgBoxStyle.OKOnly)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the connection to the database at AccDataPath, unless it is open already.
    ''' </summary>
    Public Sub openConnection()
        If oleDbConn.State <> ConnectionState.Open Then
            oleDbConn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AccDataPath)
        End If
    End Sub

    ''' <summary>
    ''' Closing the connection also closes dcfn and the forms' recordsets, so the next button
    ''' click opens them again.
    ''' </summary>
    Public Sub closeConnection()
        If oleDbConn.State = ConnectionState.Open Then
            oleDbConn.Close()
        End If
    End Sub

    ''' <summary>
    ''' The lookups behind the forms' lists. controlName names the list and mode how it is
    ''' searched: odd modes search and sort by name, even modes by number. text is what was typed
    ''' (empty lists all), param1 and param2 the customer or file it belongs to, and includeClosed
    ''' ("including closed files") lets closed files in. Each call returns a new, open, scrollable
    ''' recordset; those the caller adds rows to are updatable.
    ''' </summary>
    Public Function GetRecordsetToForm(ByVal text As String, ByVal controlName As String, ByVal mode As Integer, ByVal param1 As String, ByVal param2 As String, ByVal includeClosed As Boolean) As ADODB.Recordset
        Dim rs As New ADODB.Recordset
        Dim sql As String
        Dim values As New ArrayList
        Dim lockType As ADODB.LockTypeEnum = ADODB.LockTypeEnum.adLockReadOnly

        Select Case controlName
            Case "Custcmb"
                If mode <= 2 Then
                    sql = "SELECT name_009, FrmtAccountNo, Account_No FROM THA001_Av WHERE Tax_Year = '0002' AND System_No = ?"
                    values.Add(currSys)
                    If text <> "" Then
                        sql = sql & IIf(mode = 1, " AND name_009 LIKE ?", " AND FrmtAccountNo LIKE ?")
                        values.Add(text & "%")
                    End If
                Else
                    ' The customer who owns the file whose File_No is text.
                    sql = "SELECT c.name_009, c.FrmtAccountNo, c.Account_No FROM TLA011_File f INNER JOIN THA001_Av c ON c.Account_No = f.Account_No_001 AND c.System_No = f.System_No_001" & _
                        " WHERE c.Tax_Year = '0002' AND f.System_No_001 = ? AND f.File_No = ?"
                    values.Add(currSys)
                    values.Add(text)
                End If
                sql = sql & IIf(mode Mod 2 = 1, " ORDER BY name_009", " ORDER BY FrmtAccountNo")

            Case "Filecmb", "tatcmb"
                sql = "SELECT Description, FrmtFileNo, File_No FROM TLA011_File WHERE System_No_001 = ?"
                values.Add(currSys)
                If controlName = "tatcmb" Then
                    sql = sql & " AND MainFile_No = ? AND Account_No_001 = ?"
                    values.Add(param1)
                    values.Add(param2)
                Else
                    ' The main files only; the sub-files are listed by tatcmb.
                    sql = sql & " AND IFNULL(MainFile_No, '') = ''"
                    Select Case mode
                        Case 1, 2
                            sql = sql & " AND Account_No_001 = ?"
                            values.Add(param1)
                        Case 3, 4
                            sql = sql & " AND CivilCase_No = ?"
                            values.Add(text)
                        Case 5, 6
                            sql = sql & " AND Policy_No = ?"
                            values.Add(text)
                        Case 7, 8
                            sql = sql & " AND Claim_No = ?"
                            values.Add(text)
                    End Select
                End If
                ' Modes 3 to 8 search by a court number, the others by what was typed in the box.
                If text <> "" And (mode <= 2 Or mode >= 9) Then
                    sql = sql & IIf(mode Mod 2 = 1, " AND Description LIKE ?", " AND FrmtFileNo LIKE ?")
                    values.Add(text & "%")
                End If
                If Not includeClosed Then
                    sql = sql & " AND IFNULL(Closed, 0) = 0"
                End If
                sql = sql & IIf(mode Mod 2 = 1, " ORDER BY Description", " ORDER BY FrmtFileNo")

            Case "AccountCmb"
                sql = "SELECT Name_009, Account_No FROM THA001_Av WHERE Tax_Year = '0001' AND System_No = ? ORDER BY Name_009"
                values.Add(currSys)

            Case "DocTypecmb"
                sql = "SELECT Description FROM DocType ORDER BY Description"

            Case "Subjectcmb"
                sql = "SELECT Description, TableCode FROM DocSubject ORDER BY Description"

            Case "TatSbjcmb"
                sql = "SELECT SubDescription FROM DocSubSubject WHERE TableCode = ? ORDER BY SubDescription"
                values.Add(param1)

            Case "MaxDocNo"
                ' One row, NULL when there is no document in the scope: all, the customer, or the
                ' customer's file.
                sql = "SELECT MAX(Doc_No) AS MaxNo FROM TLB035_Word_doc WHERE 1 = 1"
                If param1 <> "" Then
                    sql = sql & " AND Account_No_001 = ?"
                    values.Add(param1)
                End If
                If param2 <> "" Then
                    sql = sql & " AND File_No = ?"
                    values.Add(param2)
                End If

            Case "glblawyer999"
                ' The office-wide document counter, kept in Credit.
                sql = "SELECT * FROM glblawyer999"
                lockType = ADODB.LockTypeEnum.adLockOptimistic

            Case "TLB035_Help"
                sql = "SELECT * FROM TLB035_Help WHERE Doc_No_35 = ?"
                values.Add(text)
                lockType = ADODB.LockTypeEnum.adLockOptimistic

            Case "TLB035_Word_doc"
                ' text is the caller's SELECT.
                sql = text
                lockType = ADODB.LockTypeEnum.adLockOptimistic

            Case Else
                Throw New ArgumentException("GetRecordsetToForm - " & controlName & " " & mode)
        End Select

        rs.Open(NewCommand(sql, values.ToArray()), , ADODB.CursorTypeEnum.adOpenStatic, lockType)
        Return rs
    End Function

    Private Function NewCommand(ByVal sql As String, ByVal values() As Object) As ADODB.Command
        Dim cmd As New ADODB.Command
        Dim value As Object
        cmd.ActiveConnection = oleDbConn
        cmd.CommandText = sql
        For Each value In values
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, value))
        Next
        Return cmd
    End Function
End Class
