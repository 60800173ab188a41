''' <summary>
''' Fills three list boxes when the button is clicked, each with a snapshot read from the shared
''' GlobalTags stores: tag values, gateway statuses and device statuses. Every box is cleared first,
''' then gets one "key: value" line per entry.
''' </summary>
Public Class TempTagList

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim tag_list As Dictionary(Of String, TagValue) = GlobalTags.TagDB.GetAllTags()

        ListBox1.Items.Clear()
        For Each entry In tag_list
            ListBox1.Items.Add($"{entry.Key}: {entry.Value.Value}")
        Next


        ' next table show
        Dim gate_list As Dictionary(Of String, GatValue) = GlobalTags.GatewayDB.GetAllGates()

        ListBox2.Items.Clear()
        For Each entry In gate_list
            ListBox2.Items.Add($"{entry.Key}: {entry.Value.Status}")
        Next

        '' next table 
        Dim device_list As Dictionary(Of String, DValue) = GlobalTags.DeviceDB.GetAllDevices()

        ListBox3.Items.Clear()
        For Each entry In device_list
            ListBox3.Items.Add($"{entry.Key}: {entry.Value.Status}")
        Next


    End Sub
End Class
