' Polls a SQL Server CommandQueue table on a timer for three kinds of command rows: RTE remote
' door unlocks, FSYNC sync requests and PART part requests. Each row becomes one or more string
' arrays placed on the shared HighPriorityQueue or LowPriorityQueue. The row is then marked
' deleted, and the adapter's Update removes it from the database. The handler stops
' SQLDBCommandProcessorTimer on entry and restarts it in Finally. Queue builds each array and
' signals MainQueueEvent so a waiting consumer picks the work up.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Globalization
Imports Microsoft.VisualBasic.ApplicationServices
class DatabaseCommandMonitor
    ''' <summary>
    ''' The signature matches System.Timers.Timer.Elapsed, so this runs once per tick of
    ''' SQLDBCommandProcessorTimer.
    ''' </summary>
    Public Sub DatabaseCommandProcessor(source As System.Object, e As System.Timers.ElapsedEventArgs)
        ' Stopping the timer first keeps a slow pass from overlapping the next tick; the Finally
        ' block restarts it whether or not the pass succeeds.
        SQLDBCommandProcessorTimer.Stop()

        Dim da As New DataAccess

        ' One connection serves all three adapters; it is opened once before the first Fill and
        ' closed or disposed at the end.
        Dim SQLDBConnection As New SqlClient.SqlConnection(LoadConnectionString)
        Dim SQLTrsDA As SqlClient.SqlDataAdapter, dsSource As DataSet, cb As SqlClient.SqlCommandBuilder
        Dim currentOperator As String, currentUserID As String
        Dim strDoorID As String

       Try
            ' Operator name and user ID are fixed values; they are embedded in the unlock payloads
            ' and operator messages queued below.
            currentOperator = "SQL_DB_ADMIN"
            currentUserID = "0"

            ' Remote Door Unlocking Command
            SQLTrsDA = New SqlClient.SqlDataAdapter("SELECT TransactionID,Command,Parameter1 FROM CommandQueue WHERE Command = 'RTE';", SQLDBConnection)
            ' The builder derives the DELETE command that the Update call needs to remove the rows
            ' marked deleted in the loop.
            cb = New SqlClient.SqlCommandBuilder(SQLTrsDA)
            dsSource = New DataSet With {
                .Locale = CultureInfo.InvariantCulture
            }
            SQLDBConnection.Open()
            SQLTrsDA.Fill(dsSource, "CommandQueue")

            If dsSource.Tables("CommandQueue").Rows.Count > 0 Then
                strDoorID = ""

                For i As Integer = 0 To dsSource.Tables("CommandQueue").Rows.Count - 1

                    ' A row with a null Parameter1 queues nothing but is still deleted below, so
                    ' it is dropped rather than retried.
                    If (dsSource.Tables("CommandQueue").Rows(i)("Parameter1") IsNot DBNull.Value) Then
                        strDoorID = Convert.ToString(dsSource.Tables("CommandQueue").Rows(i)("Parameter1")).Trim

                        ' The door ID leads to a device, and the device type picks the payload
                        ' format; a Nothing type becomes "" and falls to Case Else, so the row is
                        ' removed with nothing queued.
                        Dim DeviceID = da.LookupDeviceIDByDoorID(strDoorID)

                        ' get doors unlock delay
                        Select Case If(da.LookupDeviceTypeByDeviceID(DeviceID), "")

                            ' Example: an unlock delay of "5" gives the device command "F0105",
                            ' then Chr(3), then "UNLOCKEDBYADMIN0".
                            Case "100"
                                ' queue up remote door unlock command to V2 control box...
                                Dim strDoorName As String, VDelay As String

                                strDoorName = da.LookupDoorNameByDoorID(strDoorID)
                                VDelay = da.LookupUnlockDelayForDoor(strDoorID)

                                ' In every branch, a 102 command is enqueued on the high priority
                                ' queue ahead of the 104 commands for the same device.
                                Queue("102", DeviceID, "", "", "HIGH", "", "", "", "")  ' Ok Break PC Comm

                                Queue("104", DeviceID, "F01" + VDelay.PadLeft(2, "0"c) + Chr(3) + "UNLOCKEDBYADMIN" + currentUserID.Trim, "", "HIGH", "201", "", "", "")

                            ' Sends the raw delay with command type 230, then a second 104 with an
                            ' empty device command, type 207 and verify string "OK".
                            Case "110"
                                Dim delaystr As String, Message As String, DoorName As String

                                DoorName = da.LookupDoorNameByDoorID(strDoorID)
                                delaystr = da.LookupUnlockDelayForDoor(strDoorID)

                                Queue("102", DeviceID, "", "", "HIGH", "", "", "", "") ' ok Break PC Comm

                                Queue("104", DeviceID, delaystr, "SUCCESS", "HIGH", "230", "Access Granted by Operator: " + currentOperator, DoorName, "")

                                Queue("104", DeviceID, "", "SUCCESS", "HIGH", "207", "Access Granted by Operator: " + currentOperator, DoorName, "OK")


                            Case "150"
                                Dim DoorName As String, doorNum As String, delayStr As String

                                DoorName = da.LookupDoorNameByDoorID(strDoorID)
                                doorNum = da.LookupDoorNumberByDoorID(strDoorID)
                                delayStr = da.LookupUnlockDelayForDoor(strDoorID)


                                Queue("102", DeviceID, "", "", "HIGH", "", "", "", "") '  Ok Break PC Comm
                                ' Example: door number "2 " and delay "7" give "F0102" plus "07",
                                ' i.e. "F010207"; TrimEnd removes only trailing spaces.
                                Queue("104", DeviceID, "F010" + doorNum.TrimEnd + delayStr.PadLeft(2, "0"c), "SUCCESS", "HIGH", "203", "Access Granted by Operator: " + currentOperator, DoorName, "OK")

                            Case "8"

                                Dim DoorName As String, doorNum As String, delayStr As String

                                DoorName = da.LookupDoorNameByDoorID(strDoorID)
                                doorNum = da.LookupDoorNumberByDoorID(strDoorID)
                                delayStr = da.LookupUnlockDelayForDoor(strDoorID)

                                ' Door number "0" gets a "!" pulse and "1" gets a "^" pulse, e.g.
                                ' delay "3" gives "!03"; any other door number queues nothing, yet
                                ' the row is still deleted.
                                If (doorNum.TrimEnd = "0") Then
                                    Queue("102", DeviceID, "", "", "HIGH", "", "", "", "") ' Ok Break PC Comm
                                    Queue("104", DeviceID, "!" + delayStr.PadLeft(2, "0"c), "", "HIGH", "200", "", "", "") ' Door 1 Pulse
                                    Queue("104", DeviceID, "", "SUCCESS", "HIGH", "207", "Access Granted by Operator: " + currentOperator, DoorName, "")
                                End If

                                If (doorNum.TrimEnd = "1") Then
                                    Queue("102", DeviceID, "", "", "HIGH", "", "", "", "") ' OK Break PC Comm
                                    Queue("104", DeviceID, "^" + delayStr.PadLeft(2, "0"c), "", "HIGH", "200", "", "", "")  ' Door 2 Pulse
                                    Queue("104", DeviceID, "", "SUCCESS", "HIGH", "207", "Access Granted by Operator: " + currentOperator, DoorName, "")
                                End If

                            Case "160"
                                Dim DoorName As String, doorNum As String, delayStr As String

                                ' Eclipse E2 Remote Door Unlock Command
                                DoorName = da.LookupDoorNameByDoorID(strDoorID)
                                doorNum = da.LookupDoorNumberByDoorID(strDoorID)
                                delayStr = da.LookupUnlockDelayForDoor(strDoorID)

                                Queue("102", DeviceID, "", "", "HIGH", "", "", "", "")
                                ' Uses the same payload layout as type 150.
                                Queue("104", DeviceID, "F010" + doorNum.TrimEnd + delayStr.PadLeft(2, "0"c), "SUCCESS", "HIGH", "203", "Access Granted by Operator: " + currentOperator, DoorName, "OK")

                            Case Else
                                ' do nothing...

                        End Select
                    End If

                    ' Delete only marks a filled (unchanged) row as Deleted and leaves it in Rows,
                    ' so the loop indices stay valid until Update runs.
                    dsSource.Tables("CommandQueue").Rows(i).Delete()
                Next
            End If

            ' Update issues one DELETE per marked row and accepts the changes; if it throws, the
            ' empty Catch skips the FSYNC and PART sections for this pass.
            SQLTrsDA.Update(dsSource, "CommandQueue")


            ' database Sync Request Command
            SQLTrsDA = New SqlClient.SqlDataAdapter("SELECT TransactionID, Command FROM CommandQueue WHERE Command = 'FSYNC';", SQLDBConnection)
            cb = New SqlClient.SqlCommandBuilder(SQLTrsDA)
            ' Clear empties the same "CommandQueue" table so it can be refilled with FSYNC rows;
            ' the earlier changes were already accepted by Update.
            dsSource.Clear()
            SQLTrsDA.Fill(dsSource, "CommandQueue")

            If dsSource.Tables("CommandQueue").Rows.Count > 0 Then
                For i As Integer = 0 To dsSource.Tables("CommandQueue").Rows.Count - 1
                    ' Each FSYNC row queues its own 109 request, so three pending rows produce
                    ' three requests.
                    Queue("109", "", " ", "", "HIGH", "", "", "SQL_DB_ADMIN", "") ' Request UpDate
                    dsSource.Tables("CommandQueue").Rows(i).Delete()
                Next
            End If

            SQLTrsDA.Update(dsSource, "CommandQueue")


            ' primary Server Table Part Request Command
            SQLTrsDA = New SqlClient.SqlDataAdapter("SELECT TransactionID,Command,Parameter1 FROM CommandQueue WHERE Command = 'PART';", SQLDBConnection)
            cb = New SqlClient.SqlCommandBuilder(SQLTrsDA)
            dsSource.Clear()
            dsSource.Locale = CultureInfo.InvariantCulture
            SQLTrsDA.Fill(dsSource, "CommandQueue")

            If (dsSource.Tables("CommandQueue").Rows.Count > 0) Then
                strDoorID = ""

                For i As Integer = 0 To dsSource.Tables("CommandQueue").Rows.Count - 1
                    If (dsSource.Tables("CommandQueue").Rows(i)("Parameter1") IsNot DBNull.Value) Then
                        strDoorID = Convert.ToString(dsSource.Tables("CommandQueue").Rows(i)("Parameter1")).Trim
                        ' Part requests go to the low priority queue, with the door ID carried in
                        ' the message slot.
                        Queue("135", "", "", "", "LOW", "", strDoorID, "", "")  ' Part Request Table
                    End If

                    dsSource.Tables("CommandQueue").Rows(i).Delete()
                Next
            End If

            SQLTrsDA.Update(dsSource, "CommandQueue")

            ' Close runs only on the success path; on an exception, Dispose in Finally still
            ' releases the connection.
            SQLDBConnection.Close()
        Catch
        Finally
            ' clean up resources...

            SQLDBConnection.Dispose()
            ' The empty Catch swallows every error, and the timer still restarts, so rows not yet
            ' deleted are picked up again on the next tick.
            SQLDBCommandProcessorTimer.Start()
        End Try

    End Sub


    ''' <summary>
    ''' Packs the arguments into an 11-element array: index 6 is always "1" and index 10 is Nothing.
    ''' Only an exact, case-sensitive "HIGH" selects the high priority queue; any other priority
    ''' goes to the low one.
    ''' </summary>
    Private Shared Sub Queue(ByVal cmd As String, ByVal deviceId As String, ByVal deviceCommand As String, ByVal logType As String,
    ByVal priority As String, ByVal deviceCommandType As String, ByVal message As String, ByVal location As String, ByVal verifyStr As String)

        Try
            Dim values As String() = {cmd, deviceId, deviceCommand, logType, priority, deviceCommandType, "1", message, location, verifyStr, Nothing}

            If (priority = "HIGH") Then
                HighPriorityQueue.Enqueue(values)
            Else
                LowPriorityQueue.Enqueue(values)
            End If

            ' Setting the event after the enqueue ensures that a consumer woken by it finds the
            ' new item; a NullReferenceException here or in Enqueue is swallowed and the item is
            ' lost.
            MainQueueEvent.Set()
        Catch e1 As NullReferenceException
        End Try
    End Sub
End Class
