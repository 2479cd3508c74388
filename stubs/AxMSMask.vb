' Stand-in for AxMSMask, the Windows Forms wrapper of the Masked Edit ActiveX control: a plain
' text box. CtlText is its text, OcxState takes the designer's saved state (Nothing is accepted),
' and a key pressed in the box raises KeyDownEvent with the key's code.
Namespace AxMSMask

    Public Class AxMaskEdBox
        Inherits System.Windows.Forms.TextBox
        Implements System.ComponentModel.ISupportInitialize

        Public Event KeyDownEvent(ByVal sender As Object, ByVal e As MaskEdBoxEvents_KeyDownEvent)

        Public Property CtlText As String
            Get
                Return Text
            End Get
            Set(ByVal value As String)
                Text = value
            End Set
        End Property

        Public Property OcxState As System.Windows.Forms.AxHost.State

        Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            MyBase.OnKeyDown(e)
            RaiseEvent KeyDownEvent(Me, New MaskEdBoxEvents_KeyDownEvent(CShort(e.KeyCode)))
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class MaskEdBoxEvents_KeyDownEvent
        Public keyCode As Short

        Public Sub New(ByVal keyCode As Short)
            Me.keyCode = keyCode
        End Sub
    End Class

End Namespace
