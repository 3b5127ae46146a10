' Drains two shared command queues on a dedicated loop and turns each command into work for
' per-device transmit threads. Main.Queue posts 11-element string arrays into HighPriorityQueue or
' LowPriorityQueue and signals MainQueueEvent. CommandQueueProcessor then wakes, unpacks each
' array and hands its fields to ProcessCommand. ProcessCommand looks the device up in the shared
' ConnectionThreadTable, where an index is a device's slot. It then either claims a slot and
' starts a transmit thread, or pushes a message array onto that slot's SubQueueHigh or SubQueueLow
' and sets its SubQueueEvent. The value 50000 is the not-found result of both slot searches, and
' the branches test for it before touching a slot.
Imports System.Threading

''' <summary>
''' Keeps no fields; every table, queue and event it reads or writes lives in [Global].
''' </summary>
Class ComProcessor


    'COMMAND QUEUE PROCESSOR
    Public Sub CommandQueueProcessor()

        ' Runs for the life of the thread and never returns: each pass drains the queues, then
        ' blocks on MainQueueEvent.
        While True

            ' An entry that is Nothing makes the indexing throw NullReferenceException. That and
            ' ArgumentException are swallowed, the items still queued stay there, and draining
            ' resumes after the wait below.
            Try
                Dim tmpCmd As String = ""
                Dim tmpDeviceId As String = ""
                Dim tmpDeviceCommand As String = ""
                Dim tmpLogType As String = ""
                Dim tmpPriority As String = ""
                Dim tmpDeviceCommandType As String = ""
                Dim tmpMessage As String = ""
                Dim tmpLocation As String = ""
                Dim tmpVerificationStr As String = ""

                ' The array allocated here is only a placeholder. Each Dequeue replaces it with
                ' the array Queue built, whose indices 0-5 and 7-9 are read below.
                Dim queueContent(10) As String

                Dim FrontOfHighQueue As Integer
                Dim FrontOfLowQueue As Integer

                ' A count above 1 jumps back to the top, so high items keep coming first. When the
                ' high queue held exactly one item, that item is processed and then one low item
                ' is tried before high is checked again. Example: 3 high and 2 low give the order
                ' H,H,H,L,L. The loop ends after the first pass that found at most one item in
                ' each queue.
                While True

                    FrontOfHighQueue = [Global].HighPriorityQueue.Count
                    If FrontOfHighQueue > 0 Then
                        queueContent = CType([Global].HighPriorityQueue.Dequeue(), String())
                        tmpCmd = queueContent(0)
                        tmpDeviceId = queueContent(1)
                        tmpDeviceCommand = queueContent(2)
                        tmpLogType = queueContent(3)
                        tmpPriority = queueContent(4)
                        tmpDeviceCommandType = queueContent(5)
                        tmpMessage = queueContent(7)
                        tmpLocation = queueContent(8)
                        tmpVerificationStr = queueContent(9)
                        ProcessCommand(tmpCmd, tmpDeviceId, tmpDeviceCommand, tmpLogType, tmpPriority, tmpDeviceCommandType, tmpMessage, tmpLocation, tmpVerificationStr)

                        If FrontOfHighQueue > 1 Then
                            Continue While
                        End If

                    End If

                    FrontOfLowQueue = [Global].LowPriorityQueue.Count
                    If FrontOfLowQueue > 0 Then
                        queueContent = CType([Global].LowPriorityQueue.Dequeue(), String())
                        tmpCmd = queueContent(0)
                        tmpDeviceId = queueContent(1)
                        tmpDeviceCommand = queueContent(2)
                        tmpLogType = queueContent(3)
                        tmpPriority = queueContent(4)
                        tmpDeviceCommandType = queueContent(5)
                        tmpMessage = queueContent(7)
                        tmpLocation = queueContent(8)
                        tmpVerificationStr = queueContent(9)
                        ProcessCommand(tmpCmd, tmpDeviceId, tmpDeviceCommand, tmpLogType, tmpPriority, tmpDeviceCommandType, tmpMessage, tmpLocation, tmpVerificationStr)

                        If FrontOfLowQueue > 1 Then
                            Continue While
                        End If

                    End If

                    ' Items enqueued while the last commands were being processed have already set
                    ' MainQueueEvent, so the WaitOne below returns at once for them.
                    Exit While

                End While


            Catch ex1 As NullReferenceException

            Catch ex2 As ArgumentException

            End Try

            ' MainQueueEvent is an AutoResetEvent, so one Set releases one wait however many items
            ' arrived. This is why each wake drains the queues instead of taking a single item.
            [Global].MainQueueEvent.WaitOne()

        End While

    End Sub


    ''' <summary>
    ''' Dispatches one command code. "102" claims a slot and starts a transmit thread. The other
    ''' codes build a message array whose index 5 carries a code and enqueue it on one or more
    ''' device slots. A code with no matching Case does nothing. Unless a Case overwrites them, the
    ''' defaults below give a "Y" message with the other used fields empty.
    ''' </summary>
    Public Sub ProcessCommand(ByVal cmd As String, ByVal deviceId As String, ByVal deviceCommand As String, ByVal logType As String, ByVal priority As String, ByVal deviceCommandType As String, ByVal message As String, ByVal location As String, ByVal verifyStr As String)
        Dim p_DataAccess As New DataAccess
        ' Slot of the device, or 50000 when no slot holds this exact ID.
        Dim deviceThreadPos As Integer = FindDeviceIDPosition(deviceId)
        ' Eleven elements to mirror Queue's layout, but only indices 2, 3, 5, 7, 8 and 9 are
        ' filled. One array is allocated per call.
        Dim tmpMessage(10) As String
        tmpMessage(9) = ""
        tmpMessage(3) = ""
        tmpMessage(5) = "Y"
        tmpMessage(7) = ""
        tmpMessage(8) = ""
        tmpMessage(2) = ""

        Try

            Select Case cmd

                ' Acts only when the device holds no slot yet and is enabled, so a repeated start
                ' for a device that already has a slot does nothing. If all 32001 slots are taken,
                ' FindNextAvailableConnection returns 50000 and the call returns without any
                ' change.
                Case "102"
                    'START A DEVICE OR TEST DEVICE IF IT HAS NEVER BEEN STARTED
                    If deviceThreadPos = 50000 AndAlso p_DataAccess.LookupEnableStatusByDeviceID(deviceId) Then
                        deviceThreadPos = FindNextAvailableConnection()
                        If deviceThreadPos = 50000 Then
                            Exit Sub
                        End If
                        ' The slot is claimed first so that later commands for this device find it
                        ' through FindDeviceIDPosition. Fresh synchronized queues replace whatever
                        ' a previous occupant left at this index.
                        [Global].ConnectionThreadTable(deviceThreadPos) = deviceId
                        [Global].SubQueueHigh(deviceThreadPos) = Queue.Synchronized(New Queue)
                        [Global].SubQueueHigh(deviceThreadPos).Clear()
                        [Global].SubQueueLow(deviceThreadPos) = Queue.Synchronized(New Queue)
                        [Global].SubQueueLow(deviceThreadPos).Clear()

                        tmpMessage(9) = ""
                        tmpMessage(3) = ""
                        tmpMessage(5) = "Y"
                        tmpMessage(7) = ""
                        tmpMessage(8) = ""
                        tmpMessage(2) = ""

                        ' The "Y" message is queued and its event set before the transmit thread
                        ' exists, so the message is already waiting when the thread starts.
                        [Global].SubQueueHigh(deviceThreadPos).Enqueue(tmpMessage)
                        [Global].SubQueueEvent(deviceThreadPos).Set()
                        ' The processor class is chosen by device type, and types 150 and 160
                        ' share one class. For a type with no Case, the slot stays claimed and the
                        ' "Y" message stays queued, but no thread is started. Each thread receives
                        ' only the slot index.
                        Select Case p_DataAccess.LookupDeviceTypeByDeviceID(deviceId)
                            Case "8"
                                Dim TransmitThread As New Thread(AddressOf New TransmissionProcessor8000().TransmitThreadStart)
                                TransmitThread.Start(deviceThreadPos)

                            Case "100"
                                Dim TransmitThread As New Thread(AddressOf New TransmissionProcessor3500().TransmitThreadStart)
                                TransmitThread.Start(deviceThreadPos)

                            Case "110"
                                Dim TransmitThread As New Thread(AddressOf New TransmissionProcessorJ().TransmitThreadStart)
                                TransmitThread.Start(deviceThreadPos)

                            Case "150"
                                Dim TransmitThread As New Thread(AddressOf New TransmissionProcessorOne().TransmitThreadStart)
                                TransmitThread.Start(deviceThreadPos)

                            Case "160"
                                Dim TransmitThread As New Thread(AddressOf New TransmissionProcessorOne().TransmitThreadStart)
                                TransmitThread.Start(deviceThreadPos)

                        End Select
                    End If


                ' Copies the caller's fields unchanged into the message array. It requires an
                ' existing slot and an enabled device. Priority "HIGH" selects SubQueueHigh; any
                ' other value, including empty, selects SubQueueLow.
                Case "104"
                    'SEND COMMAND TO DEVICE OR ENQUEUE IF NECESSARY
                    If deviceThreadPos <> 50000 AndAlso p_DataAccess.LookupEnableStatusByDeviceID(deviceId) Then
                        tmpMessage(9) = verifyStr
                        tmpMessage(3) = logType
                        tmpMessage(5) = deviceCommandType
                        tmpMessage(7) = message
                        tmpMessage(8) = location
                        tmpMessage(2) = deviceCommand
                        If priority = "HIGH" Then
                            [Global].SubQueueHigh(deviceThreadPos).Enqueue(tmpMessage)
                            [Global].SubQueueEvent(deviceThreadPos).Set()
                        Else
                            [Global].SubQueueLow(deviceThreadPos).Enqueue(tmpMessage)
                            [Global].SubQueueEvent(deviceThreadPos).Set()
                        End If
                    End If


                ' Sends code "Z" to a device that holds a slot, with no enabled check, so it also
                ' reaches a disabled device that still holds one. The slot entry in
                ' ConnectionThreadTable is not changed here.
                Case "103"
                    'STOP DEVICE
                    If deviceThreadPos <> 50000 Then
                        tmpMessage(9) = ""
                        tmpMessage(3) = ""
                        tmpMessage(5) = "Z"
                        tmpMessage(7) = ""
                        tmpMessage(8) = ""
                        tmpMessage(2) = ""
                        If priority = "HIGH" Then
                            [Global].SubQueueHigh(deviceThreadPos).Enqueue(tmpMessage)
                            [Global].SubQueueEvent(deviceThreadPos).Set()
                        Else
                            [Global].SubQueueLow(deviceThreadPos).Enqueue(tmpMessage)
                            [Global].SubQueueEvent(deviceThreadPos).Set()
                        End If
                    End If


                ' Queues code "223" at high priority for one device, then refreshes
                ' TimeOfLastChangeInDatabase and sets the client status to "Ready.". Both of those
                ' steps are skipped when the device holds no slot.
                Case "106"
                    'UPDATE DPS AND DOOR STATUS
                    p_DataAccess.LookupDeviceTypeByDeviceID(deviceId)
                    If deviceThreadPos <> 50000 Then
                        tmpMessage(9) = ""
                        tmpMessage(3) = ""
                        tmpMessage(5) = "223"
                        tmpMessage(7) = ""
                        tmpMessage(8) = ""
                        tmpMessage(2) = ""
                        [Global].SubQueueHigh(deviceThreadPos).Enqueue(tmpMessage)
                        [Global].SubQueueEvent(deviceThreadPos).Set()
                        [Global].TimeOfLastChangeInDatabase = p_DataAccess.LookupDatabaseLastChange
                        p_DataAccess.SetClientStatus("Ready.")
                    End If


                ' Sends the same "223" message to every device in the Devices table that holds a
                ' slot, and skips the rest. The timestamp and "Ready." status are written once,
                ' after the loop. With no rows, DeviceCount is -1 and the loop body never runs.
                Case "109"
                    'UPDATE DPS AND DOOR STATUS OF ALL DEVICES
                    Try
                        Dim devicesDataSet As New DataSet
                        devicesDataSet.Locale = System.Globalization.CultureInfo.InvariantCulture
                        devicesDataSet = p_DataAccess.RetrieveCustomDataset("SELECT DeviceID,DeviceType FROM Devices", "Devices")
                        Dim DeviceCount = devicesDataSet.Tables("Devices").Rows.Count - 1
                        For m As Integer = 0 To DeviceCount
                            Dim tmpDeviceId As String = devicesDataSet.Tables("Devices").Rows(m).Item("DeviceID").ToString.Trim
                            deviceThreadPos = FindDeviceIDPosition(tmpDeviceId)
                            Dim tmpDeviceType As String = p_DataAccess.LookupDeviceTypeByDeviceID(tmpDeviceId).Trim
                            If deviceThreadPos <> 50000 Then
                                ' The same array object is rewritten and enqueued for every slot,
                                ' so all slots share one reference. This works only while each
                                ' device gets identical values.
                                tmpMessage(9) = ""
                                tmpMessage(3) = ""
                                tmpMessage(5) = "223"
                                tmpMessage(7) = ""
                                tmpMessage(8) = ""
                                tmpMessage(2) = ""
                                [Global].SubQueueHigh(deviceThreadPos).Enqueue(tmpMessage)
                                [Global].SubQueueEvent(deviceThreadPos).Set()
                            End If
                        Next
                        [Global].TimeOfLastChangeInDatabase = p_DataAccess.LookupDatabaseLastChange
                        p_DataAccess.SetClientStatus("Ready.")
                    Catch ex As NullReferenceException
                    End Try


                ' Sends code "251" only to enabled devices of type 150 or 160 that hold a slot.
                ' Any exception is swallowed and ends the loop, so devices after a failing row
                ' receive nothing.
                Case "140"
                    'LOAD FIRMWARE TO ALL TYPE 150 AND 160 DEVICES
                    Try
                        Dim devicesDataSet As DataSet = p_DataAccess.RetrieveCustomDataset("SELECT DeviceID,DeviceType from Devices WHERE DeviceType = '150' OR DeviceType = '160'", "Devices")
                        Dim DeviceCount As Integer = devicesDataSet.Tables("Devices").Rows.Count
                        For m As Integer = 0 To DeviceCount - 1
                            Dim Device = Convert.ToString(devicesDataSet.Tables("Devices").Rows(m).Item("DeviceID")).Trim
                            Dim tmpDeviceThreadPos As Integer = FindDeviceIDPosition(Device)
                            If tmpDeviceThreadPos <> 50000 AndAlso p_DataAccess.LookupEnableStatusByDeviceID(Device) Then
                                tmpMessage(9) = ""
                                tmpMessage(3) = ""
                                tmpMessage(5) = "251"
                                tmpMessage(7) = ""
                                tmpMessage(8) = ""
                                tmpMessage(2) = ""
                                [Global].SubQueueHigh(tmpDeviceThreadPos).Enqueue(tmpMessage)
                                [Global].SubQueueEvent(tmpDeviceThreadPos).Set()
                            End If
                        Next
                    Catch ex As Exception
                    End Try

                ' Uses the same selection and failure handling as "140", but with code "252".
                Case "141"
                    'LOAD TAGS TO ALL TYPE 150 AND 160 DEVICES
                    Try
                        Dim devicesDataSet As DataSet = p_DataAccess.RetrieveCustomDataset("SELECT DeviceID,DeviceType from Devices WHERE DeviceType = '150' OR DeviceType = '160'", "Devices")
                        Dim DeviceCount As Integer = devicesDataSet.Tables("Devices").Rows.Count
                        For m As Integer = 0 To DeviceCount - 1
                            Dim Device = Convert.ToString(devicesDataSet.Tables("Devices").Rows(m).Item("DeviceID")).Trim
                            Dim tmpDeviceThreadPos As Integer = FindDeviceIDPosition(Device)
                            If tmpDeviceThreadPos <> 50000 AndAlso p_DataAccess.LookupEnableStatusByDeviceID(Device) Then
                                tmpMessage(9) = ""
                                tmpMessage(3) = ""
                                tmpMessage(5) = "252"
                                tmpMessage(7) = ""
                                tmpMessage(8) = ""
                                tmpMessage(2) = ""
                                [Global].SubQueueHigh(tmpDeviceThreadPos).Enqueue(tmpMessage)
                                [Global].SubQueueEvent(tmpDeviceThreadPos).Set()
                            End If
                        Next
                    Catch ex As Exception
                    End Try


                ' Sends the same "223" message as "109", limited to types 150 and 160 and with no
                ' enabled check. It also refreshes the timestamp and status after the loop.
                Case "138"
                    'UPDATE DOOR SCHEDULES FOR ALL DEVICES
                    Try
                        Dim devicesDataSet As DataSet = p_DataAccess.RetrieveCustomDataset("SELECT DeviceID,DeviceType FROM Devices WHERE DeviceType = '150' OR DeviceType = '160'", "Devices")
                        Dim DeviceCount As Integer = devicesDataSet.Tables("Devices").Rows.Count
                        For m As Integer = 0 To DeviceCount - 1
                            Dim tmpDeviceId As String = devicesDataSet.Tables("Devices").Rows(m).Item("DeviceID").ToString.Trim
                            deviceThreadPos = FindDeviceIDPosition(tmpDeviceId)
                            If deviceThreadPos <> 50000 Then
                                tmpMessage(9) = ""
                                tmpMessage(3) = ""
                                tmpMessage(5) = "223"
                                tmpMessage(7) = ""
                                tmpMessage(8) = ""
                                tmpMessage(2) = ""
                                [Global].SubQueueHigh(deviceThreadPos).Enqueue(tmpMessage)
                                [Global].SubQueueEvent(deviceThreadPos).Set()
                            End If
                        Next
                        [Global].TimeOfLastChangeInDatabase = p_DataAccess.LookupDatabaseLastChange
                        p_DataAccess.SetClientStatus("Ready.")
                    Catch ex As NullReferenceException
                    End Try


                ' Sends code "231" to every device that holds a slot, carrying the caller's
                ' message text at index 7. Unlike "109", it updates only the timestamp and not the
                ' client status.
                Case "135"
                    'LOCK AN ENTIRE SYSTEM
                    Try
                        Dim devicesDataSet As New DataSet
                        devicesDataSet.Locale = System.Globalization.CultureInfo.InvariantCulture
                        devicesDataSet = p_DataAccess.RetrieveCustomDataset("SELECT DeviceID,DeviceType FROM Devices", "Devices")
                        Dim DeviceCount = devicesDataSet.Tables("Devices").Rows.Count - 1
                        For m As Integer = 0 To DeviceCount
                            Dim tmpDeviceId As String = devicesDataSet.Tables("Devices").Rows(m).Item("DeviceID").ToString.Trim
                            Dim tmpDeviceType As String = p_DataAccess.LookupDeviceTypeByDeviceID(tmpDeviceId).Trim
                            deviceThreadPos = FindDeviceIDPosition(tmpDeviceId)

                            If deviceThreadPos <> 50000 Then
                                tmpMessage(9) = ""
                                tmpMessage(3) = ""
                                tmpMessage(5) = "231"
                                tmpMessage(7) = message
                                tmpMessage(8) = ""
                                tmpMessage(2) = ""
                                [Global].SubQueueHigh(deviceThreadPos).Enqueue(tmpMessage)
                                [Global].SubQueueEvent(deviceThreadPos).Set()
                            End If

                        Next
                        [Global].TimeOfLastChangeInDatabase = p_DataAccess.LookupDatabaseLastChange
                    Catch ex As NullReferenceException
                    End Try


            End Select
        Catch ex1 As NullReferenceException
        Catch ex2 As ArgumentException
        Catch ex3 As IndexOutOfRangeException
        End Try

    End Sub

    ''' <summary>
    ''' Scans slots 0 to 32000 for the first entry equal to the string "NULL", which Main.OnStart
    ''' writes into every slot. Returns 50000 when none is free. Example: with slots 0 and 1 taken
    ''' and slot 2 holding "NULL", it returns 2.
    ''' </summary>
    Private Shared Function FindNextAvailableConnection() As Integer
        Dim position As Integer = 0
        While position <= 32000
            If [Global].ConnectionThreadTable(position) = "NULL" Then Return position
            position += 1
        End While
        Return 50000
    End Function

    ''' <summary>
    ''' Linear scan for the first slot whose entry equals deviceID exactly, with no trimming.
    ''' Returns 50000 when no slot matches.
    ''' </summary>
    Private Function FindDeviceIDPosition(ByVal deviceID As String) As Integer
        Dim Pos As Integer = 0
        While Pos <= 32000
            If [Global].ConnectionThreadTable(Pos) = deviceID Then
                Return Pos
            End If
            Pos += 1
        End While
        Return 50000
    End Function

End Class 'END COM PROCESSOR
