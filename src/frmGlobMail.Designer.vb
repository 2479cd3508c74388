Partial Class frmGlobMail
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.Container = Nothing

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents lblsubsubj As System.Windows.Forms.Label
    Public WithEvents TatSbjcmb As System.Windows.Forms.ComboBox
    Friend WithEvents lblsubj As System.Windows.Forms.Label
    Public WithEvents Subjectcmb As System.Windows.Forms.ComboBox
    Friend WithEvents lbltype As System.Windows.Forms.Label
    Public WithEvents DocTypecmb As System.Windows.Forms.ComboBox
    Friend WithEvents lbldescr As System.Windows.Forms.Label
    Friend WithEvents lblto As System.Windows.Forms.Label
    Friend WithEvents Descrtxt As System.Windows.Forms.TextBox
    Friend WithEvents tatcmb As System.Windows.Forms.ComboBox
    Friend WithEvents lblSub As System.Windows.Forms.Label
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents lblCust As System.Windows.Forms.Label
    Friend WithEvents Filecmb As System.Windows.Forms.ComboBox
    Friend WithEvents Custcmb As System.Windows.Forms.ComboBox
    Friend WithEvents ImportMailBtn As System.Windows.Forms.RadioButton
    Friend WithEvents ImportAttchBtn As System.Windows.Forms.RadioButton
    Public WithEvents AttchDataGrid As System.Windows.Forms.DataGrid
    Friend WithEvents AccountCmb As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txttobox As System.Windows.Forms.TextBox
    Friend WithEvents ImportBothBtn As System.Windows.Forms.RadioButton
    Friend WithEvents cbSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents searchPos As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FileBimshTB As System.Windows.Forms.TextBox
    Friend WithEvents Date_18msk As AxMSMask.AxMaskEdBox
    Friend WithEvents cbFileName As System.Windows.Forms.CheckBox
    Friend WithEvents incCloseFile As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmGlobMail))
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.lblsubsubj = New System.Windows.Forms.Label
        Me.TatSbjcmb = New System.Windows.Forms.ComboBox
        Me.lblsubj = New System.Windows.Forms.Label
        Me.Subjectcmb = New System.Windows.Forms.ComboBox
        Me.lbltype = New System.Windows.Forms.Label
        Me.DocTypecmb = New System.Windows.Forms.ComboBox
        Me.lbldescr = New System.Windows.Forms.Label
        Me.lblto = New System.Windows.Forms.Label
        Me.txttobox = New System.Windows.Forms.TextBox
        Me.Descrtxt = New System.Windows.Forms.TextBox
        Me.tatcmb = New System.Windows.Forms.ComboBox
        Me.lblSub = New System.Windows.Forms.Label
        Me.lblFile = New System.Windows.Forms.Label
        Me.lblCust = New System.Windows.Forms.Label
        Me.Filecmb = New System.Windows.Forms.ComboBox
        Me.Custcmb = New System.Windows.Forms.ComboBox
        Me.ImportMailBtn = New System.Windows.Forms.RadioButton
        Me.ImportAttchBtn = New System.Windows.Forms.RadioButton
        Me.AttchDataGrid = New System.Windows.Forms.DataGrid
        Me.AccountCmb = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.ImportBothBtn = New System.Windows.Forms.RadioButton
        Me.cbSelectAll = New System.Windows.Forms.CheckBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.searchPos = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.FileBimshTB = New System.Windows.Forms.TextBox
        Me.Date_18msk = New AxMSMask.AxMaskEdBox
        Me.cbFileName = New System.Windows.Forms.CheckBox
        Me.incCloseFile = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        CType(Me.AttchDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Date_18msk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(136, 285)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 32)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "שמור"
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.Location = New System.Drawing.Point(16, 285)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 32)
        Me.Button2.TabIndex = 7
        Me.Button2.Text = "סגור"
        '
        'lblsubsubj
        '
        Me.lblsubsubj.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblsubsubj.Location = New System.Drawing.Point(336, 96)
        Me.lblsubsubj.Name = "lblsubsubj"
        Me.lblsubsubj.Size = New System.Drawing.Size(64, 21)
        Me.lblsubsubj.TabIndex = 14
        Me.lblsubsubj.Text = "תת נושא"
        '
        'TatSbjcmb
        '
        Me.TatSbjcmb.Location = New System.Drawing.Point(128, 96)
        Me.TatSbjcmb.Name = "TatSbjcmb"
        Me.TatSbjcmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.TatSbjcmb.Size = New System.Drawing.Size(200, 21)
        Me.TatSbjcmb.TabIndex = 13
        '
        'lblsubj
        '
        Me.lblsubj.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblsubj.Location = New System.Drawing.Point(336, 72)
        Me.lblsubj.Name = "lblsubj"
        Me.lblsubj.Size = New System.Drawing.Size(56, 21)
        Me.lblsubj.TabIndex = 12
        Me.lblsubj.Text = "נושא"
        '
        'Subjectcmb
        '
        Me.Subjectcmb.Location = New System.Drawing.Point(128, 72)
        Me.Subjectcmb.Name = "Subjectcmb"
        Me.Subjectcmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Subjectcmb.Size = New System.Drawing.Size(200, 21)
        Me.Subjectcmb.TabIndex = 11
        '
        'lbltype
        '
        Me.lbltype.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lbltype.Location = New System.Drawing.Point(624, 72)
        Me.lbltype.Name = "lbltype"
        Me.lbltype.Size = New System.Drawing.Size(72, 21)
        Me.lbltype.TabIndex = 10
        Me.lbltype.Text = "סוג מסמך"
        '
        'DocTypecmb
        '
        Me.DocTypecmb.Location = New System.Drawing.Point(424, 72)
        Me.DocTypecmb.Name = "DocTypecmb"
        Me.DocTypecmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.DocTypecmb.Size = New System.Drawing.Size(192, 21)
        Me.DocTypecmb.TabIndex = 9
        '
        'lbldescr
        '
        Me.lbldescr.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lbldescr.Location = New System.Drawing.Point(624, 122)
        Me.lbldescr.Name = "lbldescr"
        Me.lbldescr.Size = New System.Drawing.Size(64, 21)
        Me.lbldescr.TabIndex = 18
        Me.lbldescr.Text = "תאור"
        '
        'lblto
        '
        Me.lblto.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblto.Location = New System.Drawing.Point(624, 96)
        Me.lblto.Name = "lblto"
        Me.lblto.Size = New System.Drawing.Size(72, 21)
        Me.lblto.TabIndex = 16
        Me.lblto.Text = "נמען/שולח"
        '
        'txttobox
        '
        Me.txttobox.Location = New System.Drawing.Point(424, 96)
        Me.txttobox.Name = "txttobox"
        Me.txttobox.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txttobox.Size = New System.Drawing.Size(192, 20)
        Me.txttobox.TabIndex = 21
        Me.txttobox.Text = ""
        '
        'Descrtxt
        '
        Me.Descrtxt.Location = New System.Drawing.Point(128, 122)
        Me.Descrtxt.Name = "Descrtxt"
        Me.Descrtxt.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Descrtxt.Size = New System.Drawing.Size(488, 20)
        Me.Descrtxt.TabIndex = 22
        Me.Descrtxt.Text = ""
        '
        'tatcmb
        '
        Me.tatcmb.DropDownWidth = 500
        Me.tatcmb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tatcmb.Location = New System.Drawing.Point(147, 36)
        Me.tatcmb.Name = "tatcmb"
        Me.tatcmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tatcmb.Size = New System.Drawing.Size(208, 21)
        Me.tatcmb.TabIndex = 28
        Me.tatcmb.Visible = False
        '
        'lblSub
        '
        Me.lblSub.Font = New System.Drawing.Font("David", 12.0!)
        Me.lblSub.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSub.Location = New System.Drawing.Point(358, 36)
        Me.lblSub.Name = "lblSub"
        Me.lblSub.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblSub.Size = New System.Drawing.Size(55, 16)
        Me.lblSub.TabIndex = 27
        Me.lblSub.Text = "שם תת"
        Me.lblSub.Visible = False
        '
        'lblFile
        '
        Me.lblFile.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblFile.ForeColor = System.Drawing.Color.Red
        Me.lblFile.Location = New System.Drawing.Point(358, 8)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblFile.Size = New System.Drawing.Size(55, 16)
        Me.lblFile.TabIndex = 26
        Me.lblFile.Text = "שם תיק"
        '
        'lblCust
        '
        Me.lblCust.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblCust.ForeColor = System.Drawing.Color.Red
        Me.lblCust.Location = New System.Drawing.Point(616, 8)
        Me.lblCust.Name = "lblCust"
        Me.lblCust.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblCust.Size = New System.Drawing.Size(64, 16)
        Me.lblCust.TabIndex = 25
        Me.lblCust.Text = "שם לקוח"
        '
        'Filecmb
        '
        Me.Filecmb.DropDownWidth = 500
        Me.Filecmb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Filecmb.Location = New System.Drawing.Point(147, 8)
        Me.Filecmb.Name = "Filecmb"
        Me.Filecmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Filecmb.Size = New System.Drawing.Size(208, 21)
        Me.Filecmb.TabIndex = 24
        '
        'Custcmb
        '
        Me.Custcmb.DropDownWidth = 300
        Me.Custcmb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Custcmb.Location = New System.Drawing.Point(424, 8)
        Me.Custcmb.Name = "Custcmb"
        Me.Custcmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Custcmb.Size = New System.Drawing.Size(192, 21)
        Me.Custcmb.TabIndex = 23
        '
        'ImportMailBtn
        '
        Me.ImportMailBtn.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ImportMailBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ImportMailBtn.Location = New System.Drawing.Point(24, 72)
        Me.ImportMailBtn.Name = "ImportMailBtn"
        Me.ImportMailBtn.Size = New System.Drawing.Size(96, 20)
        Me.ImportMailBtn.TabIndex = 30
        Me.ImportMailBtn.Text = "יבוא מייל"
        '
        'ImportAttchBtn
        '
        Me.ImportAttchBtn.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ImportAttchBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ImportAttchBtn.Location = New System.Drawing.Point(24, 96)
        Me.ImportAttchBtn.Name = "ImportAttchBtn"
        Me.ImportAttchBtn.Size = New System.Drawing.Size(96, 20)
        Me.ImportAttchBtn.TabIndex = 31
        Me.ImportAttchBtn.Text = "יבוא צרופה"
        '
        'AttchDataGrid
        '
        Me.AttchDataGrid.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        Me.AttchDataGrid.CaptionVisible = False
        Me.AttchDataGrid.DataMember = ""
        Me.AttchDataGrid.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.AttchDataGrid.Location = New System.Drawing.Point(16, 176)
        Me.AttchDataGrid.Name = "AttchDataGrid"
        Me.AttchDataGrid.PreferredRowHeight = 20
        Me.AttchDataGrid.ReadOnly = True
        Me.AttchDataGrid.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.AttchDataGrid.Size = New System.Drawing.Size(672, 104)
        Me.AttchDataGrid.TabIndex = 34
        '
        'AccountCmb
        '
        Me.AccountCmb.Font = New System.Drawing.Font("David", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.AccountCmb.Location = New System.Drawing.Point(424, 36)
        Me.AccountCmb.Name = "AccountCmb"
        Me.AccountCmb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.AccountCmb.Size = New System.Drawing.Size(192, 23)
        Me.AccountCmb.TabIndex = 36
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Red
        Me.Label4.Location = New System.Drawing.Point(616, 36)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label4.Size = New System.Drawing.Size(40, 16)
        Me.Label4.TabIndex = 35
        Me.Label4.Text = "עובד"
        '
        'ImportBothBtn
        '
        Me.ImportBothBtn.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ImportBothBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ImportBothBtn.Location = New System.Drawing.Point(24, 120)
        Me.ImportBothBtn.Name = "ImportBothBtn"
        Me.ImportBothBtn.Size = New System.Drawing.Size(96, 20)
        Me.ImportBothBtn.TabIndex = 37
        Me.ImportBothBtn.Text = "שניהם"
        '
        'cbSelectAll
        '
        Me.cbSelectAll.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.cbSelectAll.Location = New System.Drawing.Point(592, 152)
        Me.cbSelectAll.Name = "cbSelectAll"
        Me.cbSelectAll.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cbSelectAll.Size = New System.Drawing.Size(96, 24)
        Me.cbSelectAll.TabIndex = 39
        Me.cbSelectAll.Text = "בחר הכל"
        '
        'Button3
        '
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("David", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Button3.Location = New System.Drawing.Point(688, 6)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(35, 20)
        Me.Button3.TabIndex = 43
        Me.Button3.Text = "נקה"
        '
        'searchPos
        '
        Me.searchPos.Location = New System.Drawing.Point(0, 72)
        Me.searchPos.Name = "searchPos"
        Me.searchPos.Size = New System.Drawing.Size(16, 16)
        Me.searchPos.TabIndex = 46
        Me.searchPos.Visible = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Green
        Me.Label1.Location = New System.Drawing.Point(68, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "תיק אזרחי"
        '
        'FileBimshTB
        '
        Me.FileBimshTB.Location = New System.Drawing.Point(3, 8)
        Me.FileBimshTB.Name = "FileBimshTB"
        Me.FileBimshTB.Size = New System.Drawing.Size(64, 20)
        Me.FileBimshTB.TabIndex = 44
        Me.FileBimshTB.Text = ""
        '
        'Date_18msk
        '
        Me.Date_18msk.Location = New System.Drawing.Point(24, 144)
        Me.Date_18msk.Name = "Date_18msk"
        Me.Date_18msk.OcxState = CType(resources.GetObject("Date_18msk.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Date_18msk.Size = New System.Drawing.Size(88, 21)
        Me.Date_18msk.TabIndex = 47
        '
        'cbFileName
        '
        Me.cbFileName.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.cbFileName.Location = New System.Drawing.Point(152, 151)
        Me.cbFileName.Name = "cbFileName"
        Me.cbFileName.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cbFileName.Size = New System.Drawing.Size(424, 24)
        Me.cbFileName.TabIndex = 48
        Me.cbFileName.Text = "עדכן שם קובץ מצורף כתאור מסמך"
        '
        'incCloseFile
        '
        Me.incCloseFile.Location = New System.Drawing.Point(4, 31)
        Me.incCloseFile.Name = "incCloseFile"
        Me.incCloseFile.Size = New System.Drawing.Size(16, 24)
        Me.incCloseFile.TabIndex = 49
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("David", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label2.Location = New System.Drawing.Point(24, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 16)
        Me.Label2.TabIndex = 50
        Me.Label2.Text = "כולל תיקים סגורים"
        '
        'frmGlobMail
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(241, Byte), CType(254, Byte))
        Me.ClientSize = New System.Drawing.Size(728, 326)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.incCloseFile)
        Me.Controls.Add(Me.cbFileName)
        Me.Controls.Add(Me.Date_18msk)
        Me.Controls.Add(Me.searchPos)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.FileBimshTB)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.cbSelectAll)
        Me.Controls.Add(Me.ImportBothBtn)
        Me.Controls.Add(Me.AccountCmb)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.AttchDataGrid)
        Me.Controls.Add(Me.ImportAttchBtn)
        Me.Controls.Add(Me.ImportMailBtn)
        Me.Controls.Add(Me.tatcmb)
        Me.Controls.Add(Me.lblSub)
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.lblCust)
        Me.Controls.Add(Me.Filecmb)
        Me.Controls.Add(Me.Custcmb)
        Me.Controls.Add(Me.Descrtxt)
        Me.Controls.Add(Me.txttobox)
        Me.Controls.Add(Me.lbldescr)
        Me.Controls.Add(Me.lblto)
        Me.Controls.Add(Me.lblsubsubj)
        Me.Controls.Add(Me.TatSbjcmb)
        Me.Controls.Add(Me.lblsubj)
        Me.Controls.Add(Me.Subjectcmb)
        Me.Controls.Add(Me.lbltype)
        Me.Controls.Add(Me.DocTypecmb)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Name = "frmGlobMail"
        Me.Text = "שמירת קבצי דואר במשפטית"
        Me.TopMost = True
        CType(Me.AttchDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Date_18msk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
