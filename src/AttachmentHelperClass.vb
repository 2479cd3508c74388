' Registers each added Outlook attachment as a wrapper under an increasing integer key, in a list
' shared by all instances of the helper. It removes an entry only when the caller passes the same
' wrapper that is stored under that key. Keys come from the per-instance counter intID, so helpers
' share one list but count separately.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook

Public Class AttachmentHelperClass

    Public intID As Integer
    Public oai As TorreVia.OutAddIn

    Shared AttachmentList As New AttachmentWrapperCollection

    ''' <summary>
    ''' Example: with intID at 3, the wrapper is stored under "3", "3" is returned and intID becomes
    ''' 4. If an exception is raised before the key is assigned, a message is shown and the function
    ''' returns Nothing.
    ''' </summary>
    Function AddAttch(ByVal Attachment As Microsoft.Office.Interop.Outlook.Attachment) As String
        Dim attWrap As AttachmentWrapper = New AttachmentWrapper
        Dim keyStr As String
        Try
            attWrap.Attachment = Attachment
            attWrap.oai = oai
            attWrap.AttachmentItem = Attachment
            Dim obj As Object = Nothing
            attWrap.Key = intID
            keyStr = CStr(intID)
            AttachmentList.item(keyStr) = attWrap

            AddAttch = keyStr
            intID = intID + 1
            attWrap = Nothing
            obj = Nothing
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Sub KillAttch(ByVal intID As Integer, ByVal attchWrap As TorreVia.AttachmentWrapper)
        On Error Resume Next
        Dim TestAttch As AttachmentWrapper

        TestAttch = AttachmentList.item(CStr(intID))
        ' The Is comparison checks object identity, so a different wrapper that has the same key
        ' is not removed.
        If TestAttch Is attchWrap Then
            AttachmentList.Remove(CStr(intID))
        Else
            Err.Raise(1, , "Unexpected Error in KillInsp")
        End If

        attchWrap = Nothing
        TestAttch = Nothing
    End Sub
End Class
