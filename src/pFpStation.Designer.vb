<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class pFpStation
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblName = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.datagrid_data = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.stationTag = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tagValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.datagrid_data, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblName)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(317, 35)
        Me.Panel1.TabIndex = 21
        '
        'lblName
        '
        Me.lblName.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.Location = New System.Drawing.Point(3, 6)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(270, 25)
        Me.lblName.TabIndex = 4
        Me.lblName.Text = "MeterName"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel2
        '
        Me.Panel2.AutoScroll = True
        Me.Panel2.Controls.Add(Me.datagrid_data)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 35)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(317, 484)
        Me.Panel2.TabIndex = 22
        '
        'datagrid_data
        '
        Me.datagrid_data.AllowUserToAddRows = False
        Me.datagrid_data.AllowUserToDeleteRows = False
        Me.datagrid_data.BackgroundColor = System.Drawing.SystemColors.InactiveBorder
        Me.datagrid_data.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.datagrid_data.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.stationTag, Me.tagValue})
        Me.datagrid_data.Dock = System.Windows.Forms.DockStyle.Fill
        Me.datagrid_data.Location = New System.Drawing.Point(0, 0)
        Me.datagrid_data.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.datagrid_data.Name = "datagrid_data"
        Me.datagrid_data.ReadOnly = True
        Me.datagrid_data.RowHeadersVisible = False
        Me.datagrid_data.RowHeadersWidth = 62
        Me.datagrid_data.Size = New System.Drawing.Size(317, 484)
        Me.datagrid_data.TabIndex = 20
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Sr No"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 8
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Visible = False
        Me.DataGridViewTextBoxColumn1.Width = 50
        '
        'stationTag
        '
        Me.stationTag.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.stationTag.HeaderText = "TagName"
        Me.stationTag.MinimumWidth = 100
        Me.stationTag.Name = "stationTag"
        Me.stationTag.ReadOnly = True
        '
        'tagValue
        '
        Me.tagValue.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.tagValue.HeaderText = "Value"
        Me.tagValue.MinimumWidth = 100
        Me.tagValue.Name = "tagValue"
        Me.tagValue.ReadOnly = True
        '
        'pFpStation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.ClientSize = New System.Drawing.Size(317, 519)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "pFpStation"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Station Values"
        Me.TopMost = True
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.datagrid_data, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents lblName As Label
    Friend WithEvents Panel2 As Panel
    Friend WithEvents datagrid_data As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents stationTag As DataGridViewTextBoxColumn
    Friend WithEvents tagValue As DataGridViewTextBoxColumn
End Class
