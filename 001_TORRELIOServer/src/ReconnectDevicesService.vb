''' <summary>
''' Runs from [Global].ReconnectTimer: every enabled device that has no worker in
''' ConnectionThreadTable is queued for a start ("102") again.
''' </summary>
Public Class ReconnectDevicesService

    Public Sub ReconnectDevices(source As Object, e As System.Timers.ElapsedEventArgs)
        Try
            Dim p_DataAccess As New DataAccess
            Dim devices As DataTable = p_DataAccess.RetrieveDevicesDataset().Tables("Devices")
            For Each row As DataRow In devices.Rows
                Dim DeviceID As String = Convert.ToString(row("DeviceID")).Trim
                If Array.IndexOf([Global].ConnectionThreadTable, DeviceID) = -1 AndAlso p_DataAccess.LookupEnableStatusByDeviceID(DeviceID) Then
                    Main.Queue("102", DeviceID, "", "", "LOW")
                End If
            Next
        Catch
        Finally
            [Global].ReconnectTimer.Start()
        End Try
    End Sub

End Class
