<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDataTableView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        pnlLeft = New Panel()
        btnExport = New Button()
        btnLoadData = New Button()
        lblInfo = New Label()
        GroupBox2 = New GroupBox()
        dgvSelectedTags = New DataGridView()
        btnSelectTags = New Button()
        GroupBox1 = New GroupBox()
        cboAggMethod = New ComboBox()
        Label5 = New Label()
        cboInterval = New ComboBox()
        Label4 = New Label()
        ttTo = New DateTimePicker()
        Label3 = New Label()
        dtTo = New DateTimePicker()
        ttFrom = New DateTimePicker()
        dtFrom = New DateTimePicker()
        Label1 = New Label()
        pnlRight = New Panel()
        dgvDataTable = New DataGridView()
        pnlLeft.SuspendLayout()
        GroupBox2.SuspendLayout()
        CType(dgvSelectedTags, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox1.SuspendLayout()
        pnlRight.SuspendLayout()
        CType(dgvDataTable, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' pnlLeft
        ' 
        pnlLeft.AutoScroll = True
        pnlLeft.BackColor = Color.WhiteSmoke
        pnlLeft.BorderStyle = BorderStyle.FixedSingle
        pnlLeft.Controls.Add(GroupBox2)
        pnlLeft.Controls.Add(GroupBox1)
        pnlLeft.Dock = DockStyle.Left
        pnlLeft.Location = New Point(0, 0)
        pnlLeft.Name = "pnlLeft"
        pnlLeft.Size = New Size(230, 700)
        pnlLeft.TabIndex = 0
        ' 
        ' btnExport
        ' 
        btnExport.BackColor = Color.DarkCyan
        btnExport.FlatStyle = FlatStyle.Flat
        btnExport.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnExport.ForeColor = Color.White
        btnExport.Location = New Point(24, 235)
        btnExport.Name = "btnExport"
        btnExport.Size = New Size(170, 40)
        btnExport.TabIndex = 2
        btnExport.Text = "Export Excel"
        btnExport.UseVisualStyleBackColor = False
        ' 
        ' btnLoadData
        ' 
        btnLoadData.BackColor = Color.Green
        btnLoadData.FlatStyle = FlatStyle.Flat
        btnLoadData.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnLoadData.ForeColor = Color.White
        btnLoadData.Location = New Point(24, 84)
        btnLoadData.Name = "btnLoadData"
        btnLoadData.Size = New Size(170, 40)
        btnLoadData.TabIndex = 1
        btnLoadData.Text = "Load Data"
        btnLoadData.UseVisualStyleBackColor = False
        ' 
        ' lblInfo
        ' 
        lblInfo.Font = New Font("Segoe UI", 8.25F, FontStyle.Italic, GraphicsUnit.Point, CByte(0))
        lblInfo.ForeColor = Color.DarkBlue
        lblInfo.Location = New Point(15, 302)
        lblInfo.Name = "lblInfo"
        lblInfo.Size = New Size(185, 63)
        lblInfo.TabIndex = 0
        lblInfo.Text = "Select tags and load data to view"
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(dgvSelectedTags)
        GroupBox2.Controls.Add(btnSelectTags)
        GroupBox2.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GroupBox2.Location = New Point(3, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(220, 250)
        GroupBox2.TabIndex = 1
        GroupBox2.TabStop = False
        GroupBox2.Text = "Select Tags:"
        ' 
        ' dgvSelectedTags
        ' 
        dgvSelectedTags.AllowUserToAddRows = False
        dgvSelectedTags.AllowUserToDeleteRows = False
        dgvSelectedTags.BackgroundColor = Color.White
        dgvSelectedTags.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvSelectedTags.Location = New Point(7, 60)
        dgvSelectedTags.Name = "dgvSelectedTags"
        dgvSelectedTags.RowHeadersVisible = False
        dgvSelectedTags.Size = New Size(205, 185)
        dgvSelectedTags.TabIndex = 1
        ' 
        ' btnSelectTags
        ' 
        btnSelectTags.BackColor = Color.RoyalBlue
        btnSelectTags.FlatStyle = FlatStyle.Flat
        btnSelectTags.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold)
        btnSelectTags.ForeColor = Color.White
        btnSelectTags.Location = New Point(24, 19)
        btnSelectTags.Name = "btnSelectTags"
        btnSelectTags.Size = New Size(170, 35)
        btnSelectTags.TabIndex = 0
        btnSelectTags.Text = "Load Tags"
        btnSelectTags.UseVisualStyleBackColor = False
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(lblInfo)
        GroupBox1.Controls.Add(btnExport)
        GroupBox1.Controls.Add(cboAggMethod)
        GroupBox1.Controls.Add(btnLoadData)
        GroupBox1.Controls.Add(Label5)
        GroupBox1.Controls.Add(cboInterval)
        GroupBox1.Controls.Add(Label4)
        GroupBox1.Controls.Add(ttTo)
        GroupBox1.Controls.Add(Label3)
        GroupBox1.Controls.Add(dtTo)
        GroupBox1.Controls.Add(ttFrom)
        GroupBox1.Controls.Add(dtFrom)
        GroupBox1.Controls.Add(Label1)
        GroupBox1.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GroupBox1.Location = New Point(3, 256)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(220, 375)
        GroupBox1.TabIndex = 0
        GroupBox1.TabStop = False
        GroupBox1.Text = "Date/Time && Settings"
        ' 
        ' cboAggMethod
        ' 
        cboAggMethod.DropDownStyle = ComboBoxStyle.DropDownList
        cboAggMethod.Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cboAggMethod.FormattingEnabled = True
        cboAggMethod.Location = New Point(15, 194)
        cboAggMethod.Name = "cboAggMethod"
        cboAggMethod.Size = New Size(182, 25)
        cboAggMethod.TabIndex = 10
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label5.Location = New Point(15, 176)
        Label5.Name = "Label5"
        Label5.Size = New Size(126, 15)
        Label5.TabIndex = 9
        Label5.Text = "Aggregation Method:"
        ' 
        ' cboInterval
        ' 
        cboInterval.DropDownStyle = ComboBoxStyle.DropDownList
        cboInterval.Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cboInterval.FormattingEnabled = True
        cboInterval.Location = New Point(15, 148)
        cboInterval.Name = "cboInterval"
        cboInterval.Size = New Size(182, 25)
        cboInterval.TabIndex = 8
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label4.Location = New Point(12, 129)
        Label4.Name = "Label4"
        Label4.Size = New Size(85, 15)
        Label4.TabIndex = 7
        Label4.Text = "Time Interval:"
        ' 
        ' ttTo
        ' 
        ttTo.CustomFormat = "HH:mm:ss"
        ttTo.Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ttTo.Format = DateTimePickerFormat.Custom
        ttTo.Location = New Point(51, 51)
        ttTo.Name = "ttTo"
        ttTo.ShowUpDown = True
        ttTo.Size = New Size(60, 25)
        ttTo.TabIndex = 6
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label3.Location = New Point(6, 51)
        Label3.Name = "Label3"
        Label3.Size = New Size(23, 15)
        Label3.TabIndex = 5
        Label3.Text = "To:"
        ' 
        ' dtTo
        ' 
        dtTo.CustomFormat = "dd/MM/yyyy"
        dtTo.Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        dtTo.Format = DateTimePickerFormat.Custom
        dtTo.Location = New Point(117, 51)
        dtTo.Name = "dtTo"
        dtTo.Size = New Size(80, 25)
        dtTo.TabIndex = 4
        ' 
        ' ttFrom
        ' 
        ttFrom.CustomFormat = "HH:mm:ss"
        ttFrom.Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ttFrom.Format = DateTimePickerFormat.Custom
        ttFrom.Location = New Point(51, 20)
        ttFrom.Name = "ttFrom"
        ttFrom.ShowUpDown = True
        ttFrom.Size = New Size(60, 25)
        ttFrom.TabIndex = 3
        ' 
        ' dtFrom
        ' 
        dtFrom.CustomFormat = "dd/MM/yyyy"
        dtFrom.Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        dtFrom.Format = DateTimePickerFormat.Custom
        dtFrom.Location = New Point(117, 20)
        dtFrom.Name = "dtFrom"
        dtFrom.Size = New Size(80, 25)
        dtFrom.TabIndex = 1
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label1.Location = New Point(6, 25)
        Label1.Name = "Label1"
        Label1.Size = New Size(39, 15)
        Label1.TabIndex = 0
        Label1.Text = "From:"
        ' 
        ' pnlRight
        ' 
        pnlRight.BorderStyle = BorderStyle.FixedSingle
        pnlRight.Controls.Add(dgvDataTable)
        pnlRight.Dock = DockStyle.Fill
        pnlRight.Location = New Point(230, 0)
        pnlRight.Name = "pnlRight"
        pnlRight.Padding = New Padding(5)
        pnlRight.Size = New Size(970, 700)
        pnlRight.TabIndex = 1
        ' 
        ' dgvDataTable
        ' 
        dgvDataTable.AllowUserToAddRows = False
        dgvDataTable.AllowUserToDeleteRows = False
        dgvDataTable.BackgroundColor = Color.White
        dgvDataTable.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvDataTable.Dock = DockStyle.Fill
        dgvDataTable.Location = New Point(5, 5)
        dgvDataTable.Name = "dgvDataTable"
        dgvDataTable.ReadOnly = True
        dgvDataTable.RowHeadersVisible = False
        dgvDataTable.Size = New Size(958, 688)
        dgvDataTable.TabIndex = 0
        ' 
        ' ucDataTableView
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(pnlRight)
        Controls.Add(pnlLeft)
        Name = "ucDataTableView"
        Size = New Size(1200, 700)
        pnlLeft.ResumeLayout(False)
        GroupBox2.ResumeLayout(False)
        CType(dgvSelectedTags, ComponentModel.ISupportInitialize).EndInit()
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        pnlRight.ResumeLayout(False)
        CType(dgvDataTable, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

    Friend WithEvents pnlLeft As Panel
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents dtFrom As DateTimePicker
    Friend WithEvents Label1 As Label
    Friend WithEvents ttFrom As DateTimePicker
    Friend WithEvents ttTo As DateTimePicker
    Friend WithEvents Label3 As Label
    Friend WithEvents dtTo As DateTimePicker
    Friend WithEvents cboInterval As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents cboAggMethod As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents btnSelectTags As Button
    Friend WithEvents dgvSelectedTags As DataGridView
    Friend WithEvents btnLoadData As Button
    Friend WithEvents btnExport As Button
    Friend WithEvents lblInfo As Label
    Friend WithEvents pnlRight As Panel
    Friend WithEvents dgvDataTable As DataGridView
End Class
