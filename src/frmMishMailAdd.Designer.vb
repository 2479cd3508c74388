Partial Class frmMishMailAdd
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.Container = Nothing

    Friend WithEvents tatcmb As System.Windows.Forms.ComboBox
    Friend WithEvents lblSub As System.Windows.Forms.Label
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents lblCust As System.Windows.Forms.Label
    Friend WithEvents Filecmb As System.Windows.Forms.ComboBox
    Friend WithEvents Custcmb As System.Windows.Forms.ComboBox
    Friend WithEvents dgDocs As System.Windows.Forms.DataGrid
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents searchPos As System.Windows.Forms.CheckBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Descrtxt As System.Windows.Forms.TextBox
    Friend WithEvents txttobox As System.Windows.Forms.TextBox
    Friend WithEvents lbldescr As System.Windows.Forms.Label
    Friend WithEvents lblto As System.Windows.Forms.Label
    Friend WithEvents lblsubsubj As System.Windows.Forms.Label
    Public WithEvents TatSbjcmb As System.Windows.Forms.ComboBox
    Friend WithEvents lblsubj As System.Windows.Forms.Label
    Public WithEvents Subjectcmb As System.Windows.Forms.ComboBox
    Friend WithEvents lbltype As System.Windows.Forms.Label
    Public WithEvents DocTypecmb As System.Windows.Forms.ComboBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Date_from As AxMSMask.AxMaskEdBox
    Friend WithEvents Date_to As AxMSMask.AxMaskEdBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbAttDesc As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents incCloseFile As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMishMailAdd))
        Me.tatcmb = New System.Windows.Forms.ComboBox
        Me.lblSub = New System.Windows.Forms.Label
        Me.lblFile = New System.Windows.Forms.Label
        Me.lblCust = New System.Windows.Forms.Label
        Me.Filecmb = New System.Windows.Forms.ComboBox
        Me.Custcmb = New System.Windows.Forms.ComboBox
        Me.dgDocs = New System.Windows.Forms.DataGrid
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.searchPos = New System.Windows.Forms.CheckBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.Descrtxt = New System.Windows.Forms.TextBox
        Me.txttobox = New System.Windows.Forms.TextBox
        Me.lbldescr = New System.Windows.Forms.Label
        Me.lblto = New System.Windows.Forms.Label
        Me.lblsubsubj = New System.Windows.Forms.Label
        Me.TatSbjcmb = New System.Windows.Forms.ComboBox
        Me.lblsubj = New System.Windows.Forms.Label
        Me.Subjectcmb = New System.Windows.Forms.ComboBox
        Me.lbltype = New System.Windows.Forms.Label
        Me.DocTypecmb = New System.Windows.Forms.ComboBox
        Me.Button4 = New System.Windows.Forms.Button
        Me.Date_from = New AxMSMask.AxMaskEdBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Date_to = New AxMSMask.AxMaskEdBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cbAttDesc = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.incCloseFile = New System.Windows.Forms.CheckBox
        CType(Me.dgDocs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Date_from, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Date_to, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tatcmb
        '
        Me.tatcmb.DropDownWidth = 500
        Me.tatcmb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tatcmb.Location = New System.Drawing.Point(24, 31)
        Me.tatcmb.Name = "tatcmb"
        Me.tatcmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tatcmb.Size = New System.Drawing.Size(216, 21)
        Me.tatcmb.TabIndex = 34
        Me.tatcmb.Visible = False
        '
        'lblSub
        '
        Me.lblSub.Font = New System.Drawing.Font("David", 12.0!, CType((System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.lblSub.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSub.Location = New System.Drawing.Point(256, 31)
        Me.lblSub.Name = "lblSub"
        Me.lblSub.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblSub.Size = New System.Drawing.Size(55, 16)
        Me.lblSub.TabIndex = 33
        Me.lblSub.Text = "שם תת"
        Me.lblSub.Visible = False
        '
        'lblFile
        '
        Me.lblFile.Font = New System.Drawing.Font("David", 12.0!, CType((System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.lblFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFile.Location = New System.Drawing.Point(256, 8)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblFile.Size = New System.Drawing.Size(55, 16)
        Me.lblFile.TabIndex = 32
        Me.lblFile.Text = "שם תיק"
        '
        'lblCust
        '
        Me.lblCust.Font = New System.Drawing.Font("David", 12.0!, CType((System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.lblCust.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCust.Location = New System.Drawing.Point(544, 8)
        Me.lblCust.Name = "lblCust"
        Me.lblCust.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblCust.Size = New System.Drawing.Size(64, 16)
        Me.lblCust.TabIndex = 31
        Me.lblCust.Text = "שם לקוח"
        '
        'Filecmb
        '
        Me.Filecmb.DropDownWidth = 500
        Me.Filecmb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Filecmb.Location = New System.Drawing.Point(24, 8)
        Me.Filecmb.Name = "Filecmb"
        Me.Filecmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Filecmb.Size = New System.Drawing.Size(216, 21)
        Me.Filecmb.TabIndex = 30
        '
        'Custcmb
        '
        Me.Custcmb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Custcmb.Location = New System.Drawing.Point(328, 8)
        Me.Custcmb.Name = "Custcmb"
        Me.Custcmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Custcmb.Size = New System.Drawing.Size(208, 21)
        Me.Custcmb.TabIndex = 29
        '
        'dgDocs
        '
        Me.dgDocs.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        Me.dgDocs.CaptionVisible = False
        Me.dgDocs.DataMember = ""
        Me.dgDocs.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgDocs.Location = New System.Drawing.Point(16, 152)
        Me.dgDocs.Name = "dgDocs"
        Me.dgDocs.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.dgDocs.Size = New System.Drawing.Size(584, 168)
        Me.dgDocs.TabIndex = 35
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(16, 328)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(120, 32)
        Me.Button1.TabIndex = 36
        Me.Button1.Text = "סגור"
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.Location = New System.Drawing.Point(160, 328)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(120, 32)
        Me.Button2.TabIndex = 37
        Me.Button2.Text = "צרף"
        '
        'searchPos
        '
        Me.searchPos.Location = New System.Drawing.Point(336, 36)
        Me.searchPos.Name = "searchPos"
        Me.searchPos.Size = New System.Drawing.Size(16, 16)
        Me.searchPos.TabIndex = 44
        Me.searchPos.Visible = False
        '
        'Button3
        '
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("David", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Button3.Location = New System.Drawing.Point(16, 127)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(37, 20)
        Me.Button3.TabIndex = 45
        Me.Button3.Text = "נקה"
        '
        'Descrtxt
        '
        Me.Descrtxt.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Descrtxt.Location = New System.Drawing.Point(64, 128)
        Me.Descrtxt.Name = "Descrtxt"
        Me.Descrtxt.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Descrtxt.Size = New System.Drawing.Size(472, 20)
        Me.Descrtxt.TabIndex = 55
        Me.Descrtxt.Text = ""
        '
        'txttobox
        '
        Me.txttobox.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txttobox.Location = New System.Drawing.Point(360, 104)
        Me.txttobox.Name = "txttobox"
        Me.txttobox.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txttobox.Size = New System.Drawing.Size(176, 20)
        Me.txttobox.TabIndex = 54
        Me.txttobox.Text = ""
        '
        'lbldescr
        '
        Me.lbldescr.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lbldescr.Location = New System.Drawing.Point(542, 128)
        Me.lbldescr.Name = "lbldescr"
        Me.lbldescr.Size = New System.Drawing.Size(64, 21)
        Me.lbldescr.TabIndex = 53
        Me.lbldescr.Text = "תאור"
        '
        'lblto
        '
        Me.lblto.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblto.Location = New System.Drawing.Point(542, 104)
        Me.lblto.Name = "lblto"
        Me.lblto.Size = New System.Drawing.Size(72, 21)
        Me.lblto.TabIndex = 52
        Me.lblto.Text = "נמען/שולח"
        '
        'lblsubsubj
        '
        Me.lblsubsubj.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblsubsubj.Location = New System.Drawing.Point(296, 104)
        Me.lblsubsubj.Name = "lblsubsubj"
        Me.lblsubsubj.Size = New System.Drawing.Size(64, 21)
        Me.lblsubsubj.TabIndex = 51
        Me.lblsubsubj.Text = "תת נושא"
        '
        'TatSbjcmb
        '
        Me.TatSbjcmb.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TatSbjcmb.Location = New System.Drawing.Point(64, 104)
        Me.TatSbjcmb.Name = "TatSbjcmb"
        Me.TatSbjcmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.TatSbjcmb.Size = New System.Drawing.Size(224, 21)
        Me.TatSbjcmb.TabIndex = 50
        '
        'lblsubj
        '
        Me.lblsubj.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblsubj.Location = New System.Drawing.Point(296, 80)
        Me.lblsubj.Name = "lblsubj"
        Me.lblsubj.Size = New System.Drawing.Size(56, 21)
        Me.lblsubj.TabIndex = 49
        Me.lblsubj.Text = "נושא"
        '
        'Subjectcmb
        '
        Me.Subjectcmb.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Subjectcmb.Location = New System.Drawing.Point(64, 80)
        Me.Subjectcmb.Name = "Subjectcmb"
        Me.Subjectcmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Subjectcmb.Size = New System.Drawing.Size(224, 21)
        Me.Subjectcmb.TabIndex = 48
        '
        'lbltype
        '
        Me.lbltype.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lbltype.Location = New System.Drawing.Point(296, 56)
        Me.lbltype.Name = "lbltype"
        Me.lbltype.Size = New System.Drawing.Size(69, 21)
        Me.lbltype.TabIndex = 47
        Me.lbltype.Text = "סוג מסמך"
        '
        'DocTypecmb
        '
        Me.DocTypecmb.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.DocTypecmb.Location = New System.Drawing.Point(64, 56)
        Me.DocTypecmb.Name = "DocTypecmb"
        Me.DocTypecmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.DocTypecmb.Size = New System.Drawing.Size(224, 21)
        Me.DocTypecmb.TabIndex = 46
        '
        'Button4
        '
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Font = New System.Drawing.Font("David", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Button4.Location = New System.Drawing.Point(16, 95)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(37, 20)
        Me.Button4.TabIndex = 56
        Me.Button4.Text = "חפש"
        '
        'Date_from
        '
        Me.Date_from.Location = New System.Drawing.Point(448, 56)
        Me.Date_from.Name = "Date_from"
        Me.Date_from.OcxState = CType(resources.GetObject("Date_from.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Date_from.Size = New System.Drawing.Size(88, 21)
        Me.Date_from.TabIndex = 57
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label3.Location = New System.Drawing.Point(542, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 58
        Me.Label3.Text = "מתאריך"
        '
        'Date_to
        '
        Me.Date_to.Location = New System.Drawing.Point(448, 80)
        Me.Date_to.Name = "Date_to"
        Me.Date_to.OcxState = CType(resources.GetObject("Date_to.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Date_to.Size = New System.Drawing.Size(88, 21)
        Me.Date_to.TabIndex = 59
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label1.Location = New System.Drawing.Point(542, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 60
        Me.Label1.Text = "עד תאריך"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("David", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label2.Location = New System.Drawing.Point(328, 336)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 16)
        Me.Label2.TabIndex = 66
        Me.Label2.Text = "שם צרופה כתאור קובץ"
        '
        'cbAttDesc
        '
        Me.cbAttDesc.Checked = True
        Me.cbAttDesc.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbAttDesc.Location = New System.Drawing.Point(296, 336)
        Me.cbAttDesc.Name = "cbAttDesc"
        Me.cbAttDesc.Size = New System.Drawing.Size(16, 16)
        Me.cbAttDesc.TabIndex = 65
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("David", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label4.Location = New System.Drawing.Point(512, 37)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 16)
        Me.Label4.TabIndex = 68
        Me.Label4.Text = "כולל תיקים סגורים"
        '
        'incCloseFile
        '
        Me.incCloseFile.Location = New System.Drawing.Point(488, 32)
        Me.incCloseFile.Name = "incCloseFile"
        Me.incCloseFile.Size = New System.Drawing.Size(16, 24)
        Me.incCloseFile.TabIndex = 67
        '
        'frmMishMailAdd
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(632, 366)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.incCloseFile)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbAttDesc)
        Me.Controls.Add(Me.Descrtxt)
        Me.Controls.Add(Me.txttobox)
        Me.Controls.Add(Me.Date_to)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Date_from)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.lbldescr)
        Me.Controls.Add(Me.lblto)
        Me.Controls.Add(Me.lblsubsubj)
        Me.Controls.Add(Me.TatSbjcmb)
        Me.Controls.Add(Me.lblsubj)
        Me.Controls.Add(Me.Subjectcmb)
        Me.Controls.Add(Me.lbltype)
        Me.Controls.Add(Me.DocTypecmb)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.searchPos)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.dgDocs)
        Me.Controls.Add(Me.tatcmb)
        Me.Controls.Add(Me.lblSub)
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.lblCust)
        Me.Controls.Add(Me.Filecmb)
        Me.Controls.Add(Me.Custcmb)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "frmMishMailAdd"
        Me.Text = "צרף קובץ"
        CType(Me.dgDocs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Date_from, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Date_to, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
