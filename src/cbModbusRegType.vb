''' <summary>
''' Each item is a KeyValuePair of register code and label, so SetRegisterCode and
''' SelectedRegisterCode find nothing until Sub_refresh has run. An unknown code leaves the
''' selection unchanged.
''' </summary>
Public Class cbModbusRegType
    Inherits ComboBox

    ' Constructor to initialize the combobox
    Public Sub New()
        ' Set the combobox style to dropdown list
        Me.DropDownStyle = ComboBoxStyle.DropDownList
    End Sub

    ' Method to initialize the combobox with options
    Public Sub Sub_refresh()
        ' Clear existing items
        Items.Clear()
        ' Each key matches the leading digit in its label. There is no code 2.
        Items.Add(New KeyValuePair(Of Integer, String)(0, "Coils - 0xxxxx"))
        Items.Add(New KeyValuePair(Of Integer, String)(1, "Discrete Inputs - 1xxxx"))
        Items.Add(New KeyValuePair(Of Integer, String)(3, "Input Registers - 3xxxx"))
        Items.Add(New KeyValuePair(Of Integer, String)(4, "Holding Registers - 4xxxx"))
    End Sub

    ' Method to set the selected value by register code
    Public Sub SetRegisterCode(ByVal code As Integer)
        ' Loop through each item in the combobox
        For index As Integer = 0 To Items.Count - 1
            ' Check if the key of the item matches the given code
            If CType(Items(index), KeyValuePair(Of Integer, String)).Key = code Then
                ' If found, set the selected index to the current index
                SelectedIndex = index
                ' Exit the loop since the code is found
                Exit For
            End If
        Next
    End Sub


    ' Property to get the selected register code
    Public ReadOnly Property SelectedRegisterCode As Integer
        Get
            ' Returns -1 when nothing is selected, including before Sub_refresh.
            If SelectedItem Is Nothing Then Return -1
            Return CType(SelectedItem, KeyValuePair(Of Integer, String)).Key
        End Get
    End Property

End Class
