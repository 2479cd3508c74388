' Stand-in for Microsoft.Office.Interop.Outlook: the part of Outlook's object model that the
' add-in and its host call, as plain classes. Items raise Open, inspectors raise Activate and
' Close, Inspectors raises NewInspector. What Outlook does with an item's content is done plainly
' on files: SaveAs writes the mail's headers and body as text, SaveAsFile writes an attachment's
' bytes, Attachments.Add reads a file's bytes at once.
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlObjectClass
        olAppointment = 26
        olContact = 40
        olJournal = 42
        olMail = 43
    End Enum

    Public Enum OlSaveAsType
        olMSG = 3
    End Enum

    Public Enum OlFlagStatus
        olNoFlag = 0
        olFlagComplete = 1
    End Enum

    Public Enum OlDefaultFolders
        olFolderCalendar = 9
        olFolderJournal = 11
    End Enum

    Public Enum OlInspectorClose
        olDiscard = 1
    End Enum

    Public Class Application
        Public ReadOnly Property Explorers As New Explorers
        Public ReadOnly Property Inspectors As New Inspectors
        Public ReadOnly Property COMAddIns As New COMAddIns
        Private ReadOnly session As New [NameSpace]

        Public Function ActiveExplorer() As Explorer
            If Explorers.Count = 0 Then Return Nothing
            ' The first explorer added is returned, not the one that is active, as Outlook would
            ' return.
            Return Explorers.Item(1)
        End Function

        Public Function GetNamespace(ByVal Type As String) As [NameSpace]
            ' Type is ignored here, whereas Outlook accepts only "MAPI".
            Return session
        End Function
    End Class

    Public Class Explorers
        Private ReadOnly list As New List(Of Explorer)

        Public Function Add() As Explorer
            Dim exp As New Explorer
            list.Add(exp)
            Return exp
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Explorer
            Get
                Return list(Index - 1)
            End Get
        End Property
    End Class

    Public Class Explorer
        Public ReadOnly Property CommandBars As New CommandBars
        Public ReadOnly Property Selection As New Selection
    End Class

    Public Class Selection
        Implements IEnumerable

        Private ReadOnly list As New List(Of Object)

        ''' <summary>The host's way of selecting an item in the explorer.</summary>
        Public Sub Add(ByVal item As Object)
            list.Add(item)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class Inspectors
        Private ReadOnly list As New List(Of Inspector)

        Public Event NewInspector(ByVal Inspector As Inspector)

        ''' <summary>Makes an inspector for the item and raises NewInspector; Display shows it.</summary>
        Public Function Add(ByVal Item As Object) As Inspector
            Dim insp As New Inspector(Me, Item)
            list.Add(insp)
            RaiseEvent NewInspector(insp)
            Return insp
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Friend Sub Remove(ByVal insp As Inspector)
            list.Remove(insp)
        End Sub
    End Class

    ''' <summary>The inspector's methods whose names its events take, as in Outlook's library.</summary>
    Public Interface _Inspector
        Sub Close(ByVal SaveMode As OlInspectorClose)
    End Interface

    Public Class Inspector
        Implements _Inspector

        Private ReadOnly owner As Inspectors

        Public ReadOnly Property CommandBars As New CommandBars
        Public ReadOnly Property CurrentItem As Object

        Public Event Activate()
        Public Event Close()

        Friend Sub New(ByVal owner As Inspectors, ByVal item As Object)
            Me.owner = owner
            CurrentItem = item
        End Sub

        ''' <summary>Opens the window: the item raises Open, then the window raises Activate.</summary>
        Public Sub Display(Optional ByVal Modal As Object = Nothing)
            Dim cancel As Boolean = False
            CType(CurrentItem, ItemBase).RaiseOpen(cancel)
            If Not cancel Then RaiseEvent Activate()
        End Sub

        Private Sub CloseWindow(ByVal SaveMode As OlInspectorClose) Implements _Inspector.Close
            ' SaveMode is ignored in this stub, whereas Outlook saves or discards the item's
            ' changes according to it.
            RaiseEvent Close()
            owner.Remove(Me)
        End Sub
    End Class

    ''' <summary>What every item of the stand-in shares: its class and its Open event.</summary>
    Public MustInherit Class ItemBase
        Public Property Subject As String = ""
        Public Property Body As String = ""
        Public Property CreationTime As Date = Date.Now
        Public Property Saved As Boolean

        Public Event Open(ByRef Cancel As Boolean)

        Public MustOverride ReadOnly Property [Class] As OlObjectClass

        Friend Sub RaiseOpen(ByRef cancel As Boolean)
            RaiseEvent Open(cancel)
        End Sub

        Public Sub Save()
            ' Only the Saved flag is set; nothing is written to a store, as Outlook would do.
            Saved = True
        End Sub
    End Class

    Public Class MailItem
        Inherits ItemBase

        Public Property SenderName As String = ""
        Public Property ReceivedTime As Date = New Date(4501, 1, 1)
        Public Property Sent As Boolean
        Public Property FlagStatus As OlFlagStatus
        Public ReadOnly Property Attachments As New Attachments

        Public Event AttachmentRead(ByVal Attachment As Attachment)

        Public Overrides ReadOnly Property [Class] As OlObjectClass
            Get
                Return OlObjectClass.olMail
            End Get
        End Property

        ''' <summary>Writes the mail's headers and body as text to Path.</summary>
        Public Sub SaveAs(ByVal Path As String, Optional ByVal Type As Object = Nothing)
            ' Type is ignored, so olMSG also gives this text, not a .msg file as in Outlook.
            Dim text As New System.Text.StringBuilder
            text.AppendLine("From: " & SenderName)
            text.AppendLine("Subject: " & Subject)
            text.AppendLine("Received: " & ReceivedTime.ToString("yyyy-MM-dd HH:mm:ss"))
            For Each att As Attachment In Attachments
                text.AppendLine("Attachment: " & att.FileName)
            Next
            text.AppendLine()
            text.Append(Body)
            System.IO.File.WriteAllText(Path, text.ToString())
        End Sub
    End Class

    Public Class Attachments
        Implements IEnumerable

        Private ReadOnly list As New List(Of Attachment)

        ''' <summary>Reads the file's bytes at once and names the attachment by what follows the
        ''' last "\" (or "/") of Source.</summary>
        Public Function Add(ByVal Source As Object, Optional ByVal Type As Object = Nothing, Optional ByVal Position As Object = Nothing, Optional ByVal DisplayName As Object = Nothing) As Attachment
            Dim path As String = CStr(Source)
            ' Type, Position and DisplayName are ignored; Outlook uses DisplayName as the name it
            ' shows.
            Dim att As New Attachment(Mid(path, InStrRev(path.Replace("/", "\"), "\") + 1), System.IO.File.ReadAllBytes(path))
            list.Add(att)
            Return att
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Attachment
            Get
                Return list(CInt(Index) - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class Attachment
        Public ReadOnly Property FileName As String
        Public ReadOnly Property Content As Byte()

        Public Sub New(ByVal fileName As String, ByVal content As Byte())
            Me.FileName = fileName
            Me.Content = content
        End Sub

        Public Sub SaveAsFile(ByVal Path As String)
            System.IO.File.WriteAllBytes(Path, Content)
        End Sub
    End Class

    Public Class ContactItem
        Inherits ItemBase

        Public Property FullName As String = ""
        Public Property CompanyName As String = ""
        Public Property Department As String = ""
        Public Property JobTitle As String = ""
        Public Property BusinessTelephoneNumber As String = ""
        Public Property Business2TelephoneNumber As String = ""
        Public Property HomeTelephoneNumber As String = ""
        Public Property Home2TelephoneNumber As String = ""
        Public Property OtherTelephoneNumber As String = ""
        Public Property MobileTelephoneNumber As String = ""
        Public Property BusinessFaxNumber As String = ""
        Public Property HomeFaxNumber As String = ""
        Public Property BusinessAddressStreet As String = ""
        Public Property BusinessAddressCity As String = ""
        Public Property BusinessAddressPostalCode As String = ""
        Public Property BusinessAddressCountry As String = ""
        Public Property BusinessAddressPostOfficeBox As String = ""
        Public Property HomeAddressStreet As String = ""
        Public Property HomeAddressCity As String = ""
        Public Property HomeAddressPostalCode As String = ""
        Public Property HomeAddressCountry As String = ""
        Public Property HomeAddressPostOfficeBox As String = ""
        Public Property Email1Address As String = ""
        Public Property Email2Address As String = ""
        Public Property Email3Address As String = ""

        Public Overrides ReadOnly Property [Class] As OlObjectClass
            Get
                Return OlObjectClass.olContact
            End Get
        End Property
    End Class

    Public Class AppointmentItem
        Inherits ItemBase

        Public Property Start As Date
        Public Property [End] As Date

        Public Overrides ReadOnly Property [Class] As OlObjectClass
            Get
                Return OlObjectClass.olAppointment
            End Get
        End Property
    End Class

    Public Class JournalItem
        Inherits ItemBase

        Public Overrides ReadOnly Property [Class] As OlObjectClass
            Get
                Return OlObjectClass.olJournal
            End Get
        End Property
    End Class

    ''' <summary>Only named as a type of unused locals.</summary>
    Public Class TaskItem
    End Class

    Public Class [NameSpace]
        Private ReadOnly folders As New Dictionary(Of OlDefaultFolders, MAPIFolder)

        Public Function GetDefaultFolder(ByVal FolderType As OlDefaultFolders) As MAPIFolder
            If Not folders.ContainsKey(FolderType) Then folders(FolderType) = New MAPIFolder
            Return folders(FolderType)
        End Function
    End Class

    Public Class MAPIFolder
        Public ReadOnly Property Items As New Items
    End Class

    Public Class Items
        Private ReadOnly list As New List(Of Object)

        ''' <summary>The host's way of putting an item into the folder.</summary>
        Public Sub Add(ByVal item As Object)
            ' The given object is stored as it stands, unlike Outlook's Items.Add, which takes an
            ' item type and returns a new item.
            list.Add(item)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                Return list(CInt(Index) - 1)
            End Get
        End Property
    End Class

End Namespace
