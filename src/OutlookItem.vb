''' <summary>
''' Wraps any item of an Outlook selection, so its class can be read before the caller knows
''' whether it is a mail, a contact or anything else.
''' </summary>
Public Class OutlookItem
    Private m_item As Object

    Public Sub New(ByVal item As Object)
        m_item = item
    End Sub

    Public ReadOnly Property ObjectClass() As Microsoft.Office.Interop.Outlook.OlObjectClass
        Get
            Return m_item.Class
        End Get
    End Property
End Class
