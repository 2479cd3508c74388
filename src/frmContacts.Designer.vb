Partial Public Class frmContacts
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents btnAll As System.Windows.Forms.Button
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents gbSaveIN As System.Windows.Forms.GroupBox
    Friend WithEvents lblSub As System.Windows.Forms.Label
    Friend WithEvents tatcmb As System.Windows.Forms.ComboBox
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents lblCust As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Filecmb As System.Windows.Forms.ComboBox
    Friend WithEvents Custcmb As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmContacts))
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.Custcmb = New System.Windows.Forms.ComboBox
        Me.Filecmb = New System.Windows.Forms.ComboBox
        Me.lblCust = New System.Windows.Forms.Label
        Me.lblFile = New System.Windows.Forms.Label
        Me.lblSub = New System.Windows.Forms.Label
        Me.tatcmb = New System.Windows.Forms.ComboBox
        Me.gbSaveIN = New System.Windows.Forms.GroupBox
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.btnAll = New System.Windows.Forms.Button
        Me.gbSaveIN.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.Location = New System.Drawing.Point(136, 152)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(104, 24)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "שמור"
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(16, 152)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(96, 24)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "סגור"
        '
        'Custcmb
        '
        Me.Custcmb.Font = New System.Drawing.Font("David", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Custcmb.Location = New System.Drawing.Point(280, 72)
        Me.Custcmb.Name = "Custcmb"
        Me.Custcmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Custcmb.Size = New System.Drawing.Size(216, 23)
        Me.Custcmb.TabIndex = 2
        '
        'Filecmb
        '
        Me.Filecmb.Font = New System.Drawing.Font("David", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Filecmb.Location = New System.Drawing.Point(8, 72)
        Me.Filecmb.Name = "Filecmb"
        Me.Filecmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Filecmb.Size = New System.Drawing.Size(200, 23)
        Me.Filecmb.TabIndex = 3
        '
        'lblCust
        '
        Me.lblCust.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblCust.Location = New System.Drawing.Point(512, 72)
        Me.lblCust.Name = "lblCust"
        Me.lblCust.Size = New System.Drawing.Size(67, 16)
        Me.lblCust.TabIndex = 4
        Me.lblCust.Text = "שם לקוח"
        '
        'lblFile
        '
        Me.lblFile.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblFile.Location = New System.Drawing.Point(216, 72)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(60, 16)
        Me.lblFile.TabIndex = 5
        Me.lblFile.Text = "שם תיק"
        '
        'lblSub
        '
        Me.lblSub.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblSub.Location = New System.Drawing.Point(216, 104)
        Me.lblSub.Name = "lblSub"
        Me.lblSub.Size = New System.Drawing.Size(60, 16)
        Me.lblSub.TabIndex = 6
        Me.lblSub.Text = "שם תת"
        '
        'tatcmb
        '
        Me.tatcmb.Font = New System.Drawing.Font("David", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.tatcmb.Location = New System.Drawing.Point(8, 104)
        Me.tatcmb.Name = "tatcmb"
        Me.tatcmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tatcmb.Size = New System.Drawing.Size(200, 23)
        Me.tatcmb.TabIndex = 7
        '
        'gbSaveIN
        '
        Me.gbSaveIN.Controls.Add(Me.RadioButton2)
        Me.gbSaveIN.Controls.Add(Me.RadioButton1)
        Me.gbSaveIN.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.gbSaveIN.Location = New System.Drawing.Point(118, 8)
        Me.gbSaveIN.Name = "gbSaveIN"
        Me.gbSaveIN.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.gbSaveIN.Size = New System.Drawing.Size(288, 48)
        Me.gbSaveIN.TabIndex = 8
        Me.gbSaveIN.TabStop = False
        Me.gbSaveIN.Text = "שמור ב"
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(9, 16)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton2.Size = New System.Drawing.Size(152, 24)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "איש קשר לקוח/תיק"
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(169, 16)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "ספר טלפונים"
        '
        'btnAll
        '
        Me.btnAll.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnAll.Location = New System.Drawing.Point(416, 120)
        Me.btnAll.Name = "btnAll"
        Me.btnAll.Size = New System.Drawing.Size(152, 56)
        Me.btnAll.TabIndex = 9
        Me.btnAll.Text = "סנכרן כל ספר טלפונים למשפטית"
        '
        'frmContacts
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(584, 190)
        Me.Controls.Add(Me.btnAll)
        Me.Controls.Add(Me.gbSaveIN)
        Me.Controls.Add(Me.tatcmb)
        Me.Controls.Add(Me.lblSub)
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.lblCust)
        Me.Controls.Add(Me.Filecmb)
        Me.Controls.Add(Me.Custcmb)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmContacts"
        Me.Text = "הוספת איש קשר"
        Me.TopMost = True
        Me.gbSaveIN.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
