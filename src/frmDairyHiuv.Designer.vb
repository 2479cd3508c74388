<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDairyHiuv
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents lblCust As System.Windows.Forms.Label
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents Custcmb As System.Windows.Forms.ComboBox
    Friend WithEvents Filecmb As System.Windows.Forms.ComboBox
    Friend WithEvents Remarks As System.Windows.Forms.TextBox
    Friend WithEvents Date_18msk As AxMSMask.AxMaskEdBox
    Friend WithEvents Amount_Total As AxMSMask.AxMaskEdBox
    Friend WithEvents Amount_Pay As AxMSMask.AxMaskEdBox
    Friend WithEvents AccountCmb As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbMehiron As System.Windows.Forms.ComboBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDairyHiuv))
        Me.lblCust = New System.Windows.Forms.Label
        Me.Custcmb = New System.Windows.Forms.ComboBox
        Me.lblFile = New System.Windows.Forms.Label
        Me.Filecmb = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.AccountCmb = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Remarks = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Date_18msk = New AxMSMask.AxMaskEdBox
        Me.Amount_Total = New AxMSMask.AxMaskEdBox
        Me.Amount_Pay = New AxMSMask.AxMaskEdBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbMehiron = New System.Windows.Forms.ComboBox
        CType(Me.Date_18msk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Amount_Total, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Amount_Pay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblCust
        '
        Me.lblCust.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.World, CType(177, Byte))
        Me.lblCust.Location = New System.Drawing.Point(504, 56)
        Me.lblCust.Name = "lblCust"
        Me.lblCust.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblCust.Size = New System.Drawing.Size(64, 16)
        Me.lblCust.TabIndex = 0
        Me.lblCust.Text = "שם לקוח"
        '
        'Custcmb
        '
        Me.Custcmb.Font = New System.Drawing.Font("David", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(177, Byte))
        Me.Custcmb.Location = New System.Drawing.Point(280, 56)
        Me.Custcmb.Name = "Custcmb"
        Me.Custcmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Custcmb.Size = New System.Drawing.Size(208, 23)
        Me.Custcmb.TabIndex = 3
        '
        'lblFile
        '
        Me.lblFile.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.World, CType(177, Byte))
        Me.lblFile.Location = New System.Drawing.Point(214, 56)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblFile.Size = New System.Drawing.Size(58, 16)
        Me.lblFile.TabIndex = 2
        Me.lblFile.Text = "שם תיק"
        '
        'Filecmb
        '
        Me.Filecmb.Font = New System.Drawing.Font("David", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(177, Byte))
        Me.Filecmb.Location = New System.Drawing.Point(16, 56)
        Me.Filecmb.Name = "Filecmb"
        Me.Filecmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Filecmb.Size = New System.Drawing.Size(184, 23)
        Me.Filecmb.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(177, Byte))
        Me.Label3.Location = New System.Drawing.Point(504, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "תאריך"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(177, Byte))
        Me.Label4.Location = New System.Drawing.Point(336, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label4.Size = New System.Drawing.Size(40, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "עובד"
        '
        'AccountCmb
        '
        Me.AccountCmb.Font = New System.Drawing.Font("David", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(177, Byte))
        Me.AccountCmb.Location = New System.Drawing.Point(104, 16)
        Me.AccountCmb.Name = "AccountCmb"
        Me.AccountCmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.AccountCmb.Size = New System.Drawing.Size(233, 23)
        Me.AccountCmb.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(177, Byte))
        Me.Label5.Location = New System.Drawing.Point(488, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label5.Size = New System.Drawing.Size(80, 16)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "שעות עבודה"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(177, Byte))
        Me.Label6.Location = New System.Drawing.Point(346, 96)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label6.Size = New System.Drawing.Size(72, 16)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "שעות חיוב"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(177, Byte))
        Me.Label7.Location = New System.Drawing.Point(512, 136)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label7.Size = New System.Drawing.Size(56, 16)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "פרטים"
        '
        'Remarks
        '
        Me.Remarks.Font = New System.Drawing.Font("David", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(177, Byte))
        Me.Remarks.Location = New System.Drawing.Point(16, 136)
        Me.Remarks.Name = "Remarks"
        Me.Remarks.Size = New System.Drawing.Size(472, 22)
        Me.Remarks.TabIndex = 8
        Me.Remarks.Text = ""
        Me.Remarks.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(177, Byte))
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(16, 192)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 40)
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "סגור"
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(177, Byte))
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.Location = New System.Drawing.Point(136, 192)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(96, 40)
        Me.Button2.TabIndex = 9
        Me.Button2.Text = "שמור"
        '
        'Date_18msk
        '
        Me.Date_18msk.Location = New System.Drawing.Point(400, 16)
        Me.Date_18msk.Name = "Date_18msk"
        Me.Date_18msk.OcxState = CType(resources.GetObject("Date_18msk.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Date_18msk.Size = New System.Drawing.Size(88, 21)
        Me.Date_18msk.TabIndex = 1
        '
        'Amount_Total
        '
        Me.Amount_Total.Location = New System.Drawing.Point(432, 96)
        Me.Amount_Total.Name = "Amount_Total"
        Me.Amount_Total.OcxState = CType(resources.GetObject("Amount_Total.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Amount_Total.Size = New System.Drawing.Size(56, 23)
        Me.Amount_Total.TabIndex = 5
        '
        'Amount_Pay
        '
        Me.Amount_Pay.Location = New System.Drawing.Point(280, 96)
        Me.Amount_Pay.Name = "Amount_Pay"
        Me.Amount_Pay.OcxState = CType(resources.GetObject("Amount_Pay.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Amount_Pay.Size = New System.Drawing.Size(56, 23)
        Me.Amount_Pay.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(177, Byte))
        Me.Label1.Location = New System.Drawing.Point(208, 96)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label1.Size = New System.Drawing.Size(64, 24)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "מחירון"
        '
        'cmbMehiron
        '
        Me.cmbMehiron.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(177, Byte))
        Me.cmbMehiron.Location = New System.Drawing.Point(16, 96)
        Me.cmbMehiron.Name = "cmbMehiron"
        Me.cmbMehiron.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmbMehiron.Size = New System.Drawing.Size(184, 24)
        Me.cmbMehiron.TabIndex = 7
        '
        'frmDairyHiuv
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 17)
        Me.ClientSize = New System.Drawing.Size(584, 254)
        Me.Controls.Add(Me.cmbMehiron)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Amount_Pay)
        Me.Controls.Add(Me.Amount_Total)
        Me.Controls.Add(Me.Date_18msk)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Remarks)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.AccountCmb)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Filecmb)
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.Custcmb)
        Me.Controls.Add(Me.lblCust)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(177, Byte))
        Me.Name = "frmDairyHiuv"
        Me.Text = "שמירת חיוב שעות בגין פגישה במשפטית"
        Me.TopMost = True
        CType(Me.Date_18msk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Amount_Total, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Amount_Pay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
