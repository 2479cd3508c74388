' Wraps one Outlook inspector window and the item it shows, and adds a set of command bar buttons
' to that inspector's Standard bar. When the wrapped mail, contact, appointment or journal item
' raises Open, its handler shows the buttons meant for that item type and hides the others. Each
' button's tag is a fixed name followed by this wrapper's Key, so the same routine can also hide
' buttons with the other inspectors' suffixes on the bar. A button click opens a database
' connection through oai, reads the TPA020 row for oai.currSys and, if the connection is open,
' shows a form that is handed oai and this wrapper. On Close the wrapper hands itself to
' oai.allInspHelper.KillInsp, deletes its buttons and releases its COM item references, so Key
' must be set before Open and oai before any click or close.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Outlook

Public Class InspectorWrapper
    ''' <summary>
    ''' Owning add-in object. Every OnOF hiding loop, every click handler and Close read it, and
    ''' Close sets it to Nothing, so nothing may use it after the inspector closes.
    ''' </summary>
    Public oai As OutAddIn

    Dim obj
    ''' <summary>
    ''' Numeric suffix added to every button tag this wrapper creates or looks up, for example
    ''' "MishTask" &amp; 3 gives the tag "MishTask3". It is set only through Key.
    ''' </summary>
    Dim intID As Int32
    Dim tagBar As String = "My Bar"
    Dim hasMailInspector As Boolean
    Dim hasWordEditor As Boolean
    Public maxid As Integer

#Region "Interface variables"
    Public WithEvents thisMail As Microsoft.Office.Interop.Outlook.MailItem
    Public WithEvents thisContact As Microsoft.Office.Interop.Outlook.ContactItem
    Public WithEvents thisAppointmentItem As Microsoft.Office.Interop.Outlook.AppointmentItem
    Public WithEvents thisJournalItem As Microsoft.Office.Interop.Outlook.JournalItem
    Public WithEvents thisInsp As Microsoft.Office.Interop.Outlook.Inspector

    Private WithEvents cbb As CommandBarButton
    Private WithEvents CBBAbout As CommandBarButton
    Private WithEvents CBBDairy As CommandBarButton
    Private WithEvents CBBZipResolve As CommandBarButton
    Private WithEvents CBBMishpTask As CommandBarButton


    Private WithEvents CBBMishMail As CommandBarButton
    Private WithEvents CBBGlobMail As CommandBarButton
    Private WithEvents CBBMishMailAdd As CommandBarButton


    Private WithEvents CBBMishTask As CommandBarButton

    Private WithEvents CbbMishContact As CommandBarButton
    Private WithEvents CbbMishDairyHiuv As CommandBarButton

    Private WithEvents CbbDairySync As CommandBarButton

#End Region

#Region "Access Interface"
    ''' <summary>
    ''' Setting the mail item also marks the wrapper as holding a mail inspector. Each of the other
    ''' item setters clears that flag again.
    ''' </summary>
    Public Property MailItem() As Microsoft.Office.Interop.Outlook.MailItem
        Get
            Return thisMail
        End Get
        Set(ByVal Value As Microsoft.Office.Interop.Outlook.MailItem)
            thisMail = Value
            hasMailInspector = True
        End Set
    End Property

    Public Property ContactItem() As Microsoft.Office.Interop.Outlook.ContactItem
        Get
            Return thisContact
        End Get
        Set(ByVal Value As Microsoft.Office.Interop.Outlook.ContactItem)
            thisContact = Value
            hasMailInspector = False
        End Set
    End Property
    Public Property AppointmentItem() As Microsoft.Office.Interop.Outlook.AppointmentItem
        Get
            Return thisAppointmentItem
        End Get
        Set(ByVal Value As Microsoft.Office.Interop.Outlook.AppointmentItem)
            thisAppointmentItem = Value
            hasMailInspector = False
        End Set
    End Property

    Public Property JournalItem() As Microsoft.Office.Interop.Outlook.JournalItem
        Get
            Return thisJournalItem
        End Get
        Set(ByVal Value As Microsoft.Office.Interop.Outlook.JournalItem)
            thisJournalItem = Value
            hasMailInspector = False
        End Set
    End Property

    Public Property Inspector() As Microsoft.Office.Interop.Outlook.Inspector
        Get
            Return thisInsp
        End Get
        Set(ByVal Value As Microsoft.Office.Interop.Outlook.Inspector)
            thisInsp = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes intID as Int64 even though the field is Int32. Assigning a value outside the Int32
    ''' range raises an overflow error in the setter instead of truncating it.
    ''' </summary>
    Public Property Key() As Int64
        Get
            Return intID
        End Get
        Set(ByVal Value As Int64)
            intID = Value
        End Set
    End Property
