' Stand-in for Microsoft.Office.Core (the Office command bars and the COM add-in list): plain
' classes that keep the buttons an add-in puts on a window's bars. Only what the add-in and its
' host call.
Namespace Microsoft.Office.Core

    ''' <summary>
    ''' The Office enums, command bars and COM add-in list are imitated only in their main
    ''' behaviour; the command bar, add-in list and button differences are noted below.
    ''' </summary>
    Public Enum MsoControlType
        msoControlButton = 1
    End Enum

    Public Enum MsoButtonStyle
        msoButtonIconAndCaption = 3
    End Enum

    Public Class CommandBars
        Private ReadOnly bars As New Dictionary(Of String, CommandBar)(StringComparer.OrdinalIgnoreCase)

        Public Sub New()
            ' Only one bar, named Standard, exists in this stub; an Office window has several
            ' command bars.
            bars("Standard") = New CommandBar
        End Sub

        ''' <summary>A bar that does not exist throws, as Office does.</summary>
        Default Public ReadOnly Property Item(ByVal Index As String) As CommandBar
            Get
                If Not bars.ContainsKey(Index) Then Throw New ArgumentException("No command bar named " & Index)
                Return bars(Index)
            End Get
        End Property
    End Class

    Public Class CommandBar
        Public ReadOnly Property Controls As New CommandBarControls

        ''' <summary>The first control whose Tag equals Tag, or Nothing.</summary>
        Public Function FindControl(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Tag As Object = Nothing, Optional ByVal Visible As Object = Nothing, Optional ByVal Recursive As Object = Nothing) As CommandBarButton
            For Each ctl As CommandBarButton In Controls
                ' Only Tag is compared here, and Type, Id, Visible and Recursive are ignored,
                ' unlike Office, which matches on each criterion it is given.
                If ctl.Tag = CStr(Tag) Then Return ctl
            Next
            Return Nothing
        End Function
    End Class

    Public Class CommandBarControls
        Implements IEnumerable

        Private ReadOnly list As New List(Of CommandBarButton)

        Public Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBarButton
            ' Type, Id, Parameter, Before and Temporary are ignored, so a button is always
            ' appended at the end, unlike Office, which honours the type and position asked for.
            Dim btn As New CommandBarButton(Me)
            list.Add(btn)
            Return btn
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Friend Sub Remove(ByVal btn As CommandBarButton)
            list.Remove(btn)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class CommandBarButton
        Private ReadOnly owner As CommandBarControls

        Public Property DescriptionText As String = ""
        Public Property BeginGroup As Boolean
        Public Property Caption As String = ""
        Public Property FaceId As Integer
        Public Property Tag As String = ""
        Public Property TooltipText As String = ""
        Public Property Style As MsoButtonStyle
        Public Property Visible As Boolean = True

        Public Event Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        Friend Sub New(ByVal owner As CommandBarControls)
            Me.owner = owner
        End Sub

        ''' <summary>Takes the button off its bar, so FindControl no longer finds it.</summary>
        Public Sub Delete(Optional ByVal Temporary As Object = Nothing)
            owner.Remove(Me)
        End Sub

        ''' <summary>Clicks the button: raises Click.</summary>
        Public Sub Execute()
            Dim cancel As Boolean = False
            RaiseEvent Click(Me, cancel)
        End Sub
    End Class

    Public Class COMAddIns
        Private ReadOnly list As New List(Of COMAddIn)

        Public Function Add(ByVal progID As String) As COMAddIn
            Dim addIn As New COMAddIn With {.ProgID = progID}
            list.Add(addIn)
            Return addIn
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Object) As COMAddIn
            Get
                ' A number is compared as text with ProgID here, and no match gives Nothing,
                ' whereas Office takes a number as a position in the list.
                Return list.Find(Function(a) a.ProgID = CStr(Index))
            End Get
        End Property
    End Class

    Public Class COMAddIn
        Public Property ProgID As String
        Public Property [Object] As Object
    End Class

End Namespace
