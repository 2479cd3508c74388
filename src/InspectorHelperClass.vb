Imports Microsoft.Office.Interop.Outlook

''' <summary>
''' The mirror of AttachmentHelperClass for item windows. It wraps each new inspector in an
''' InspectorWrapper and keeps the wrapper in oai.allInsp, keyed by the decimal text of intID,
''' until the window closes.
''' </summary>
Public Class InspectorHelperClass

    Public intID As Integer
    Public oai As TorreVia.OutAddIn

    ''' <summary>
    ''' The wrapper gets oai, the inspector, its key and its item before the item's Open fires,
    ''' because the buttons are made in the Open handlers. An inspector of any other item (a task,
    ''' say) is not wrapped and Nothing is returned.
    ''' </summary>
    Function AddInsp(ByVal Inspector As Microsoft.Office.Interop.Outlook.Inspector) As String
        Dim inspWrap As InspectorWrapper = New InspectorWrapper
        Dim tmpName As String
        Try
            inspWrap.oai = oai
            inspWrap.Inspector = Inspector
            inspWrap.Key = intID
            If TypeOf Inspector.CurrentItem Is MailItem Then
                inspWrap.MailItem = Inspector.CurrentItem
            ElseIf TypeOf Inspector.CurrentItem Is ContactItem Then
                inspWrap.ContactItem = Inspector.CurrentItem
            ElseIf TypeOf Inspector.CurrentItem Is AppointmentItem Then
                inspWrap.AppointmentItem = Inspector.CurrentItem
            ElseIf TypeOf Inspector.CurrentItem Is JournalItem Then
                inspWrap.JournalItem = Inspector.CurrentItem
            Else
                Exit Function
            End If
            tmpName = CStr(intID)
            oai.allInsp.item(tmpName) = inspWrap

            AddInsp = tmpName
            intID = intID + 1
            inspWrap = Nothing
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The entry is removed only if the stored wrapper is this exact instance. On Error Resume Next
    ''' swallows the raised error, so a mismatch or a missing key leaves the list unchanged.
    ''' </summary>
    Sub KillInsp(ByVal intID As Integer, ByVal insWrap As TorreVia.InspectorWrapper)
        On Error Resume Next
        Dim TestInsp As InspectorWrapper

        TestInsp = oai.allInsp.item(CStr(intID))
        If TestInsp Is insWrap Then
            oai.allInsp.Remove(CStr(intID))
        Else
            Err.Raise(1, , "Unexpected Error in KillInsp")
        End If

        insWrap = Nothing
        TestInsp = Nothing
    End Sub
End Class