#End Region


    ''' <summary>
    ''' Starts with no inspector, item, buttons or Word-editor flag. The properties and the Open
    ''' handlers fill these in later, and On Error Resume Next stops any failure here from aborting
    ''' construction.
    ''' </summary>
    Public Sub New()
        On Error Resume Next
        thisInsp = Nothing
        thisMail = Nothing
        thisContact = Nothing
        thisAppointmentItem = Nothing
        thisJournalItem = Nothing

        cbb = Nothing
        CBBAbout = Nothing
        CBBDairy = Nothing
        CBBZipResolve = Nothing
        CBBMishpTask = Nothing

        CBBMishMail = Nothing
        CBBGlobMail = Nothing
        CBBMishMailAdd = Nothing

        CBBMishTask = Nothing

        CbbMishContact = Nothing
        CbbMishDairyHiuv = Nothing

        CbbDairySync = Nothing

        obj = Nothing

        hasWordEditor = False

    End Sub

#Region "My Files"

#Region "CbbMishMail buttons"
    ''' <summary>
    ''' Shows or hides the mail-save button for this inspector. It first hides any unsuffixed
    ''' "MishMailSave" button and every "MishMailSave&lt;i&gt;" button whose suffix differs from
    ''' Key. It then finds this wrapper's own button by tag, creates it if it is missing, and sets
    ''' its caption, icon and visibility from blnShow. oItem is not read.
    ''' </summary>
    Private Sub CbbMishMailOnOF(ByVal oItem As Object, ByVal blnShow As Boolean)
        Dim cbs As CommandBar 'to keep track of CommandBar
        Dim cbbTemp As CommandBarButton
        Try
            ' Everything in this outer Try is best effort. If the inspector's bars or oai cannot
            ' be reached, hiding is skipped and the find-or-create step below still runs.
            cbs = thisInsp.CommandBars.Item("Standard")

            ' temp fix for problem with same ids
            Try
                ' FindControl returns Nothing when no control has this tag. Setting Visible on
                ' Nothing then throws, and the empty Catch turns that into "nothing to hide".
                cbbTemp = cbs.FindControl(, , "MishMailSave")
                cbbTemp.Visible = False
            Catch E As System.Exception
                ' Error Handler
            End Try

            ' Walks every id from 0 up to oai.allInspHelper.intID and skips only this wrapper's
            ' own suffix. With Key 3 and intID 5, buttons 0, 1, 2, 4 and 5 are hidden and button 3
            ' is left for the step below. The Integer-to-String comparison is done numerically by
            ' VB.
            For i As Integer = 0 To oai.allInspHelper.intID
                If i <> CStr(Me.Key) Then
                    Try
                        cbbTemp = cbs.FindControl(, , "MishMailSave" & i)
                        cbbTemp.Visible = False
                    Catch E As System.Exception
                        ' Error
                    End Try
                End If
            Next
        Catch ex As System.Exception
            ' Error - command bar button probably doesn't exist
        End Try
        Try
            cbs = thisInsp.CommandBars.Item("Standard")
            If Not cbs Is Nothing Then
                ' The third FindControl argument is the Tag, so the lookup relies on the .Tag
                ' assignment made below when the button was first created.
                CBBMishMail = cbs.FindControl(, , "MishMailSave" & intID)

                If CBBMishMail Is Nothing Then
                    ' The third argument of Controls.Add is the control's Parameter, not its Tag.
                    ' A new button can only be found by tag after the With block sets .Tag.
                    CBBMishMail = cbs.Controls.Add(MsoControlType.msoControlButton, , "MishMailSave" & intID)
                End If

                ' Properties are reapplied on every call, whether the button was just created or
                ' found. Only Visible changes between calls, following blnShow.
                With CBBMishMail
                    .DescriptionText = "שמירת דואר במשפטית"
                    .BeginGroup = True
                    .Caption = "&שמור"
                    .FaceId = 2170
                    .Tag = "MishMailSave" & intID
                    .TooltipText = "שמירת דואר במשפטית"
                    .Style = MsoButtonStyle.msoButtonIconAndCaption
                    .Visible = blnShow
                End With
            End If

        Catch ex As SystemException
            MsgBox("CbbMishMailOnOF Exception: {0}", MsgBoxStyle.OKOnly, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Looks this wrapper's mail-save button up again by its suffixed tag and deletes it. If no
    ''' such button exists, Delete is called on Nothing and the error message box appears.
    ''' </summary>
    Private Sub CBBMishMailRemove()
        Dim cbs As CommandBar 'to keep track of CommandBar

        Try
            cbs = thisInsp.CommandBars.Item("Standard")
            Dim tskTemp As TaskItem
            CBBMishMail = cbs.FindControl(, , "MishMailSave" & intID)
            CBBMishMail.Delete()
        Catch ex As SystemException
            MsgBox("CBBMishMailRemove Exception: {0}", MsgBoxStyle.OKOnly, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same hide-others then find-or-create flow as the mail-save button, for the "MishMailAdd"
    ''' attach button. Here visibility also depends on the mail's Sent state.
    ''' </summary>
    Private Sub CbbMishMailAddOnOF(ByVal oItem As Object, ByVal blnShow As Boolean)
        Dim cbs As CommandBar 'to keep track of CommandBar
        Dim cbbTemp As CommandBarButton
        Try
            cbs = thisInsp.CommandBars.Item("Standard")

            ' temp fix for problem with same ids
            Try
                cbbTemp = cbs.FindControl(, , "MishMailAdd")
                cbbTemp.Visible = False
            Catch E As System.Exception
                ' Error Handler
            End Try

            For i As Integer = 0 To oai.allInspHelper.intID
                If i <> CStr(Me.Key) Then
                    Try
                        cbbTemp = cbs.FindControl(, , "MishMailAdd" & i)
                        cbbTemp.Visible = False
                    Catch E As System.Exception
                        ' Error
                    End Try
                End If

            Next

        Catch ex As System.Exception
            ' Error - command bar button probably doesn't exist
        End Try
        ' This extra lookup of the Standard bar only surfaces a failure to reach the bar in a
        ' message box. The next block fetches the bar again on its own.
        Try
            cbs = thisInsp.CommandBars.Item("Standard")
        Catch ex As SystemException
            MsgBox("CbbMishMailOnOF Exception: {0}", MsgBoxStyle.OKOnly, ex.Message)
        End Try
        Try
            cbs = thisInsp.CommandBars.Item("Standard")
            If Not cbs Is Nothing Then
                CBBMishMailAdd = cbs.FindControl(, , "MishMailAdd" & intID)
                If CBBMishMailAdd Is Nothing Then
                    CBBMishMailAdd = cbs.Controls.Add(MsoControlType.msoControlButton, , "MishMailAdd" & intID)
                End If

                With CBBMishMailAdd
                    .DescriptionText = "צרף קובץ ממשפטית"
                    .BeginGroup = True
                    .Caption = "&צרף"
                    .FaceId = 2170
                    .Tag = "MishMailAdd" & intID
                    .TooltipText = "צרף קובץ ממשפטית"
                    .Style = MsoButtonStyle.msoButtonIconAndCaption

                    ' thisMail is only read when blnShow is True. Only thisMail_Open passes True,
                    ' so other item types never touch the possibly empty mail field.
                    If blnShow Then
                        ' Compares the Boolean's string form, so a sent mail ("True") hides the
                        ' attach button and an unsent draft shows it.
                        If thisMail.Sent.ToString = "True" Then
                            .Visible = False
                        Else
                            .Visible = True
                        End If
                    Else
                        .Visible = False
                    End If
                End With
            End If
        Catch ex As SystemException
            MsgBox("CbbMishMailAddOnOF Exception: {0}", MsgBoxStyle.OKOnly, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes this wrapper's attach button, found by its suffixed tag. A missing button leads to
    ''' the error message box.
    ''' </summary>
    Private Sub CbbMishMailAddRemove()
        Dim cbs As CommandBar 'to keep track of CommandBar

        Try
            cbs = thisInsp.CommandBars.Item("Standard")
            Dim tskTemp As MailItem
            CBBMishMailAdd = cbs.FindControl(, , "MishMailAdd" & intID)
            CBBMishMailAdd.Delete()
        Catch ex As SystemException
            MsgBox("CbbMishMailAddRemove Exception: {0}", MsgBoxStyle.OKOnly, ex.Message)
        End Try
    End Sub
#End Region

#Region "CbbMishContact buttons"
    ''' <summary>
    ''' Hide-others then find-or-create flow for the contact-save button, tagged "MishSaveCont" plus
    ''' Key. Its visibility comes straight from blnShow.
    ''' </summary>
    Private Sub CbbMishContactOnOF(ByVal oItem As Object, ByVal blnShow As Boolean)
        Dim cbs As CommandBar 'to keep track of CommandBar
        Dim cbbTemp As CommandBarButton
        Try
            cbs = thisInsp.CommandBars.Item("Standard")

            ' temp fix for problem with same ids
            Try
                cbbTemp = cbs.FindControl(, , "MishSaveCont")
                cbbTemp.Visible = False
            Catch E As System.Exception
                ' Error Handler
            End Try

            For i As Integer = 0 To oai.allInspHelper.intID
                If i <> CStr(Me.Key) Then
                    Try
                        cbbTemp = cbs.FindControl(, , "MishSaveCont" & i)
                        cbbTemp.Visible = False
                    Catch E As System.Exception
                        ' Error
                    End Try
                End If
            Next

        Catch ex As System.Exception
            ' Error - command bar button probably doesn't exist
        End Try

        Try
            cbs = thisInsp.CommandBars.Item("Standard")
            If Not cbs Is Nothing Then
                CbbMishContact = cbs.FindControl(, , "MishSaveCont" & intID)
                If CbbMishContact Is Nothing Then
                    CbbMishContact = cbs.Controls.Add(MsoControlType.msoControlButton, , "MishSaveCont" & intID)
                End If

                With CbbMishContact
                    .DescriptionText = "שמירת איש קשר במשפטית"
                    .BeginGroup = True
                    .Caption = "&משפטית"
                    .FaceId = 2170
                    .Tag = "MishSaveCont" & intID
                    .TooltipText = "שמירת איש קשר במשפטית"
                    .Style = MsoButtonStyle.msoButtonIconAndCaption
                    .Visible = blnShow
                End With
            End If
        Catch ex As SystemException
            MsgBox("CbbMishContactOnOF Exception: {0}", MsgBoxStyle.OKOnly, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the contact-save button by this wrapper's tag and deletes it. A missing button ends in
    ''' the message box.
    ''' </summary>
    Private Sub CBBMishContactRemove()
        Dim cbs As CommandBar 'to keep track of CommandBar

        Try
            cbs = thisInsp.CommandBars.Item("Standard")
            Dim tskTemp As TaskItem
            CbbMishContact = cbs.FindControl(, , "MishSaveCont" & intID)
            CbbMishContact.Delete()
        Catch ex As SystemException
            MsgBox("CBBMishContactRemove Exception: {0}", MsgBoxStyle.OKOnly, ex.Message)
        End Try
    End Sub
#End Region

#Region "CbbMishDairyHiuv buttons"
    ''' <summary>
    ''' Hide-others then find-or-create flow for the "MishDairyHiuv" button, which the appointment
    ''' handler shows and every other item handler hides.
    ''' </summary>
    Private Sub CbbMishDairyHiuvOnOF(ByVal oItem As Object, ByVal blnShow As Boolean)
        Dim cbs As CommandBar 'to keep track of CommandBar
        Dim cbbTemp As CommandBarButton
        Try
            cbs = thisInsp.CommandBars.Item("Standard")

            ' temp fix for problem with same ids
            Try
                cbbTemp = cbs.FindControl(, , "MishDairyHiuv")
                cbbTemp.Visible = False
            Catch E As System.Exception
                ' Error Handler
            End Try

            For i As Integer = 0 To oai.allInspHelper.intID
                If i <> CStr(Me.Key) Then
                    Try
                        cbbTemp = cbs.FindControl(, , "MishDairyHiuv" & i)
                        cbbTemp.Visible = False
                    Catch E As System.Exception
                        ' Error
                    End Try
                End If
            Next

        Catch ex As System.Exception
            ' Error - command bar button probably doesn't exist
        End Try

        Try
            cbs = thisInsp.CommandBars.Item("Standard")
            If Not cbs Is Nothing Then
                CbbMishDairyHiuv = cbs.FindControl(, , "MishDairyHiuv" & intID)
                If CbbMishDairyHiuv Is Nothing Then
                    CbbMishDairyHiuv = cbs.Controls.Add(MsoControlType.msoControlButton, , "MishDairyHiuv" & intID)
                End If

                With CbbMishDairyHiuv
                    .DescriptionText = "שמירת חיוב בגין פגישה במשפטית"
                    .BeginGroup = True
                    .Caption = "&חיוב במשפטית"
                    .FaceId = 2170
                    .Tag = "MishDairyHiuv" & intID
                    .TooltipText = "שמירת חיוב בגין פגישה במשפטית"
                    .Style = MsoButtonStyle.msoButtonIconAndCaption
                    .Visible = blnShow
                End With
            End If
        Catch ex As SystemException
            MsgBox("CbbMishDairyHiuvOnOF Exception: {0}", MsgBoxStyle.OKOnly, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes this wrapper's "MishDairyHiuv" button, located by its suffixed tag.
    ''' </summary>
    Private Sub CBBMishDairyHiuvRemove()
        Dim cbs As CommandBar 'to keep track of CommandBar

        Try
            cbs = thisInsp.CommandBars.Item("Standard")
            Dim tskTemp As TaskItem

            CbbMishDairyHiuv = cbs.FindControl(, , "MishDairyHiuv" & intID)
            CbbMishDairyHiuv.Delete()
        Catch ex As SystemException
            MsgBox("CBBMishDairyHiuvRemove Exception: {0}", MsgBoxStyle.OKOnly, ex.Message)
        End Try
    End Sub
