' Files an Outlook mail item, or one of its attachments, into a per-account document store. It
' looks up formatted account and file numbers, turns them into directory names, allocates the next
' document number, creates the account and file directories, adds a row to TLB035_Word_doc and
' finally writes the mail or attachment to disk. SaveFileInMish drives the sequence, and the other
' methods pass results through class fields: f_new_dir sets Location, F_BringDocNumber sets
' DocNoZer, and both read or rewrite Account_noStr and file_noStr in place. Settings come from the
' current row of oai.dcfn, so the path taken differs per office configuration. SaveFileInMish
' wraps each stage in its own Try, reports a failure in a message box and goes on to the next
' stage; only an empty Location stops it.
Imports Mail = Microsoft.Office.Interop.Outlook

''' <summary>
''' Holds the state of one filing operation; oai and mailItemDD must be assigned before
''' SaveFileInMish is called, since every method reads settings through oai and the save step writes
''' from mailItemDD.
''' </summary>
Public Class MishDocData
    Public oai As OutAddIn
    Public mailItemDD As Mail.MailItem
    Dim custRs As New ADODB.Recordset
    Dim fileRs As New ADODB.Recordset
    Dim tatRs As New ADODB.Recordset
    Dim arrCust As New ArrayList
    Dim arrFile As New ArrayList
    Dim arrSub As New ArrayList
    ''' <summary>
    ''' Account_noStr and file_noStr start as the formatted numbers read from the database and are
    ''' rewritten in place by each conversion step (prefix stripping, letter mapping, 8.3
    ''' shortening), so their value depends on how far the sequence has run.
    ''' </summary>
    Public Account_noStr, file_noStr As String
    ''' <summary>
    ''' Raw account and file keys as passed to SaveFileInMish; F_New_RecordAllTypes uses them as
    ''' database keys and F_BringDocNumber uses them for per-account or per-file numbering.
    ''' </summary>
    Dim Account_real, file_real As String
    Dim extenFile As String
    ''' <summary>
    ''' Reference text stored with the record; f_Simuchin builds it and F_New_RecordAllTypes may
    ''' append the document number.
    ''' </summary>
    Dim Simuchin As String
    ''' <summary>
    ''' Directory of the document relative to the configured root, set by f_new_dir; while it is
    ''' empty SaveFileInMish stops before recording or saving anything.
    ''' </summary>
    Dim Location As String
    ''' <summary>
    ''' DocNo is the seven-digit padded number used as the file name and record key; DocNoZer is the
    ''' same number without padding, e.g. "0000042" and "42".
    ''' </summary>
    Dim DocNo As String
    Dim DocNoZer As String
    Dim docType As String
    Dim docSubj As String
    Dim docSubSubj As String
    Dim descr As String
    Dim niman As String
    Dim worker As String
    Dim DateStr As String
    ''' <summary>
    ''' attNo 0 saves the whole message as an MSG file; any other value is taken as the 1-based
    ''' index into the mail's Attachments. dt becomes the document date only when it parses as a
    ''' date, and the remaining arguments are copied to fields for F_New_RecordAllTypes.
    ''' </summary>
    Public Sub SaveFileInMish(ByVal account_rl As String, ByVal file_rl As String, ByVal fileType As String, ByVal docT As String, ByVal docS As String, ByVal docSS As String, ByVal desc As String, ByVal towhom As String, ByVal work As String, ByVal attNo As Integer, ByVal dt As String)
        Dim newDir As String
        Dim accReal, fileReal As String
        Dim pos, k As Integer
        Dim AddNewRecorder As Boolean
        Dim runSql, sPath, MyName As String
        Dim DocWordRs As ADODB.Recordset
        Dim rsAccount As ADODB.Recordset
        Dim accLen As Integer
        Dim origFileNo As String

        Try
            ' If no row matches, Account_noStr keeps whatever value it already held, e.g. from an
            ' earlier call on the same instance.
            runSql = "select FrmtAccountNo from THA001_Av where Tax_Year = '0002' and System_No='" & _
            Replace(oai.currSys, "'", "''") & "' and Account_No = '" & Replace(account_rl, "'", "''") & "'"
            rsAccount = New ADODB.Recordset
            rsAccount.Open(runSql, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            If Not rsAccount.EOF Then
                rsAccount.MoveFirst()
                Account_noStr = rsAccount.Fields("FrmtAccountNo").Value.ToString
            End If
            rsAccount.Close()
            rsAccount = Nothing

            ' Same lookup for the formatted file number, scoped by system and by the raw account
            ' number.
            runSql = "SELECT FrmtFileNo from TLA011_File where File_No = '" & Replace(file_rl, "'", "''") & "' and System_No_001 = '" & Replace(oai.currSys, "'", "''") & _
            "' AND TLA011_File.Account_No_001= '" & Replace(account_rl, "'", "''") & "'"
            rsAccount = New ADODB.Recordset
            rsAccount.Open(runSql, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            If Not rsAccount.EOF Then
                rsAccount.MoveFirst()
                file_noStr = rsAccount.Fields("FrmtFileNo").Value.ToString
            End If
            rsAccount.Close()
            rsAccount = Nothing

            Account_real = account_rl
            file_real = file_rl
            extenFile = fileType
            '----------------------------------------------------------------------------
            'new properties
            docType = docT
            docSubj = docS
            docSubSubj = docSS
            descr = desc
            niman = towhom
            worker = work
            ' pos carries the attachment index into the save step; 0 selects saving the message
            ' itself.
            pos = attNo
            DateStr = dt
        Catch ex As Exception
            MsgBox("SaveFileInMish - 1 " & Err.Description)
        End Try
        Try
            ' The loop counts separators in this copy, so stripping file_noStr inside the loop
            ' does not change how many passes it makes.
            origFileNo = file_noStr
            ' Each "\" or "/" in the original file number runs the check again, so a file
            ' number that still begins with the account number after one strip is stripped
            ' again. Mid from accLen + 2 skips the account number and one separator: account "123"
            ' with file "123/45" gives "45".
            For k = 1 To Len(origFileNo)
                If "\" = Mid(origFileNo, k, 1) Then
                    accLen = Len(Trim(Account_noStr))
                    If Account_noStr = Left(file_noStr, accLen) Then
                        file_noStr = Mid(file_noStr, accLen + 2)
                    End If
                ElseIf "/" = Mid(origFileNo, k, 1) Then
                    accLen = Len(Trim(Account_noStr))
                    If Account_noStr = Left(file_noStr, accLen) Then
                        file_noStr = Mid(file_noStr, accLen + 2)
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox("SaveFileInMish - 2 " & Err.Description)
        End Try

        Try
            ' The Simuchin setting fixes the order of steps because f_Simuchin reads fields other
            ' steps set: setting "2" needs Location from f_new_dir and DocNoZer from
            ' F_BringDocNumber, and setting "7" needs DocNoZer.
            If oai.dcfn!Simuchin.Value.ToString = "2" Then
                'save <cust>\<file>\<doc>
                accReal = Account_noStr
                fileReal = file_noStr
                Account_noStr = f_get_mehisa(Account_noStr)
                file_noStr = f_get_mehisa(file_noStr)
                ' 8.3 shortening: a name longer than eight characters keeps eight, a dot and the
                ' next three, e.g. "ABCDEFGHIJKL" becomes "ABCDEFGH.IJK"; characters after the
                ' eleventh are dropped.
                If Len(Account_noStr) > 8 Then
                    Account_noStr = Left(Account_noStr, 8) & "." & Mid(Account_noStr, 9, 3)
                End If
                If Len(file_noStr) > 8 Then
                    file_noStr = Left(file_noStr, 8) & "." & Mid(file_noStr, 9, 3)
                End If
                ' The file name is mapped again after shortening; the inserted dot is left as it
                ' is.
                file_noStr = f_get_mehisa(file_noStr)

                ' F_BringDocNumber reads Account_real and file_real, which were set above, for
                ' per-account or per-file numbering.
                DocNo = F_BringDocNumber()
                newDir = f_new_dir() 'all the path except the Extension
                Simuchin = f_Simuchin(accReal, fileReal)
            ElseIf oai.dcfn!Simuchin.Value.ToString = "7" Then
                '---------------------------------------------------------------
                'brought the DocNumber before creating directories 
                'in order to bring also the zeroes before the first number (if needed)
                '---------------------------------------------------------------
                DocNo = F_BringDocNumber()
                newDir = f_new_dir()
                ' With setting "7" f_Simuchin returns DocNoZer alone, so the arguments do not
                ' affect the result.
                Simuchin = f_Simuchin(Account_noStr, file_noStr)
                ' These conversions change only the fields; Location was already fixed by
                ' f_new_dir.
                Account_noStr = f_get_mehisa(Account_noStr)
                file_noStr = f_get_mehisa(file_noStr)
                Account_noStr = f_get_mehisa(Account_noStr)
                If Len(Account_noStr) > 8 Then
                    Account_noStr = Left(Account_noStr, 8) & "." & Mid(Account_noStr, 9, 3)
                End If
                If Len(file_noStr) > 8 Then
                    file_noStr = Left(file_noStr, 8) & "." & Mid(file_noStr, 9, 3)
                End If
            Else
                ' The reference is built from the formatted numbers before conversion; settings
                ' other than "2" and "7" do not use DocNoZer, so it may come before numbering.
                Simuchin = f_Simuchin(Account_noStr, file_noStr)
                Account_noStr = f_get_mehisa(Account_noStr)
                file_noStr = f_get_mehisa(file_noStr)
                Account_noStr = f_get_mehisa(Account_noStr)
                If Len(Account_noStr) > 8 Then
                    Account_noStr = Left(Account_noStr, 8) & "." & Mid(Account_noStr, 9, 3)
                End If
                If Len(file_noStr) > 8 Then
                    file_noStr = Left(file_noStr, 8) & "." & Mid(file_noStr, 9, 3)
                End If
                DocNo = F_BringDocNumber()
                newDir = f_new_dir() 'all the path except the Extension
            End If

            ' For offices whose name begins with one particular five-character prefix, the
            ' reference is rebuilt from the converted names, replacing the value computed above.
            If Left(oai.dcfn!Office_Name.Value.ToString, 5) = "אלמוג" Then
                Simuchin = f_Simuchin(Account_noStr, file_noStr)
            End If

        Catch ex As Exception
            MsgBox("SaveFileInMish - 3 " & Err.Description)
        End Try

        Try
            ' Location is set by f_new_dir; if it is still empty (for example when Word_Dir is
            ' null), no record is added and no file is written.
            If Location = "" Then
                MsgBox("חסר מיקום מסמך, סגור טופס זה ונסה שוב!")
                Exit Sub
            Else
                ' Adds the document row keyed by the raw account and file numbers and DocNo.
                newDir = F_New_RecordAllTypes(Account_real, file_real, extenFile)
                If Location = "" Then
                    MsgBox("שגיאה במיקום מסמך!")
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            MsgBox("SaveFileInMish - 4 " & Err.Description)
        End Try

        Try

            ' The extension supplied by the caller is used as given in every branch, for the
            ' message and for an attachment alike.
            If pos = 0 Then
                '------------------------------------------------------
                'save the message as a msg file

                If oai.dcfn!New020_3.Value.ToString = "1" Then
                    mailItemDD.SaveAs(oai.win4groupdir & Location & "\" & DocNo & "." & extenFile, Mail.OlSaveAsType.olMSG)
                Else

                    If oai.dcfn!Office_Name.Value.ToString.Length >= 16 Then
                        ' For this office the path is the drive letter of win4groupdir plus
                        ' Location from its eighth character on, matching how f_new_dir built the
                        ' directory; e.g. win4groupdir "G:\x" and Location "ABCDEFG\12\45" give
                        ' "G:\12\45".
                        If oai.dcfn!Office_Name.Value.ToString.Substring(0, 16) = "ד. כרמלי ושותפים" Then
                            mailItemDD.SaveAs(oai.win4groupdir.Substring(0, 1) & ":" & Location.Substring(7, Location.Length - 7) & "\" & DocNo & "." & extenFile, Mail.OlSaveAsType.olMSG)
                        Else
                            mailItemDD.SaveAs(Location & "\" & DocNo & "." & extenFile, Mail.OlSaveAsType.olMSG)
                        End If
                    Else
                        mailItemDD.SaveAs(Location & "\" & DocNo & "." & extenFile, Mail.OlSaveAsType.olMSG)
                    End If
                End If

            Else

                '------------------------------------------------------
                'save an attachment as a file
                If oai.dcfn!New020_3.Value.ToString = "1" Then
                    ' Attachments is 1-based, so pos is the attachment's position in the mail.
                    mailItemDD.Attachments(pos).SaveAsFile(oai.win4groupdir & Location & "\" & DocNo & "." & extenFile)
                Else
                    If oai.dcfn!Office_Name.Value.ToString.Length >= 16 Then
                        If oai.dcfn!Office_Name.Value.ToString.Substring(0, 16) = "ד. כרמלי ושותפים" Then
                            mailItemDD.Attachments(pos).SaveAsFile(oai.win4groupdir.Substring(0, 1) & ":" & Location.Substring(7, Location.Length - 7) & "\" & DocNo & "." & extenFile)
                        Else
                            mailItemDD.Attachments(pos).SaveAsFile(Location & "\" & DocNo & "." & extenFile)
                        End If
                    Else
                        mailItemDD.Attachments(pos).SaveAsFile(Location & "\" & DocNo & "." & extenFile)
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("SaveFileInMish - 5 " & Err.Description)
        End Try

        Exit Sub
    End Sub
    ''' <summary>
    ''' Allocates the next document number by the DocCount setting: "1" keeps one running counter in
    ''' the Credit field of a settings row, "2" continues from the highest number used for the
    ''' account, and "3" from the highest for the account and file. It returns the number padded to
    ''' seven digits and sets DocNoZer to the unpadded form; when DocCount is null it shows a
    ''' message and returns Nothing.
    ''' </summary>
    Public Function F_BringDocNumber() As String
        Dim rsDocNUm As ADODB.Recordset
        Dim docNumStr As String
        Dim nextDocNoStr As String

        Dim padPos As Integer
        Dim nextDocNo As Long

        rsDocNUm = New ADODB.Recordset
        Dim rsDocHelp As New ADODB.Recordset
        Try
            If IsDBNull(oai.dcfn!DocCount.Value) Then
                MsgBox("הגדר שיטה למספור מסמכי וורד בטופס פרמטרים")
                Exit Function
            End If
        Catch ex As Exception
            MsgBox("Doc-Count : F_BringDocNumber " & Err.Description)
        End Try
        Try
            If oai.dcfn!DocCount.Value.ToString = "1" Then
                ' Loads the row whose Credit field holds the last number issued by the global
                ' counter.
                rsDocHelp = oai.GetRecordsetToForm(nextDocNoStr, "glblawyer999", 1, "", "", True)
                If Not rsDocHelp.EOF Then
                    rsDocHelp.MoveFirst()
                    ' An empty counter is seeded from the highest document number in use.
                    If rsDocHelp!Credit.Value.ToString = "" Then
                        rsDocNUm = oai.GetRecordsetToForm(nextDocNoStr, "MaxDocNo", 1, "", "", False)
                        ' With codbc, f_get_last_document also checks the helper table and records
                        ' the number there, returning a padded value that is above what the helper
                        ' table already holds.
                        If oai.codbc Then
                            nextDocNoStr = f_get_last_document(CLng(rsDocNUm.Fields("MaxNo").Value.ToString) + 1)
                            ' Going through CLng removes the padding, e.g. "0000042" becomes 42.
                            DocNoZer = CLng(nextDocNoStr)
                        Else
                            If IsDBNull(rsDocNUm!MaxNo.Value) Then
                                DocNoZer = "1"
                                nextDocNoStr = "0000001"
                            Else
                                nextDocNo = CLng(rsDocNUm!MaxNo.Value.ToString) + 1
                                DocNoZer = nextDocNo
                                nextDocNoStr = nextDocNo
                            End If
                        End If
                    Else
                        If oai.codbc Then
                            ' With codbc the incremented counter goes through the same
                            ' helper-table check as the seeded case.
                            nextDocNoStr = f_get_last_document(CLng(rsDocHelp!Credit.Value) + 1)
                            DocNoZer = CLng(nextDocNoStr)
                        Else
                            ' For example, Credit "0000041" gives DocNoZer 42 and nextDocNoStr
                            ' "42", which is padded below to "0000042".
                            DocNoZer = CLng(rsDocHelp!Credit.Value) + 1
                            nextDocNoStr = CLng(rsDocHelp!Credit.Value) + 1
                        End If
                    End If
                    ' Pads to seven digits: a string of length n up to 6 gets 7 − n zeros, so "42"
                    ' passes five times and becomes "0000042"; a string of seven or more
                    ' characters is unchanged.
                    For padPos = nextDocNoStr.Length To 6 Step 1
                        nextDocNoStr = "0" & nextDocNoStr
                    Next
                    ' Writing the new number back before returning lets the next call continue
                    ' from it.
                    rsDocHelp!Credit.Value = nextDocNoStr
                    rsDocHelp.Update()

                    ' For offices with a particular five-character name prefix, the number is also
                    ' recorded in TLB035_Help under the fixed placeholder account and file numbers
                    ' that f_get_last_document reads; the stored value has "0" appended.
                    If Left(oai.dcfn!Office_Name.Value.ToString, 5) = "אלמוג" Then
                        rsDocNUm = oai.GetRecordsetToForm(nextDocNoStr, "TLB035_Help", 1, "", "", False)
                        rsDocNUm.AddNew()
                        rsDocNUm.Fields("Account_No_35").Value = "9999999999999999"
                        rsDocNUm.Fields("file_no_35").Value = "9999999999999999999999999"
                        rsDocNUm.Fields("Doc_No_35").Value = rsDocHelp!Credit.Value.ToString & "0"
                        rsDocNUm.Update()
                        rsDocNUm.Close()
                        rsDocNUm = Nothing
                    End If

                Else
                    ' No counter row exists yet: one is created and seeded from the highest
                    ' existing document number, or with "0000001" when there is none.
                    rsDocHelp.AddNew()
                    rsDocNUm = oai.GetRecordsetToForm(nextDocNoStr, "MaxDocNo", 1, "", "", False)
                    If IsDBNull(rsDocNUm!MaxNo.Value) Then
                        DocNoZer = "1"
                        rsDocHelp.Fields("Credit").Value = "0000001"
                    Else
                        If oai.codbc Then
                            nextDocNoStr = f_get_last_document(CLng(rsDocNUm.Fields("MaxNo").Value.ToString) + 1)
                            DocNoZer = CLng(nextDocNoStr)
                        Else
                            nextDocNo = CLng(rsDocNUm!MaxNo.Value.ToString) + 1
                            DocNoZer = nextDocNo
                            nextDocNoStr = nextDocNo
                            For padPos = nextDocNoStr.Length To 6 Step 1
                                nextDocNoStr = "0" & nextDocNoStr
                            Next
                        End If
                        rsDocHelp.Fields("Credit").Value = nextDocNoStr
                    End If
                    rsDocHelp.Update()
                    rsDocNUm.Close()
                    rsDocNUm = Nothing
                End If

                ' The result is read back from Credit so that it matches exactly what was stored.
                F_BringDocNumber = rsDocHelp!Credit.Value.ToString
                rsDocHelp.Close()
                rsDocHelp = Nothing
                Exit Function
            ElseIf oai.dcfn!DocCount.Value.ToString = "2" Then
                ' Per-account maximum; setting "3" below narrows it further to the file.
                rsDocNUm = oai.GetRecordsetToForm(nextDocNoStr, "MaxDocNo", 1, Account_real, "", False)
            ElseIf oai.dcfn!DocCount.Value.ToString = "3" Then
                rsDocNUm = oai.GetRecordsetToForm(nextDocNoStr, "MaxDocNo", 1, Account_real, file_real, False)
            End If
        Catch ex As Exception
            MsgBox("Doc-Count = 1: F_BringDocNumber " & Err.Description)
        End Try
        Try
            ' Shared tail for settings "2" and "3": a null or empty maximum restarts at "0000001",
            ' otherwise the maximum plus one is padded, e.g. MaxNo 41 gives "0000042" and DocNoZer
            ' "42".
            If Not rsDocNUm.EOF Then
                rsDocNUm.MoveFirst()
                If IsDBNull(rsDocNUm!MaxNo) Then
                    DocNoZer = "1"
                    F_BringDocNumber = "0000001"
                ElseIf rsDocNUm!MaxNo.Value.ToString = "" Then
                    DocNoZer = "1"
                    F_BringDocNumber = "0000001"
                Else
                    nextDocNo = CLng(rsDocNUm!MaxNo.Value.ToString) + 1
                    DocNoZer = nextDocNo
                    nextDocNoStr = nextDocNo
                    For padPos = nextDocNoStr.Length To 6 Step 1
                        nextDocNoStr = "0" & nextDocNoStr
                    Next
                    F_BringDocNumber = nextDocNoStr
                End If
            Else
                nextDocNo = CLng(rsDocNUm!MaxNo.Value) + 1
                DocNoZer = "1"
                F_BringDocNumber = "0000001"
            End If
            rsDocNUm.Close()
            rsDocNUm = Nothing
        Catch ex As Exception
            MsgBox("Doc-Count = 2: F_BringDocNumber " & Err.Description)
        End Try

    End Function

    ''' <summary>
    ''' Turns a number into a directory name by replacing each Hebrew letter with one Latin letter
    ''' and each backslash with an underscore, in place through Mid assignment, so the length stays
    ''' the same. The placeholder "9999999999999999" is returned unchanged. Any runtime error leaves
    ''' through L1 without setting a return value; for example an empty input makes Asc fail.
    ''' </summary>
    Public Function F_LocationStr(ByVal locationstr As String, ByVal sulam As String) As String
        On Error GoTo L1
        Dim newName As String
        Dim strTmp, nextChar As String
        Dim l As Integer
        Dim rename As Boolean
        Dim strLen As Integer


        l = 1
        strLen = Len(locationstr)

        '--------------------------------------------------------------------
        'check if the disk is a local disk and the first caracter is the disk name
        '--------------------------------------------------------------------
        If locationstr = "9999999999999999" Then
            F_LocationStr = locationstr
            Exit Function
        End If

        nextChar = Mid(locationstr, l, 1)
        ' A leading letter followed by a backslash gets an underscore after the letter unless
        ' sulam is "1", and scanning then starts at position 2; e.g. "C\ab" becomes "C_\ab" and
        ' then "C__ab".
        If ((Asc(nextChar) >= 65 And Asc(nextChar) <= 90 And Mid(locationstr, 2, 1) = "\") Or (Asc(nextChar) >= 97 And Asc(nextChar) <= 122 And Mid(locationstr, 2, 1) = "\")) Then
            If sulam <> "1" Then
                locationstr = nextChar & "_" & Mid(locationstr, 2, Len(locationstr) - 1)
                strLen = Len(locationstr)
                l = 2
            End If
        End If

        Do While True

            nextChar = Mid(locationstr, l, 1)

            Select Case True

                '--------------------------------------------------------------------
                'translate the heb letters to english letters
                '--------------------------------------------------------------------
                Case nextChar = "א"
                    Mid(locationstr, l, 1) = "t"

                Case nextChar = "ב"
                    Mid(locationstr, l, 1) = "c"

                Case nextChar = "ג"
                    Mid(locationstr, l, 1) = "d"

                Case nextChar = "ד"
                    Mid(locationstr, l, 1) = "s"

                Case nextChar = "ה"
                    Mid(locationstr, l, 1) = "v"

                Case nextChar = "ו"
                    Mid(locationstr, l, 1) = "u"

                Case nextChar = "ז"
                    Mid(locationstr, l, 1) = "z"

                Case nextChar = "ח"
                    Mid(locationstr, l, 1) = "j"

                Case nextChar = "ט"
                    Mid(locationstr, l, 1) = "y"

                Case nextChar = "י"
                    Mid(locationstr, l, 1) = "h"

                Case nextChar = "כ"
                    Mid(locationstr, l, 1) = "f"

                Case nextChar = "ך"
                    Mid(locationstr, l, 1) = "l"

                Case nextChar = "ל"
                    Mid(locationstr, l, 1) = "k"

                Case nextChar = "מ"
                    Mid(locationstr, l, 1) = "n"

                Case nextChar = "ם"
                    Mid(locationstr, l, 1) = "o"

                Case nextChar = "נ"
                    Mid(locationstr, l, 1) = "b"

                Case nextChar = "ן"
                    Mid(locationstr, l, 1) = "i"

                Case nextChar = "ס"
                    Mid(locationstr, l, 1) = "x"

                Case nextChar = "ע"
                    Mid(locationstr, l, 1) = "g"

                Case nextChar = "פ"
                    Mid(locationstr, l, 1) = "p"

                Case nextChar = "ף"
                    Mid(locationstr, l, 1) = "q"

                Case nextChar = "צ"
                    Mid(locationstr, l, 1) = "m"

                Case nextChar = "ק"
                    Mid(locationstr, l, 1) = "e"

                Case nextChar = "ר"
                    Mid(locationstr, l, 1) = "r"

                Case nextChar = "ש"
                    Mid(locationstr, l, 1) = "a"

                Case nextChar = "ת"
                    Mid(locationstr, l, 1) = "w"

                    '--------------------------------------------------------------------
                    'translate the the slash to underline
                    '--------------------------------------------------------------------
                Case nextChar = "\"
                    Mid(locationstr, l, 1) = "_"

            End Select
            l = l + 1
            ' Positions up to 12 are converted, and once position 12 has been handled the loop
            ' shows a message and stops. Any input of 12 or more characters therefore shows the
            ' message, even one of exactly 12 that was fully converted, and characters after the
            ' twelfth keep their original form.
            If l > 12 Then
                MsgBox("תקלה בהמרת שם מחיצה")
                Exit Do
            End If
            ' strLen was updated when an underscore was inserted, so the scan covers the
            ' lengthened string.
            If l > strLen Then
                Exit Do
            End If
        Loop
        F_LocationStr = locationstr
L0:
        Exit Function
L1:
        ' Resume L0 clears the error and leaves the function with no return value set.
        Resume L0
    End Function
    ''' <summary>
    ''' Builds and creates the account directory and, when a file number is present, the file
    ''' directory beneath it, then stores the path in Location without the win4groupdir prefix and
    ''' also returns it. Account_noStr and file_noStr are converted in place first, so callers see
    ''' the converted values afterwards. If Word_Dir is null it returns at once and Location keeps
    ''' its previous value.
    ''' </summary>
    Public Function f_new_dir() As String
        Dim targetDir As String
        Dim err_no As String
        Dim dirStr As String
        Dim foundDir As String
        Dim strTmp As String
        Dim accLen As Integer
        Dim stTmp As String

        Try
            If IsDBNull(oai.dcfn!Word_Dir.Value) Then
                Exit Function
            End If
        Catch ex As Exception
            MsgBox("f_new_dir : Word_Dir  - " & Err.Description)
        End Try
        Try
            If oai.dcfn!New020_3.Value.ToString = "1" Then
                strTmp = oai.win4groupdir.ToString & oai.dcfn!Word_Dir.Value.ToString
            Else
                strTmp = oai.dcfn!Word_Dir.Value.ToString
            End If
        Catch ex As Exception
            MsgBox("f_new_dir : New020_3  - " & Err.Description)
        End Try
        Try
            If Not IsDBNull(oai.dcfn!Compatibale) Then
                If oai.dcfn!Compatibale.Value.ToString = "1" Then
                    ' With Compatibale "1", a non-numeric file number that starts with the account
                    ' number loses that prefix and one separator.
                    If IsNumeric(Account_noStr) And IsNumeric(file_noStr) Then
                        accLen = Len(Trim(CDbl(Account_noStr).ToString))
                        If CDbl(Account_noStr) = CDbl(Left(file_noStr.ToString, accLen)) Then
                        End If
                    Else
                        accLen = Len(Trim(Account_noStr))
                        If Account_noStr = Left(file_noStr, accLen) Then
                            file_noStr = Mid(file_noStr, accLen + 2)
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            MsgBox("f_new_dir : Compatibale  - " & Err.Description)
        End Try
        Try
            ' After mapping, a numeric account is normalised through CDbl, which drops leading
            ' zeros, e.g. "00123" becomes "123"; both names are then shortened to 8.3 form.
            Account_noStr = F_LocationStr(Account_noStr, "")
            If IsNumeric(Account_noStr) Then
                Account_noStr = CStr(CDbl(Account_noStr))
            End If
            file_noStr = F_LocationStr(file_noStr, "")
            If Len(Account_noStr) > 8 Then
                Account_noStr = Left(Account_noStr, 8) & "." & Mid(Account_noStr, 9, 3)
            End If
            If Len(file_noStr) > 8 Then
                file_noStr = Left(file_noStr, 8) & "." & Mid(file_noStr, 9, 3)
            End If
        Catch ex As Exception
            MsgBox("f_new_dir : Account_noStr  - " & Err.Description)
        End Try
        Try
            ' When win4group is "1" the tree sits under win4groupdir; a separator is added only
            ' when Word_Dir has no trailing backslash.
            If oai.win4group = "1" Then
                If oai.dcfn!Word_Dir.Value.ToString.Substring(oai.dcfn!Word_Dir.Value.ToString.Length - 1, 1) = "\" Then
                    dirStr = oai.win4groupdir.ToString & oai.dcfn!Word_Dir.Value.ToString & Account_noStr
                Else
                    dirStr = oai.win4groupdir.ToString & oai.dcfn!Word_Dir.Value.ToString & "\" & Account_noStr
                End If
            Else
                If oai.dcfn!Word_Dir.Value.ToString.Substring(oai.dcfn!Word_Dir.Value.ToString.Length - 1, 1) = "\" Then
                    dirStr = oai.dcfn!Word_Dir.Value.ToString & Account_noStr
                Else
                    dirStr = oai.dcfn!Word_Dir.Value.ToString & "\" & Account_noStr
                End If
            End If

        Catch ex As Exception
            MsgBox("f_new_dir : win4group  - " & Err.Description)
        End Try
        '-----------------------------------------------------
        'checks if the path exists, and create it if it is not
        '-----------------------------------------------------
        Try
            ' err_no records the last step reached, so the message shows where the failure
            ' happened.
            err_no = "1"
            If oai.dcfn!Office_Name.Value.ToString.Length >= 16 Then
                If oai.dcfn!Office_Name.Value.ToString.Substring(0, 16) = "ד. כרמלי ושותפים" Then
                    err_no = "2"
                    targetDir = Trim(oai.win4groupdir.Substring(0, 1) & ":" & dirStr.Substring(7, dirStr.Length - 7))
                Else
                    err_no = "3"
                    targetDir = Trim(dirStr)
                End If
            Else
                err_no = "3"
                targetDir = Trim(dirStr)
            End If

            err_no = "4"
            ' Dir returns an empty string when the directory does not exist, and only then is it
            ' created; the account directory is handled before the file directory beneath it.
            foundDir = Dir(targetDir, FileAttribute.Directory)
            err_no = "5"
            If foundDir = "" Then
                err_no = "6"
                MkDir(targetDir)
                err_no = "7"
            End If
        Catch ex As Exception
            MsgBox("f_new_dir : Dir  - errStr = " & err_no & " - " & Err.Description)
        End Try


        Try
            ' Without a file number only the account directory is created and Location points at
            ' it.
            If file_noStr <> "" Then
                If oai.win4group.ToString = "1" Then
                    dirStr = oai.win4groupdir & oai.dcfn!Word_Dir.Value.ToString & "\" & Account_noStr & "\" & file_noStr
                Else
                    dirStr = oai.dcfn!Word_Dir.Value.ToString & "\" & Account_noStr & "\" & file_noStr
                End If
                If oai.dcfn!Office_Name.Value.ToString.Length >= 16 Then
                    If oai.dcfn!Office_Name.Value.ToString.Substring(0, 16) = "ד. כרמלי ושותפים" Then
                        targetDir = Trim(oai.win4groupdir.Substring(0, 1) & ":" & dirStr.Substring(7, dirStr.Length - 7))
                    Else
                        targetDir = Trim(dirStr)
                    End If
                Else
                    targetDir = Trim(dirStr)
                End If
                foundDir = Dir(targetDir, FileAttribute.Directory)
                If foundDir = "" Then
                    MkDir(targetDir)
                End If
                ' Location omits win4groupdir; SaveFileInMish adds it back when New020_3 is "1".
                If Right(oai.dcfn!Word_Dir.Value.ToString, 1) = "\" Then
                    Location = oai.dcfn!Word_Dir.Value.ToString & Account_noStr & "\" & file_noStr
                Else
                    Location = oai.dcfn!Word_Dir.Value.ToString & "\" & Account_noStr & "\" & file_noStr
                End If
            Else
                If Right(oai.dcfn!Word_Dir.Value.ToString, 1) = "\" Then
                    Location = oai.dcfn!Word_Dir.Value.ToString & Account_noStr
                Else
                    Location = oai.dcfn!Word_Dir.Value.ToString & "\" & Account_noStr
                End If
            End If

        Catch ex As Exception
            MsgBox("f_new_dir : file_noStr  - " & Err.Description)
        End Try


        Try
            f_new_dir = Location
        Catch ex As Exception
            MsgBox("f_new_dir : Location  - " & Err.Description)
        End Try

    End Function

    ''' <summary>
    ''' Adds a row to TLB035_Word_doc for the document being filed, keyed by system, tax year
    ''' "0002", the raw account and file numbers and DocNo. It fills the descriptive columns from
    ''' fields set by SaveFileInMish and from the mail item. errPunct names the column being written
    ''' so that an error message shows where it stopped. Update sits at the end of the last Try, so
    ''' an error in any column of that block skips it.
    ''' </summary>
    Public Function F_New_RecordAllTypes(ByVal cust_str As String, ByVal file_str As String, ByVal extention As String) As String
        Dim rsWordDoc As New ADODB.Recordset
        Dim errPunct As String


        Dim rsPerson As New ADODB.Recordset
        Dim rsCust As ADODB.Recordset
        rsCust = New ADODB.Recordset
        Try

            rsWordDoc = oai.GetRecordsetToForm("SELECT * FROM TLB035_Word_doc WHERE [Tax_Year_001] = '0002' AND  [System_No] = '" & Replace(oai.currSys, "'", "''") & "' AND [Account_No_001]= '" & Replace(cust_str, "'", "''") & "' AND [File_No] = '" & Replace(file_str, "'", "''") & "'", "TLB035_Word_doc", 1, "", "", False)
            rsWordDoc.AddNew()
            errPunct = "oai.currSys"
            rsWordDoc.Fields("system_no").Value = oai.currSys
            errPunct = "0002"
            rsWordDoc.Fields("Tax_Year_001").Value = "0002"
            errPunct = "cust_str"
            rsWordDoc.Fields("Account_No_001").Value = cust_str
            errPunct = "file_str"
            rsWordDoc.Fields("file_No").Value = file_str
            errPunct = "F_BringDocNumber"
            rsWordDoc.Fields("Doc_No").Value = DocNo
            errPunct = "VersionNo"
            rsWordDoc.Fields("VersionNo").Value = "0"
        Catch ex As Exception
            MsgBox("F_New_RecordAllTypes - " & Err.Description & "  " & errPunct)
        End Try
        Try
            errPunct = "Doc_Date"
            ' Date choice: a parseable dt wins; otherwise the mail's received date is used, but a
            ' received time later than today's midnight is replaced by today's date; any failure
            ' falls back to today.
            If Not IsDate(DateStr) Then
                If Not mailItemDD.ReceivedTime.ToString Is Nothing Then
                    If IsDate(mailItemDD.ReceivedTime.ToString) Then
                        If CDate(mailItemDD.ReceivedTime.ToString) > CDate(Date.Now.ToShortDateString) Then
                            rsWordDoc.Fields("Doc_Date").Value = Date.Now.ToShortDateString.ToString
                        Else
                            rsWordDoc.Fields("Doc_Date").Value = mailItemDD.ReceivedTime.Date.ToString
                        End If
                    Else
                        rsWordDoc.Fields("Doc_Date").Value = Date.Now.ToShortDateString.ToString
                    End If
                Else
                    rsWordDoc.Fields("Doc_Date").Value = Date.Now.ToShortDateString.ToString
                End If
            Else
                rsWordDoc.Fields("Doc_Date").Value = DateStr
            End If
        Catch ex As Exception
            rsWordDoc.Fields("Doc_Date").Value = Date.Now.ToShortDateString.ToString
        End Try

        Try
            errPunct = "Doc_Author"
            ' Text columns are cut to fixed widths: author and ToWhomOffice to 30, description to
            ' 80, SavedBy and ToWhom to 20; when the sender name is Nothing the author is the
            ' worker.
            If Not mailItemDD.SenderName Is Nothing Then
                If mailItemDD.SenderName.Length <= 30 Then
                    rsWordDoc.Fields("Doc_Author").Value = mailItemDD.SenderName
                Else
                    rsWordDoc.Fields("Doc_Author").Value = mailItemDD.SenderName.Substring(0, 30)
                End If
            Else
                rsWordDoc.Fields("Doc_Author").Value = worker

            End If

            errPunct = "Doc_Description"
            If descr.Length <= 80 Then
                rsWordDoc.Fields("Doc_Description").Value = descr
            Else
                rsWordDoc.Fields("Doc_Description").Value = descr.Substring(0, 80)
            End If

            errPunct = "Location"
            rsWordDoc.Fields("Location").Value = Location
            errPunct = "SavedBy"
            If worker.Length <= 20 Then
                rsWordDoc.Fields("SavedBy").Value = worker
            Else
                rsWordDoc.Fields("SavedBy").Value = worker.Substring(0, 20)
            End If

            ' Typed_By and AttorneyName take the worker name uncut.
            rsWordDoc.Fields("Typed_By").Value = worker

            errPunct = "ToWhomOffice"
            If niman.Length <= 30 Then
                rsWordDoc.Fields("ToWhomOffice").Value = niman
            Else
                rsWordDoc.Fields("ToWhomOffice").Value = niman.Substring(0, 30)
            End If

            errPunct = "AttorneyName"
            rsWordDoc.Fields("AttorneyName").Value = worker

            errPunct = "Towhom"
            If niman.Length <= 20 Then
                rsWordDoc.Fields("ToWhom").Value = niman
            Else
                rsWordDoc.Fields("ToWhom").Value = niman.Substring(0, 20)
            End If

            errPunct = "DocType"
            rsWordDoc.Fields("DocType").Value = docType

            errPunct = "DoC_Subject"
            rsWordDoc.Fields("DoC_Subject").Value = docSubj

            errPunct = "DocSubsubject"
            rsWordDoc.Fields("DocSubsubject").Value = docSubSubj

            errPunct = "Simuchin"
            ' Setting "7" stores the reference unchanged; the others append the unpadded number,
            ' e.g. "123\45" with DocNoZer "42" gives "123\45\42".
            If oai.dcfn!Simuchin.Value.ToString = "7" Then
                Simuchin = Simuchin
            Else
                Simuchin = Simuchin & "\" & DocNoZer
            End If
            rsWordDoc.Fields("Simuchin").Value = Simuchin

            errPunct = "LastSaved"
            rsWordDoc.Fields("LastSaved").Value = Date.Now().ToShortDateString

            errPunct = "extantion"
            rsWordDoc.Fields("extantion").Value = extention

            ' CreationPlace is set only when the Access data path, compared case-insensitively,
            ' equals one fixed local database path.
            If Not oai.codbc Then
                If LCase(oai.AccDataPath) = "c:\masig\minidata.mdb" Then
                    rsWordDoc.Fields("CreationPlace").Value = True
                End If
            End If

            rsWordDoc.Update()

            rsWordDoc.Close()
            rsWordDoc = Nothing

        Catch ex As Exception
            MsgBox("F_New_RecordAllTypes - " & Err.Description & "  " & errPunct)
        End Try
    End Function
    ''' <summary>
    ''' Builds the reference text for the Simuchin setting: "1" gives empty, "3" and "5" give
    ''' account\file, "4" gives the file alone, and "6" gives the file alone or account\file
    ''' depending on Compatibale. "7" gives DocNoZer, and "2" gives Location directly followed by
    ''' account\file\number, where CDbl drops the padding. Any other setting leaves the result
    ''' Nothing.
    ''' </summary>
    Private Function f_Simuchin(ByVal str_cust As String, ByVal str_file As String) As String
        ' בסימוכין

        If oai.dcfn!Simuchin.Value.ToString = "1" Then
            f_Simuchin = ""

        ElseIf oai.dcfn!Simuchin.Value.ToString = "2" Then
            'בסימוכין -- 2
            f_Simuchin = Location & str_cust & "\" & str_file & "\" & CDbl(DocNoZer)
        ElseIf oai.dcfn!Simuchin.Value.ToString = "3" Then
            'בסימוכין -- 3
            f_Simuchin = str_cust & "\" & str_file
        ElseIf oai.dcfn!Simuchin.Value.ToString = "4" Then
            'בסימוכין -- 4
            f_Simuchin = str_file
        ElseIf oai.dcfn!Simuchin.Value.ToString = "5" Then
            'בסימוכין -- 5
            f_Simuchin = str_cust & "\" & str_file
        ElseIf oai.dcfn!Simuchin.Value.ToString = "6" Then
            'בסימוכין -- 6
            If oai.dcfn!Compatibale.Value.ToString = "1" Then
                f_Simuchin = str_file
            Else
                f_Simuchin = str_cust & "\" & str_file

            End If
        ElseIf oai.dcfn!Simuchin.Value.ToString = "7" Then
            'בסימוכין -- 7
            f_Simuchin = DocNoZer

        End If

    End Function
    ''' <summary>
    ''' Applies the same letter mapping, drive-letter handling and 12-character limit as
    ''' F_LocationStr, but reads sulam from oai. It returns an empty input unchanged and has no
    ''' placeholder check and no error handler, so errors reach the caller's Try.
    ''' </summary>
    Public Function f_get_mehisa(ByVal locationstr As String) As String
        Dim strTmp, nextChar As String
        Dim l As Integer
        Dim strLen As Integer


        l = 1
        strLen = Len(locationstr)

        '--------------------------------------------------------------------
        'check if the disk is a local disk and the first caracter is the disk name
        '--------------------------------------------------------------------
        nextChar = Mid(locationstr, l, 1)
        If locationstr <> "" Then
            If ((Asc(nextChar) >= 65 And Asc(nextChar) <= 90 And Mid(locationstr, 2, 1) = "\") Or (Asc(nextChar) >= 97 And Asc(nextChar) <= 122 And Mid(locationstr, 2, 1) = "\")) Then
                If oai.sulam <> "1" Then
                    locationstr = nextChar & "_" & Mid(locationstr, 2, Len(locationstr) - 1)
                    strLen = Len(locationstr)
                    l = 2
                End If
            End If
        End If

        Do While True

            nextChar = Mid(locationstr, l, 1)

            Select Case True

                '--------------------------------------------------------------------
                'translate the heb letters to english letters
                '--------------------------------------------------------------------
                Case nextChar = "א"
                    Mid(locationstr, l, 1) = "t"

                Case nextChar = "ב"
                    Mid(locationstr, l, 1) = "c"

                Case nextChar = "ג"
                    Mid(locationstr, l, 1) = "d"

                Case nextChar = "ד"
                    Mid(locationstr, l, 1) = "s"

                Case nextChar = "ה"
                    Mid(locationstr, l, 1) = "v"

                Case nextChar = "ו"
                    Mid(locationstr, l, 1) = "u"

                Case nextChar = "ז"
                    Mid(locationstr, l, 1) = "z"

                Case nextChar = "ח"
                    Mid(locationstr, l, 1) = "j"

                Case nextChar = "ט"
                    Mid(locationstr, l, 1) = "y"

                Case nextChar = "י"
                    Mid(locationstr, l, 1) = "h"

                Case nextChar = "כ"
                    Mid(locationstr, l, 1) = "f"

                Case nextChar = "ך"
                    Mid(locationstr, l, 1) = "l"

                Case nextChar = "ל"
                    Mid(locationstr, l, 1) = "k"

                Case nextChar = "מ"
                    Mid(locationstr, l, 1) = "n"

                Case nextChar = "ם"
                    Mid(locationstr, l, 1) = "o"

                Case nextChar = "נ"
                    Mid(locationstr, l, 1) = "b"

                Case nextChar = "ן"
                    Mid(locationstr, l, 1) = "i"

                Case nextChar = "ס"
                    Mid(locationstr, l, 1) = "x"

                Case nextChar = "ע"
                    Mid(locationstr, l, 1) = "g"

                Case nextChar = "פ"
                    Mid(locationstr, l, 1) = "p"

                Case nextChar = "ף"
                    Mid(locationstr, l, 1) = "q"

                Case nextChar = "צ"
                    Mid(locationstr, l, 1) = "m"

                Case nextChar = "ק"
                    Mid(locationstr, l, 1) = "e"

                Case nextChar = "ר"
                    Mid(locationstr, l, 1) = "r"

                Case nextChar = "ש"
                    Mid(locationstr, l, 1) = "a"

                Case nextChar = "ת"
                    Mid(locationstr, l, 1) = "w"

                    '--------------------------------------------------------------------
                    'translate the the slash to underline
                    '--------------------------------------------------------------------
                Case nextChar = "\"
                    Mid(locationstr, l, 1) = "_"

            End Select

            l = l + 1
            If l > 12 Then
                MsgBox("תקלה בהמרת שם מחיצה")
                Exit Do
            End If
            If l > strLen Then
                Exit Do
            End If
        Loop

        f_get_mehisa = locationstr
    End Function
    ''' <summary>
    ''' Reconciles a candidate number with the highest number recorded in TLB035_Help under fixed
    ''' placeholder account and file numbers, records the result there as a new row and returns it
    ''' padded to seven digits. For example, candidate 42 with recorded maximum "0000050" gives
    ''' "0000051", and with maximum 30 it gives "0000042".
    ''' </summary>
    Public Function f_get_last_document(ByVal maxnum As String) As String
        Dim maxNumStr As String
        Dim rsDoNum As ADODB.Recordset
        Dim StrSQL As String
        Dim padPos As Integer
        On Error GoTo L0
        StrSQL = "SELECT max(Doc_No_35) as mx FROM TLB035_Help WHERE [Account_No_35] = '9999999999999999' and [file_no_35] = '9999999999999999999999999'"
        rsDoNum = New ADODB.Recordset
        rsDoNum.Open(StrSQL, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        If Not rsDoNum.EOF Then
            rsDoNum.MoveFirst()
            ' The larger of the candidate and one above the recorded maximum is taken.
            If CDbl(rsDoNum.Fields("mx").Value) < CDbl(maxnum) Then
                maxNumStr = maxnum
                For padPos = maxnum.Length To 6 Step 1
                    maxNumStr = "0" & maxNumStr
                Next
            Else
                maxNumStr = CDbl(rsDoNum.Fields("mx").Value) + 1
                For padPos = maxNumStr.Length To 6 Step 1
                    maxNumStr = "0" & maxNumStr
                Next
            End If
        Else
            maxNumStr = maxnum
            For padPos = maxnum.Length To 6 Step 1
                maxNumStr = "0" & maxNumStr
            Next
        End If
        rsDoNum.Close()
        rsDoNum = Nothing
        StrSQL = "SELECT * FROM TLB035_Help WHERE [Account_No_35] = '9999999999999999' and [file_no_35] = '9999999999999999999999999'"
        rsDoNum = New ADODB.Recordset
        rsDoNum.Open(StrSQL, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        ' Writing the row reserves the number, so the next call moves past it.
        rsDoNum.AddNew()
        rsDoNum.Fields("Account_No_35").Value = "9999999999999999"
        rsDoNum.Fields("file_no_35").Value = "9999999999999999999999999"
        rsDoNum.Fields("Doc_No_35").Value = maxNumStr
        rsDoNum.Update()
        f_get_last_document = maxNumStr
        rsDoNum.Close()
        rsDoNum = Nothing
        Exit Function
L0:
        ' On any error the number is raised by one and placed in the pending row, and Resume
        ' retries the failed statement; a failed insert, for example, is retried with the next
        ' number.
        maxNumStr = CDbl(maxNumStr) + 1
        For padPos = maxNumStr.Length To 6 Step 1
            maxNumStr = "0" & maxNumStr
        Next
        rsDoNum.Fields("Doc_No_35").Value = maxNumStr
        Resume
    End Function
End Class
