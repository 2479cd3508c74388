' Keeps Outlook attachments as wrapper objects in a string-keyed dictionary. Each wrapper holds
' one Attachment, its numeric key and the add-in object it reports back to. The item getter casts
' what it finds to AttachmentWrapper, so it expects entries stored through the item setter, as the
' helper class does, rather than through Add, which stores the Attachment itself. When a wrapper's
' close handler runs, it asks the add-in's attachment helper to drop the entry under its key and
' passes itself, so the helper can check that the slot still holds that wrapper.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook

Public Class AttachmentWrapperCollection
    Inherits System.Collections.DictionaryBase
    ''' <summary>
    ''' Dictionary.Add throws ArgumentException when myKey is already present; the item setter
    ''' overwrites an existing entry instead.
    ''' </summary>
    Public Sub Add(ByVal myAtt As Microsoft.Office.Interop.Outlook.Attachment, ByVal myKey As String)
        Dictionary.Add(myKey, myAtt)
    End Sub

    Default Public Property item(ByVal theKey As String) As AttachmentWrapper
        Get
            ' An unknown key gives Nothing, because the underlying Hashtable returns Nothing for a
            ' missing key and CType passes Nothing through.
            Return CType(Dictionary.Item(theKey), AttachmentWrapper)
        End Get
        Set(ByVal Value As AttachmentWrapper)
            Dictionary.Item(theKey) = Value
        End Set
    End Property
    ReadOnly Property Values() As System.Collections.ICollection
        Get
            Return Dictionary.Values
        End Get
    End Property

    Public Sub Remove(ByVal theKey As String)
        ' Removing a key that is not present does nothing.
        Dictionary.Remove(theKey)
    End Sub
End Class
Public Class AttachmentWrapper
    Public WithEvents thisMail As Microsoft.Office.Interop.Outlook.MailItem
    Public WithEvents thisInsp As Microsoft.Office.Interop.Outlook.Inspector
    Public thisAttch As Microsoft.Office.Interop.Outlook.Attachment
    Dim obj As Object
    'The variables set up link our class instance with 
    'it's position in both the Inspector and Mail collections
    Dim intID As Integer
    Dim tagBar As String = "My Bar"

    'These variables store info on our object
    Dim hasAttchInspector As Boolean 'Does the object have an Inspector?
    Dim hasWordEditor As Boolean
    Public oai As TorreVia.OutAddIn


    ''' <summary>
    ''' Unlike the Attachment setter, this setter also marks the wrapper as having an inspector;
    ''' AddAttch sets both properties to the same attachment.
    ''' </summary>
    Public Property AttachmentItem() As Microsoft.Office.Interop.Outlook.Attachment
        Get
            Return thisAttch
        End Get
        Set(ByVal Value As Microsoft.Office.Interop.Outlook.Attachment)
            thisAttch = Value
            hasAttchInspector = True
        End Set
    End Property

    Public Property Attachment() As Microsoft.Office.Interop.Outlook.Attachment
        Get
            Return thisAttch
        End Get
        Set(ByVal Value As Microsoft.Office.Interop.Outlook.Attachment)
            thisAttch = Value
        End Set
    End Property

    ''' <summary>
    ''' The Long value is stored in an Integer field, so a value outside the Integer range throws
    ''' OverflowException when it is set.
    ''' </summary>
    Public Property Key() As Long
        Get
            Return intID
        End Get
        Set(ByVal Value As Long)
            intID = Value
        End Set
    End Property
    Sub New()
        On Error Resume Next
        thisInsp = Nothing
        thisMail = Nothing
        thisAttch = Nothing
        obj = Nothing 'THE OBJECT (SUCH AS THE TOOLBAR BUTTON) IS INITIAILLY NOTHING
        hasWordEditor = False
    End Sub
    Private Sub thisMail_AttachmentRead(ByVal myAttachment As Microsoft.Office.Interop.Outlook.Attachment) Handles thisMail.AttachmentRead
        MsgBox("thisMail_AttachmentRead")
    End Sub


    Private Sub thisAttch_Activate()

    End Sub

    ''' <summary>
    ''' On Error Resume Next lets thisAttch be cleared even if oai or its helper is not set, or if
    ''' the helper raises an error because the stored wrapper differs.
    ''' </summary>
    Private Sub thisAttch_Close()
        On Error Resume Next
        Call oai.allAttchHelper.KillAttch(intID, Me)
       

        If oai.allInsp.Count = 1 Then
        End If
        thisAttch = Nothing
    End Sub

    ''' <summary>
    ''' ReleaseComObject is called until the count reaches zero, so every runtime-callable-wrapper
    ''' reference to comObj in this process is released, not just one; exceptions are caught and
    ''' ignored.
    ''' </summary>
    Private Sub DisposeObject(ByVal comObj As Object)
        Try
            If IsNothing(comObj) Then Exit Sub

            Dim releaseCount As Integer
            releaseCount = System.Runtime.InteropServices.Marshal.ReleaseComObject(comObj)
            While releaseCount > 0
                releaseCount = System.Runtime.InteropServices.Marshal.ReleaseComObject(comObj)
            End While
            ' comObj is ByVal, so this only clears the local copy. The caller's variable still holds
            ' the reference.
            comObj = Nothing
        Catch ex As SystemException
        Finally
            comObj = Nothing
        End Try
    End Sub
End Class