#End Region

#Region "CbbDairySync buttons"
    ''' <summary>
    ''' Hide-others then find-or-create flow for the "DairySync" button. Like MishDairyHiuv, it is
    ''' shown only for appointment items.
    ''' </summary>
    Private Sub CbbDairySyncOnOF(ByVal oItem As Object, ByVal blnShow As Boolean)
        Dim cbs As CommandBar 'to keep track of CommandBar
        Dim cbbTemp As CommandBarButton
        Try
            cbs = thisInsp.CommandBars.Item("Standard")

            ' temp fix for problem with same ids
            Try
                cbbTemp = cbs.FindControl(, , "DairySync")
                cbbTemp.Visible = False
            Catch E As System.Exception
                ' Error Handler
            End Try

            For i As Integer = 0 To oai.allInspHelper.intID
                If i <> CStr(Me.Key) Then
                    Try
                        cbbTemp = cbs.FindControl(, , "DairySync" & i)
                        cbbTemp.Visible = False
                    Catch E As System.Exception
                        ' Error
                    End Try
                End If
            Next

        Catch ex As System.Exception
            ' Error - command bar button probably doesn't exist
        End Try

        Try
            cbs = thisInsp.CommandBars.Item("Standard")
            If Not cbs Is Nothing Then
                CbbDairySync = cbs.FindControl(, , "DairySync" & intID)
                If CbbDairySync Is Nothing Then
                    CbbDairySync = cbs.Controls.Add(MsoControlType.msoControlButton, , "DairySync" & intID)
                End If

                With CbbDairySync
                    .DescriptionText = "סנכרון יומנים"
                    .BeginGroup = True
                    .Caption = "&סנכרון"
                    .FaceId = 2170
                    .Tag = "DairySync" & intID
                    .TooltipText = "שמירת חיוב בגין פגישה במשפטית"
                    .Style = MsoButtonStyle.msoButtonIconAndCaption
                    .Visible = blnShow
                End With
            End If
        Catch ex As SystemException
            MsgBox("CbbDairySync Exception: {0}", MsgBoxStyle.OKOnly, ex.Message)
        End Try
    End Sub
