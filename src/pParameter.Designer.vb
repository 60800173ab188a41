<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pParameter
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pParameter))
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Cb_ModbusRegType = New Scada.cbModbusRegType()
        Me.Cb_ModbusDataFormat = New Scada.cbModbusDataFormat()
        Me.Cb_ParaName = New Scada.cbParaType()
        Me.txtAdditionFactor = New Scada.txt_box()
        Me.txtMulFactor = New Scada.txt_box()
        Me.txtRegAddress = New Scada.txt_box()
        Me.Cb_DeviceType = New Scada.cbDeviceType()
        Me.btnCancel = New Scada.ScadaButton()
        Me.btnAdd = New Scada.ScadaButton()
        Me.CbParaType1 = New Scada.cbParaType()
        Me.CbParaType2 = New Scada.cbParaType()
        Me.SuspendLayout()
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label6.Location = New System.Drawing.Point(11, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 25)
        Me.Label6.TabIndex = 40
        Me.Label6.Text = "Device Type"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label1.Location = New System.Drawing.Point(11, 77)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(153, 25)
        Me.Label1.TabIndex = 42
        Me.Label1.Text = "Parameter Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label2.Location = New System.Drawing.Point(11, 220)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(169, 25)
        Me.Label2.TabIndex = 44
        Me.Label2.Text = "Modbus Data Type"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label3.Location = New System.Drawing.Point(11, 296)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(192, 25)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = "Modbus Register Add"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label4.Location = New System.Drawing.Point(11, 364)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(237, 25)
        Me.Label4.TabIndex = 49
        Me.Label4.Text = "Value Multiplication Factor"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label5.Location = New System.Drawing.Point(11, 433)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(192, 25)
        Me.Label5.TabIndex = 51
        Me.Label5.Text = "Value Addition Factor"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label7.Location = New System.Drawing.Point(11, 149)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(213, 25)
        Me.Label7.TabIndex = 54
        Me.Label7.Text = "Modbus Registers Types"
        '
        'Cb_ModbusRegType
        '
        Me.Cb_ModbusRegType.DisplayMember = "Value"
        Me.Cb_ModbusRegType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cb_ModbusRegType.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Cb_ModbusRegType.FormattingEnabled = True
        Me.Cb_ModbusRegType.Items.AddRange(New Object() {resources.GetObject("Cb_ModbusRegType.Items"), resources.GetObject("Cb_ModbusRegType.Items1"), resources.GetObject("Cb_ModbusRegType.Items2"), resources.GetObject("Cb_ModbusRegType.Items3"), resources.GetObject("Cb_ModbusRegType.Items4"), resources.GetObject("Cb_ModbusRegType.Items5"), resources.GetObject("Cb_ModbusRegType.Items6"), resources.GetObject("Cb_ModbusRegType.Items7")})
        Me.Cb_ModbusRegType.Location = New System.Drawing.Point(28, 184)
        Me.Cb_ModbusRegType.Name = "Cb_ModbusRegType"
        Me.Cb_ModbusRegType.Size = New System.Drawing.Size(278, 33)
        Me.Cb_ModbusRegType.TabIndex = 12
        Me.Cb_ModbusRegType.ValueMember = "Key"
        '
        'Cb_ModbusDataFormat
        '
        Me.Cb_ModbusDataFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cb_ModbusDataFormat.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Cb_ModbusDataFormat.FormattingEnabled = True
        Me.Cb_ModbusDataFormat.Location = New System.Drawing.Point(28, 257)
        Me.Cb_ModbusDataFormat.Name = "Cb_ModbusDataFormat"
        Me.Cb_ModbusDataFormat.Size = New System.Drawing.Size(278, 33)
        Me.Cb_ModbusDataFormat.TabIndex = 14
        '
        'Cb_ParaName
        '
        Me.Cb_ParaName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cb_ParaName.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Cb_ParaName.FormattingEnabled = True
        Me.Cb_ParaName.Location = New System.Drawing.Point(28, 108)
        Me.Cb_ParaName.Name = "Cb_ParaName"
        Me.Cb_ParaName.Size = New System.Drawing.Size(278, 33)
        Me.Cb_ParaName.TabIndex = 11
        '
        'txtAdditionFactor
        '
        Me.txtAdditionFactor.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAdditionFactor.InvalidBorderColor = System.Drawing.Color.Red
        Me.txtAdditionFactor.IsValidationEnabled = True
        Me.txtAdditionFactor.Location = New System.Drawing.Point(28, 463)
        Me.txtAdditionFactor.MaxLength = 10
        Me.txtAdditionFactor.Name = "txtAdditionFactor"
        Me.txtAdditionFactor.NormalBorderColor = System.Drawing.SystemColors.WindowFrame
        Me.txtAdditionFactor.Size = New System.Drawing.Size(278, 33)
        Me.txtAdditionFactor.TabIndex = 17
        Me.txtAdditionFactor.Text = "0"
        Me.txtAdditionFactor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtAdditionFactor.txt_type = Scada.txt_box.txttype.Quantity
        Me.txtAdditionFactor.ValidBorderColor = System.Drawing.Color.LimeGreen
        '
        'txtMulFactor
        '
        Me.txtMulFactor.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMulFactor.InvalidBorderColor = System.Drawing.Color.Red
        Me.txtMulFactor.IsValidationEnabled = True
        Me.txtMulFactor.Location = New System.Drawing.Point(28, 394)
        Me.txtMulFactor.MaxLength = 10
        Me.txtMulFactor.Name = "txtMulFactor"
        Me.txtMulFactor.NormalBorderColor = System.Drawing.SystemColors.WindowFrame
        Me.txtMulFactor.Size = New System.Drawing.Size(278, 33)
        Me.txtMulFactor.TabIndex = 16
        Me.txtMulFactor.Text = "1"
        Me.txtMulFactor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtMulFactor.txt_type = Scada.txt_box.txttype.Quantity
        Me.txtMulFactor.ValidBorderColor = System.Drawing.Color.LimeGreen
        '
        'txtRegAddress
        '
        Me.txtRegAddress.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRegAddress.InvalidBorderColor = System.Drawing.Color.Red
        Me.txtRegAddress.IsValidationEnabled = True
        Me.txtRegAddress.Location = New System.Drawing.Point(28, 324)
        Me.txtRegAddress.MaxLength = 5
        Me.txtRegAddress.Name = "txtRegAddress"
        Me.txtRegAddress.NormalBorderColor = System.Drawing.SystemColors.WindowFrame
        Me.txtRegAddress.Size = New System.Drawing.Size(278, 33)
        Me.txtRegAddress.TabIndex = 15
        Me.txtRegAddress.Text = "0"
        Me.txtRegAddress.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtRegAddress.txt_type = Scada.txt_box.txttype.Numeric
        Me.txtRegAddress.ValidBorderColor = System.Drawing.Color.LimeGreen
        '
        'Cb_DeviceType
        '
        Me.Cb_DeviceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cb_DeviceType.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Cb_DeviceType.FormattingEnabled = True
        Me.Cb_DeviceType.Location = New System.Drawing.Point(28, 38)
        Me.Cb_DeviceType.Name = "Cb_DeviceType"
        Me.Cb_DeviceType.Size = New System.Drawing.Size(278, 33)
        Me.Cb_DeviceType.TabIndex = 10
        '
        'btnCancel
        '
        Me.btnCancel.ButtonText = "CANCEL"
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.Location = New System.Drawing.Point(179, 513)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 34)
        Me.btnCancel.TabIndex = 19
        Me.btnCancel.TargetScreen = Nothing
        '
        'btnAdd
        '
        Me.btnAdd.ButtonText = "ADD"
        Me.btnAdd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAdd.Location = New System.Drawing.Point(42, 513)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(112, 34)
        Me.btnAdd.TabIndex = 18
        Me.btnAdd.TargetScreen = Nothing
        '
        'CbParaType1
        '
        Me.CbParaType1.DisplayMember = "Description"
        Me.CbParaType1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbParaType1.Location = New System.Drawing.Point(10, 10)
        Me.CbParaType1.Name = "CbParaType1"
        Me.CbParaType1.Size = New System.Drawing.Size(121, 21)
        Me.CbParaType1.TabIndex = 0
        Me.CbParaType1.ValueMember = "Name"
        '
        'CbParaType2
        '
        Me.CbParaType2.DisplayMember = "Description"
        Me.CbParaType2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbParaType2.Location = New System.Drawing.Point(0, 0)
        Me.CbParaType2.Name = "CbParaType2"
        Me.CbParaType2.Size = New System.Drawing.Size(121, 21)
        Me.CbParaType2.TabIndex = 0
        Me.CbParaType2.ValueMember = "Name"
        '
        'pParameter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(338, 576)
        Me.ControlBox = False
        Me.Controls.Add(Me.Cb_ModbusRegType)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Cb_ModbusDataFormat)
        Me.Controls.Add(Me.Cb_ParaName)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtAdditionFactor)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtMulFactor)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtRegAddress)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Cb_DeviceType)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAdd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "pParameter"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "pParameter"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Cb_DeviceType As cbDeviceType
    Friend WithEvents Label6 As Label
    Friend WithEvents btnCancel As ScadaButton
    Friend WithEvents btnAdd As ScadaButton
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtRegAddress As txt_box
    Friend WithEvents Label4 As Label
    Friend WithEvents txtMulFactor As txt_box
    Friend WithEvents Label5 As Label
    Friend WithEvents txtAdditionFactor As txt_box
    Friend WithEvents CbParaType1 As cbParaType
    Friend WithEvents CbParaType2 As cbParaType
    Friend WithEvents Cb_ParaName As cbParaType
    Friend WithEvents Cb_ModbusDataFormat As cbModbusDataFormat
    Friend WithEvents Label7 As Label
    Friend WithEvents Cb_ModbusRegType As cbModbusRegType
End Class
