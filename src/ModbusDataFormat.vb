''' <summary>
''' A register data format that ModbusReader decodes: Code is what ptable.p_type stores.
''' </summary>
Public Class ModbusDataFormat
    Public Property Id As Integer
    Public Property Code As String

    Public Overrides Function ToString() As String
        Return Code
    End Function
End Class

Public Class StaticModbusDataFormats
    Private Shared ReadOnly Codes As String() = {
        "INT16", "UINT16", "SINT16",
        "INT32", "UINT32", "FLOAT32", "INT32_WS", "UINT32_WS", "FLOAT32_WS",
        "INT32_BS", "UINT32_BS", "FLOAT32_BS", "INT32_WBS", "UINT32_WBS", "FLOAT32_WBS",
        "FLOAT64", "FLOAT64_WS", "FLOAT64_BS", "FLOAT64_WBS"}

    ''' <summary>
    ''' Ids start at 1, so 0 stays "no format" for the combo box.
    ''' </summary>
    Public Shared Function GetFormats() As List(Of ModbusDataFormat)
        Return Codes.Select(Function(c, i) New ModbusDataFormat With {.Id = i + 1, .Code = c}).ToList()
    End Function
End Class