#End Region

#Region "CBBMishTask buttons"
    ''' <summary>
    ''' Hide-others then find-or-create flow for the task button, tagged "MishTask" plus Key. It
    ''' uses a different FaceId from the other buttons, and every Open handler shown here passes
    ''' False.
    ''' </summary>
    Private Sub CBBMishTaskOnOff(ByVal oItem As Object, ByVal blnShow As Boolean)
        Dim cbs As CommandBar 'to keep track of CommandBar
        Dim cbbTemp As CommandBarButton
        Try
            cbs = thisInsp.CommandBars.Item("Standard")

            ' temp fix for problem with same ids
            Try
                cbbTemp = cbs.FindControl(, , "MishTask")
                cbbTemp.Visible = False
            Catch E As System.Exception
                ' Error Handler
            End Try

            For i As Integer = 0 To oai.allInspHelper.intID
                If i <> CStr(Me.Key) Then
                    Try
                        cbbTemp = cbs.FindControl(, , "MishTask" & i)
                        cbbTemp.Visible = False
                    Catch E As System.Exception
                        ' Error
                    End Try
                End If
            Next

        Catch ex As System.Exception
            ' Error - command bar button probably doesn't exist
        End Try

        Try
            cbs = thisInsp.CommandBars.Item("Standard")
            If Not cbs Is Nothing Then
                CBBMishTask = cbs.FindControl(, , "MishTask" & intID)
                If CBBMishTask Is Nothing Then
                    CBBMishTask = cbs.Controls.Add(MsoControlType.msoControlButton, , "MishTask" & intID)
                End If

                With CBBMishTask
                    .DescriptionText = "עדכון משימה למשפטית"
                    .BeginGroup = True
                    .Caption = "&משפטית"
                    .FaceId = 4211
                    .Tag = "MishTask" & intID
                    .TooltipText = "עדכון משימה למשפטית"
                    .Style = MsoButtonStyle.msoButtonIconAndCaption
                    .Visible = blnShow
                End With
            End If
        Catch ex As SystemException
            MsgBox("CBBMishTaskOnOff Exception: {0}", MsgBoxStyle.OKOnly, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the task button by this wrapper's tag and deletes it. thisInsp_Close calls it, so a
    ''' missing task button there shows this method's error message.
    ''' </summary>
    Private Sub CBBMishTaskRemove()
        Dim cbs As CommandBar 'to keep track of CommandBar

        Try
            cbs = thisInsp.CommandBars.Item("Standard")
            Dim tskTemp As TaskItem
            CBBMishTask = cbs.FindControl(, , "MishTask" & intID)
            CBBMishTask.Delete()
        Catch ex As SystemException
            MsgBox("CBBMishTaskRemove Exception: {0}", MsgBoxStyle.OKOnly, ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Opens the connection, reads the TPA020 row for the current system, then shows frmMishMail
    ''' with oai and this wrapper attached. The form appears only if the connection ends up open,
    ''' whether or not the query step failed.
    ''' </summary>
    Private Sub CbbMishMail_click(ByVal Ctrl As CommandBarButton, _
     ByRef CancelDefault As Boolean) Handles CBBMishMail.Click
        Dim fMishMail As New frmMishMail()
        ' Count records the last step reached, so the message in the Catch below tells which step
        ' failed. 2 means openConnection threw, 3 means building the query threw, and 4 means
        ' opening the recordset threw.
        Dim Count As Integer = 1 'Debug Count
        Dim strMsg As String
        Dim msgResult As MsgBoxResult
        Dim msgStyle As MsgBoxStyle
        Dim strTitle As String
        Try

            Count = 2 'Debug Count
            Me.oai.openConnection()

            Count = 3 'Debug Count
            ' Doubles any single quote in currSys so it stays inside the SQL literal. A value A'B
            ' becomes 'A''B' in the query.
            Dim strSql As String = "SELECT * from TPA020 where TPA020.ID = '" + Replace(Me.oai.currSys, "'", "''") + "'"

            Count = 4
            ' Opens oai.dcfn forward-only and read-only over the shared connection. The form is
            ' left to read that recordset.
            oai.dcfn.Open(strSql, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            Count = 5

        Catch ex As SystemException
            MsgBox(ex.Message & "1 - " & Count, MsgBoxStyle.OKOnly)
        End Try

        ' The form is gated on the connection state rather than on the Try above. A failed
        ' recordset open with a live connection still shows the form.
        If oai.oleDbConn.State = ConnectionState.Open Then
            Try
                With fMishMail
                    .oai = Me.oai
                    .oaiIW = Me
                    ' Show is modeless, and DoEvents lets Outlook's message loop paint the new
                    ' form before the click handler returns.
                    .Show()
                    System.Windows.Forms.Application.DoEvents()
                End With
            Catch ex As SystemException
                MsgBox("CBBAbout Exception: {2}" & Err.Description, MsgBoxStyle.OKOnly)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Same connect, query and show sequence as the mail-save click, opening frmMishMailAdd.
    ''' Failures before the form is shown are swallowed without a message.
    ''' </summary>
    Private Sub CbbMishMailAdd_click(ByVal Ctrl As CommandBarButton, _
   ByRef CancelDefault As Boolean) Handles CBBMishMailAdd.Click
        Dim fMishMailAdd As New frmMishMailAdd()
        Dim strMsg As String
        Dim msgResult As MsgBoxResult
        Dim msgStyle As MsgBoxStyle
        Dim strTitle As String

        Try
            Me.oai.openConnection()

            Dim strSql As String = "SELECT * from TPA020 where TPA020.ID = '" + Replace(Me.oai.currSys, "'", "''") + "'"

            oai.dcfn.Open(strSql, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        Catch ex As SystemException
        End Try

        If oai.oleDbConn.State = ConnectionState.Open Then
            Try
                With fMishMailAdd
                    .oai = Me.oai
                    .oaiIW = Me
                    .Show()
                    System.Windows.Forms.Application.DoEvents()
                End With
            Catch ex As SystemException
                MsgBox("CbbMishMailAdd_click Exception: {1}" & Err.Description, MsgBoxStyle.OKOnly)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Same connect, query and show sequence for frmContacts. setTatCmbVis is called on the form
    ''' before Show.
    ''' </summary>
    Private Sub CbbMishContact_click(ByVal Ctrl As CommandBarButton, _
        ByRef CancelDefault As Boolean) Handles CbbMishContact.Click
        Dim fConts As New frmContacts()

        Try
            Me.oai.openConnection()

            Dim strSql As String = "SELECT * from TPA020 where TPA020.ID = '" + Replace(Me.oai.currSys, "'", "''") + "'"

            oai.dcfn.Open(strSql, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        Catch ex As SystemException
        End Try

        If oai.oleDbConn.State = ConnectionState.Open Then
            Try
                With fConts
                    .oai = Me.oai
                    .oaiIW = Me
                    .setTatCmbVis()
                    .Show()
                    System.Windows.Forms.Application.DoEvents()
                End With
            Catch ex As SystemException
                MsgBox("CBBAbout Exception: {0}" & Err.Description, MsgBoxStyle.OKOnly)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Same connect, query and show sequence for frmDairyHiuv. Query errors are swallowed, and the
    ''' form depends only on the connection state.
    ''' </summary>
    Private Sub CbbMishDairyHiuv_click(ByVal Ctrl As CommandBarButton, _
       ByRef CancelDefault As Boolean) Handles CbbMishDairyHiuv.Click
        Dim fDairyHiuv As New frmDairyHiuv()
        Try
            Me.oai.openConnection()

            Dim strSql As String = "SELECT * from TPA020 where TPA020.ID = '" + Replace(Me.oai.currSys, "'", "''") + "'"

            oai.dcfn.Open(strSql, oai.oleDbConn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        Catch ex As SystemException
        End Try

        If oai.oleDbConn.State = ConnectionState.Open Then
            Try
                With fDairyHiuv
                    .oai = Me.oai
                    .oaiIW = Me
                    .Show()
                    System.Windows.Forms.Application.DoEvents()
                End With
            Catch ex As SystemException
                MsgBox("fDairy Exception: {0}" & Err.Description, MsgBoxStyle.OKOnly)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Skips the connection and query steps and passes a new frmSync, given only oai, to
    ''' oai.showForm.
    ''' </summary>
    Private Sub CbbDairySync_click(ByVal Ctrl As CommandBarButton, _
       ByRef CancelDefault As Boolean) Handles CbbDairySync.Click
        Dim fSync As New frmSync()
        fSync.oai = Me.oai
        oai.showForm(fSync)
    End Sub
#End Region

#Region "Access Inspector Interaction"
    ''' <summary>
    ''' For a mail item, only the mail-save button and the attach button (the latter only if the
    ''' mail is unsent) are shown. Every other button is hidden.
    ''' </summary>
    Private Sub thisMail_Open(ByRef Cancel As Boolean) Handles thisMail.Open
        Try

            ' Each OnOF call also hides the same kind of button for other inspector suffixes, so
            ' the call order only affects which button is processed first.
            CbbMishMailOnOF(thisMail, True)
            Me.CBBMishTaskOnOff(thisMail, False)

            CbbMishContactOnOF(thisMail, False)
            CbbMishDairyHiuvOnOF(thisMail, False)

            CbbDairySyncOnOF(thisMail, False)
            CbbMishMailAddOnOF(thisMail, True)
        Catch ex As SystemException
        End Try
    End Sub


    ''' <summary>
    ''' The attachment-read handler catches and shows any error from its Try block.
    ''' </summary>
    Private Sub thisMail_AttachmentRead(ByVal myAttachment As Microsoft.Office.Interop.Outlook.Attachment) Handles thisMail.AttachmentRead
        Dim filePath As String
        Dim tmpFilePath As Object
        Try

        Catch ex As SystemException
            MsgBox(ex.Message, MsgBoxStyle.OKOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Appointments show the MishDairyHiuv and DairySync buttons and hide the task, contact,
    ''' mail-save and attach buttons.
    ''' </summary>
    Private Sub thisAppointmentItem_Open(ByRef Cancel As Boolean) Handles thisAppointmentItem.Open
        Try

            Me.CBBMishTaskOnOff(thisAppointmentItem, False)

            CbbMishContactOnOF(thisAppointmentItem, False)
            CbbMishMailOnOF(thisAppointmentItem, False)
            CbbMishMailAddOnOF(thisAppointmentItem, False)

            CbbMishDairyHiuvOnOF(thisAppointmentItem, True)
            CbbDairySyncOnOF(thisAppointmentItem, True)
        Catch ex As SystemException
        End Try
    End Sub

    ''' <summary>
    ''' Contacts show only the contact-save button. Any error here is reported in a message box
    ''' instead of being swallowed as in the mail and appointment handlers.
    ''' </summary>
    Private Sub thisContact_Open(ByRef Cancel As Boolean) Handles thisContact.Open 'when Marking Contact
        Try

            Me.CBBMishTaskOnOff(thisContact, False)
            CbbMishContactOnOF(thisContact, True)

            CbbMishMailOnOF(thisContact, False)
            CbbMishMailAddOnOF(thisContact, False)
            CbbMishDairyHiuvOnOF(thisContact, False)

            CbbDairySyncOnOF(thisContact, False)

        Catch ex As SystemException
            MsgBox("m_olContactItem_Open" & Err.Description, MsgBoxStyle.OKOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Journal items get none of the buttons. Every OnOF call passes False, which still creates the
    ''' buttons hidden if they do not exist yet.
    ''' </summary>
    Private Sub thisJournalItem_Open(ByRef Cancel As Boolean) Handles thisJournalItem.Open

        Try
            Me.CBBMishTaskOnOff(thisJournalItem, False)

            CbbMishContactOnOF(thisJournalItem, False)
            CbbMishMailOnOF(thisJournalItem, False)
            CbbMishMailAddOnOF(thisJournalItem, False)

            CbbMishDairyHiuvOnOF(thisJournalItem, False)
            CbbDairySyncOnOF(thisJournalItem, False)

        Catch ex As SystemException
            MsgBox("m_olJournalItemry_Open" & Err.Description, MsgBoxStyle.OKOnly)
        End Try
    End Sub

    Private Sub thisInsp_Activate() Handles thisInsp.Activate
    End Sub


    ''' <summary>
    ''' On Error Resume Next lets every cleanup step run even if an earlier one fails, for example
    ''' when a button has already been deleted.
    ''' </summary>
    Private Sub thisInsp_Close() Handles thisInsp.Close
        'Ensures proper removal of COM references
        On Error Resume Next
        ' Hands this wrapper and its id to oai.allInspHelper.KillInsp before its own buttons are
        ' deleted.
        oai.allInspHelper.KillInsp(Me.intID, Me)

        If oai.allInsp.Count = 1 Then
        End If

        ' Deletes only buttons this wrapper holds a reference to. A button type that was never
        ' created or found for this inspector is skipped.
        If Not CBBMishMail Is Nothing Then
            CBBMishMail.Delete()
        End If
        If Not CBBMishMailAdd Is Nothing Then
            CBBMishMailAdd.Delete()
        End If
        If Not CbbMishContact Is Nothing Then
            CbbMishContact.Delete()
        End If
        If Not CbbMishDairyHiuv Is Nothing Then
            CbbMishDairyHiuv.Delete()
        End If
        If Not CbbDairySync Is Nothing Then
            CbbDairySync.Delete()
        End If

        ' This looks the task button up again by tag and deletes it. If nothing is found, the
        ' Remove method shows its error message.
        CBBMishTaskRemove()

        ' Releases every COM reference held for the wrapped items. Then the inspector and oai
        ' references are dropped, so no handler may use them after Close.
        DisposeObject(thisMail)
        DisposeObject(thisAppointmentItem)
        DisposeObject(thisContact)
        DisposeObject(thisJournalItem)
        thisInsp = Nothing
        oai = Nothing

    End Sub

    ''' <summary>
    ''' Calls ReleaseComObject until it reports a count of zero. A wrapper with count 2 returns 1,
    ''' then 0, and the loop ends. A Nothing argument exits at once, and errors such as passing a
    ''' non-COM object are swallowed.
    ''' </summary>
    Private Sub DisposeObject(ByVal obj As Object)
        Try
            If obj Is Nothing Then
                Exit Sub
            End If

            While System.Runtime.InteropServices.Marshal.ReleaseComObject(obj) > 0
            End While

            ' obj is passed ByVal, so clearing it here changes only the local copy. The caller's
            ' field keeps its own reference.
            obj = Nothing
        Catch ex As SystemException
        Finally
            obj = Nothing
        End Try
    End Sub
#End Region

    Private Sub cbb_Click1(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles cbb.Click
    End Sub
End Class
