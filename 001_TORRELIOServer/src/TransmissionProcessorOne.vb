Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading

Friend Class TransmissionProcessorOne
	Implements IDisposable

#Region " Private Variables "
	''' <summary>
	''' Shared stop flag. It is set by a failed connect, a failed door-model check, a "Z" queue
	''' item, and by CommandTCPIP on any exception or 15-second timeout. The main loop tests it
	''' before each pass and again right after each queued command, so a single failed exchange ends
	''' the connection thread.
	''' </summary>
	Private OKToTerminate As Boolean
	Private disposedValue As Boolean ' To detect redundant calls
	''' <summary>
	''' When this is non-empty after the Trim in TransmitThreadStart, CommandTCPIP switches to
	''' encrypted framing and derives its AES key from this text. An empty value keeps the plain
	''' protocol, in which each command ends with a carriage return.
	''' </summary>
	Private networkEncryptionPassword As String = ""
	''' <summary>
	''' Database gateway for every lookup, door-status update and log entry made by this instance.
	''' It is created with the object and kept for its lifetime.
	''' </summary>
	Private ReadOnly Remote As New DataAccess
	''' <summary>
	''' Index into the per-connection arrays in [Global]: the thread table, the state flags, both
	''' queues and the wake-up event. SubQueue relies on it, so TransmitThreadStart must set it
	''' before anything is queued through this instance.
	''' </summary>
	Private ConnectionNumber As Integer
	''' <summary>
	''' Owned by this instance: it is created and connected in TransmitThreadStart and closed at the
	''' end of that method, not in Dispose.
	''' </summary>
	Private TCPConnection As TcpClient
	''' <summary>
	''' Read side of the plain protocol. The encrypted path bypasses this stream and the writer and
	''' works on TCPConnection.Client directly.
	''' </summary>
	Private na As NetworkStream
	''' <summary>
	''' AutoFlush is off, so every plain-mode write in CommandTCPIP must be followed by an explicit
	''' Flush or the command stays buffered on this side.
	''' </summary>
	Private sw As StreamWriter
	''' <summary>
	''' Key for every database lookup made by this instance. TransmitThreadStart copies it from the
	''' global thread table.
	''' </summary>
	Private deviceID As String
	Private deviceIP As String
	Private devicePort As Integer
	''' <summary>
	''' Text of the form host:port, built once from deviceIP and devicePort. It is the default
	''' location and channel for log entries when a queued item supplies none.
	''' </summary>
	Private channelDescriptor As String
	''' <summary>
	''' Device type read from the database. ProcessLogEntry handles eight doors only for "150", and
	''' Sync uses four addresses only for "160". Any other value gets four doors in the first and
	''' eight addresses in the second. "0" is only the value held before the lookup.
	''' </summary>
	Private MelvezaDoorType As String = "0"
	''' <summary>
	''' Firmware reply to F000 with carriage returns removed. DriverDoorModelCheck searches it for
	''' model text.
	''' </summary>
	Private uncutVersion As String = ""
	''' <summary>
	''' Holds 0 when the F000 reply did not parse or parsed below 26, and otherwise the concatenated
	''' version number. Sync sends door names and card-holder names only when it is above 0, and the
	''' panic-mode commands and card lists need at least 30.
	''' </summary>
	Private ControllerFirmwareVersionLevel As Integer
	''' <summary>
	''' Set True only inside DetermineFirmwareVersionLevel. While it is False, TransmitThreadStart
	''' writes no connect, socket-error or disconnect log entries.
	''' </summary>
	Private ConnectionEstablished As Boolean
#End Region

	''' <summary>
	''' Thread entry point. WorkingConnNumber must convert to Int32 and name a slot whose
	''' ConnectionThreadTable entry already holds the device ID. Once the Try below is entered, its
	''' Finally releases the slot (state False, table entry "NULL", queues emptied) however the loop
	''' ends.
	''' </summary>
	Public Sub TransmitThreadStart(ByVal WorkingConnNumber As Object) 'Receives an integer from 0 to n where each number is a connection manager object for a hardware device 
		' The thread starts and initializes by calling the relevant functions to set up the class variables
		' It then loops until OKToTerminate is true (it is set to true if the connection cannot be made) 
		' or the connection is terminated for any reason (TORRELIO being shut off, etc...).  The monitoring is handled by the server manager thread which also handles restarting
		' this thread as necessary should things cease to work 
		ConnectionNumber = Convert.ToInt32(WorkingConnNumber)
		' The device ID, port, IP, password and type are all read before the Try below. An
		' exception here, such as a port value that does not convert to Int32, leaves the method
		' without running that Try's Finally, so the global slot is not reset.
		deviceID = [Global].ConnectionThreadTable(ConnectionNumber)
		devicePort = Convert.ToInt32(Remote.LookupPortByDeviceID(deviceID).ToString.Trim)
		deviceIP = Remote.LookupIPByDeviceID(deviceID)
		networkEncryptionPassword = Remote.LookupNetworkPasswordByDeviceID(deviceID).Trim()
		channelDescriptor = deviceIP & ":" & devicePort.ToString
		MelvezaDoorType = Remote.LookupDeviceTypeByDeviceID(deviceID)


		Try
			' ReceiveTimeout bounds each blocking na.Read on the plain path; when it expires, the
			' IOException reaches CommandTCPIP's Catch and sets OKToTerminate. The encrypted path
			' calls Receive only after Available reports data, so this timeout does not govern its
			' wait.
			TCPConnection = New TcpClient With {.ReceiveTimeout = [Global].ConnectionReadTimeout, .SendTimeout = [Global].ConnectionWriteTimeout}
			TCPConnection.Client.Blocking = True
			' NoDelay turns off Nagle batching, so each short command goes out at once instead of
			' waiting to be combined with later data.
			TCPConnection.NoDelay = True

			Dim ReturnSuccessful As Boolean

			' Connect to the device in order to test if we can in fact connect first
			Try
				' Connect failures are swallowed by the empty Catch below. ReturnSuccessful then
				' stays False, and the Else branch ends the thread instead of throwing.
				TCPConnection.Connect(deviceIP, devicePort)
				na = TCPConnection.GetStream()
				' The writer uses the StreamWriter default UTF-8 encoding. With AutoFlush off,
				' CommandTCPIP flushes after each command.
				sw = New StreamWriter(na) With {.AutoFlush = False}
				ReturnSuccessful = True
			Catch
			End Try

			If ReturnSuccessful Then 'Controller communication is successful
				' The slot is marked connected as soon as the socket opens, before the firmware
				' query. The Finally below sets it back to False whenever the thread leaves the
				' Try.
				[Global].ConnectionState(ConnectionNumber) = True
				' F000 is the first exchange and is always sent with Wait True. The carriage
				' return that the plain path leaves on replies is removed, so the version parser
				' and the model check see only text. After a 15-second timeout the reply is "" and
				' OKToTerminate is already set, so the loop below never runs.
				Dim VersionString As String = CommandTCPIP("F000", True).Replace(Convert.ToString(ControlChars.Cr), "")
				uncutVersion = VersionString
				' Besides returning the level, this call sets ConnectionEstablished when the
				' version is 26 or more. It must run before the success log a few lines down,
				' which depends on that flag.
				ControllerFirmwareVersionLevel = DetermineFirmwareVersionLevel(VersionString)

				' A failed model check stops the thread before any queued command runs, because Do
				' Until tests OKToTerminate before its first pass.
				If Not DriverDoorModelCheck() Then
					OKToTerminate = True
				End If

				If ConnectionEstablished Then
					Remote.Log("Connection established.", "SUCCESS", 999, "", "", "", "", "", "", "", channelDescriptor, "", channelDescriptor, "", "", "")
				End If
			Else
				' If we weren't able to establish a connection with this device previously, don't log this anymore.
				If ConnectionEstablished Then
					' ConnectionEstablished is set only by DetermineFirmwareVersionLevel. This
					' entry is therefore written only if this same instance reached firmware level
					' 26 or more on an earlier call.
					Remote.Log("Connection error. Connection process terminated.", "FAIL", 697, "", "", "", "", "", "", "", "", "", "", "", "", "")
				End If

				' Any subsequent reconnection attempts happen in ServerManager.vb now

				'End thread (no dispose because of TransmitThreadVB instance for specific Controller manages this)
				OKToTerminate = True
			End If

			' Strict priority: a low item runs only when the high queue is empty at the top of a
			' pass, and the status poll and wait run only when both are empty. Example: with 3
			' high and 200 low items queued, the 3 high items go first and then the low ones one
			' per pass. Any high item queued in the meantime jumps ahead on the next pass.
			Do Until OKToTerminate
				' Check each command queue and process the command
				If [Global].SubQueueHigh(ConnectionNumber).Count > 0 Then

					' Each item is the 11-slot array built by SubQueue. ProcessHardwareCommand
					' reads slots 2, 3, 5, 7, 8 and 9 from it.
					Dim Str() As String = CType([Global].SubQueueHigh(ConnectionNumber).Dequeue(), String())
					ProcessHardwareCommand(Str)
					' Checked right after the command, so a "Z" item or a failed exchange ends the
					' loop before the next item is dequeued.
					If OKToTerminate Then Exit Do
				ElseIf [Global].SubQueueLow(ConnectionNumber).Count > 0 Then

					Dim Str() As String = CType([Global].SubQueueLow(ConnectionNumber).Dequeue(), String())
					ProcessHardwareCommand(Str)
					If OKToTerminate Then Exit Do
				Else
					' Idle poll. ProcessLogEntry sends F500 and writes door states and event-log
					' entries. With empty queues the controller is polled about once per second,
					' or sooner whenever the event below is signalled.
					ProcessLogEntry()

					' Process event waits a 1 second for a subqueue event to be issued, if not it comes back and checks homeport again
					[Global].SubQueueEvent(ConnectionNumber).WaitOne(1000)
				End If
			Loop
		Catch se As SocketException
			' Each typed handler logs only when ConnectionEstablished is True. The bare Catch
			' after them swallows every other exception, and all of these paths then run the
			' Finally.
			If ConnectionEstablished Then
				Remote.Log("Socket exception.", "FAIL", 0, "", "", "", "", "", "", "", channelDescriptor, "", channelDescriptor, "", "", "")
			End If
		Catch ode As ObjectDisposedException
			If ConnectionEstablished Then
				Remote.Log("TCP/IP connection has been closed. Connection process terminated.", "FAIL", 697, "", "", "", "", "", "", "", "", "", "", "", "", "")
			End If
		Catch iop As InvalidOperationException
			If ConnectionEstablished Then
				Remote.Log("TCP/IP connection can not be made to remote host. Connection process terminated.", "FAIL", 697, "", "", "", "", "", "", "", "", "", "", "", "", "")
			End If
		Catch
		Finally
			' Runs on every exit from the Try. It reports "NA" as the round-trip time, logs a
			' disconnect if the link had been established, sets the table entry to "NULL" and the
			' state flag to False, and empties both queues so stale commands are not carried over
			' to the next connection in this slot.
			Remote.SetDeviceReturnTime(deviceID, "NA")
			If ConnectionEstablished Then Remote.Log("Disconnected.", "MESSAGE", 998, "", "", "", "", "", "", "", channelDescriptor, "", channelDescriptor, "", "", "")
			[Global].ConnectionThreadTable(ConnectionNumber) = "NULL"
			[Global].ConnectionState(ConnectionNumber) = False
			[Global].SubQueueHigh(ConnectionNumber).Clear()
			[Global].SubQueueLow(ConnectionNumber).Clear()
		End Try

		' Function exited meaning thread is ending as there was an error, clean up variables now
		Try
			' If Connect failed, na was never assigned and Close throws into the empty Catch.
			' Otherwise the stream is closed and the client disposed.
			na.Close()
			TCPConnection.Dispose()
		Catch
		End Try
	End Sub

	''' <summary>
	''' Compares the F000 firmware text with the configured type and returns False, which stops the
	''' thread, on a mismatch. For "150" the text passes if it contains "MelvezaOne Version" or
	''' "Access8 Version"; failing that, it must contain "Access8 8" when "Access8" appears, or
	''' "MelvezaOne 8" otherwise. For "160" either "... Version" text fails, and the text must
	''' contain "Access8 4" or "MelvezaOne 4". An empty reply fails both types without a log entry,
	''' and any other type returns True. Example: "160" with "MelvezaOne 4 ..." passes, but with
	''' "MelvezaOne Version ..." it fails and logs 699.
	''' </summary>
	Public Function DriverDoorModelCheck() As Boolean
		If MelvezaDoorType = "150" Then
			If uncutVersion.Trim = "" Then
				Return False
			Else
				' Neither "... Version" marker is present, so the model must come from the
				' "Access8 n" or "MelvezaOne n" text instead.
				If uncutVersion.Trim.IndexOf("MelvezaOne Version") = -1 AndAlso uncutVersion.Trim.IndexOf("Access8 Version") = -1 Then 'not both - then mismatch
					If uncutVersion.Trim.IndexOf("Access8") <> -1 Then    '4 door Model
						If uncutVersion.Trim.IndexOf("Access8 8") = -1 Then
							Remote.Log("Wrong device type. Attempting to connect a 4 door Access8 with a 8 door driver", "FAIL", 697, "", "", "", "", "", "", "", "", "", "", "", "", "")
							Return False
						End If
					Else
						' Reached when the text has no "Access8" at all. A reply that says neither
						' model name therefore also fails here, with code 698.
						If uncutVersion.Trim.IndexOf("MelvezaOne 8") = -1 Then
							Remote.Log("Wrong device type. Attempting to connect a 4 door MelvezaOne with a 8 door driver", "FAIL", 698, "", "", "", "", "", "", "", "", "", "", "", "", "")
							Return False
						End If
					End If
				End If
			End If
		End If

		' Unlike "150", the 4-door type treats either "... Version" marker as a mismatch and
		' checks those before the model number.
		If MelvezaDoorType = "160" Then
			If uncutVersion.Trim = "" Then
				Return False
			Else
				If uncutVersion.Trim.IndexOf("MelvezaOne Version") <> -1 Then  '8 door Model
					Remote.Log("Wrong device type. Attempting to connect a 8 door MelvezaOne with a 4 door driver", "FAIL", 699, "", "", "", "", "", "", "", "", "", "", "", "", "")
					Return False
				End If
				If uncutVersion.Trim.IndexOf("Access8 Version") <> -1 Then '8 door Model
					Remote.Log("Wrong device type. Attempting to connect a 8 door Access8 with a 4 door driver", "FAIL", 700, "", "", "", "", "", "", "", "", "", "", "", "", "")
					Return False
				End If

				' Same model-number test as for "150", but the required digit is 4. Each mismatch
				' logs its own code from 697 to 702.
				If uncutVersion.Trim.IndexOf("Access8") <> -1 Then    '4 door Model
					If uncutVersion.Trim.IndexOf("Access8 4") = -1 Then
						Remote.Log("Wrong device type. Attempting to connect a 8 door Access8 with a 4 door driver", "FAIL", 701, "", "", "", "", "", "", "", "", "", "", "", "", "")
						Return False
					End If
				Else
					If uncutVersion.Trim.IndexOf("MelvezaOne 4") = -1 Then
						Remote.Log("Wrong device type. Attempting to connect a 8 door MelvezaOne with a 4 door driver", "FAIL", 702, "", "", "", "", "", "", "", "", "", "", "", "", "")
						Return False
					End If
				End If
			End If
		End If
		Return True
	End Function

	''' <summary>
	''' Polls with F500 and maps the fixed-width head of the reply onto door records. Characters 0-3
	''' are door-status inputs for doors 1-4 and 4-7 for doors 5-8; characters 8-11 are DPS inputs
	''' for doors 1-4 and 12-15 for doors 5-8. From index 16 on is the event-log tail. Any exception
	''' ends this poll silently, including a reply under 16 characters or a door ID that does not
	''' convert; updates made before it stay written.
	''' </summary>
	Public Sub ProcessLogEntry()
		Try
			' Sent with Wait True. On the plain path the reply still ends with its carriage
			' return, which stays in the tail passed on below, where the per-field Trim removes
			' it.
			Dim LogEntryString As String = CommandTCPIP("F500", True)

			'assume 4 door Model
			Dim d1onID As Integer = Convert.ToInt32(Remote.RetrieveDoorID(deviceID, 0).Trim)
			Dim d2onID As Integer = Convert.ToInt32(Remote.RetrieveDoorID(deviceID, 1).Trim)
			Dim d3onID As Integer = Convert.ToInt32(Remote.RetrieveDoorID(deviceID, 2).Trim)
			Dim d4onID As Integer = Convert.ToInt32(Remote.RetrieveDoorID(deviceID, 3).Trim)

			' Only type "150" reads the second group. For any other type, characters 4-7 and 12-15
			' are ignored, but they are still skipped by the Substring(16) below.
			If MelvezaDoorType = "150" Then
				Dim d5onID As Integer = Convert.ToInt32(Remote.RetrieveDoorID(deviceID, 4).Trim)
				Dim d6onID As Integer = Convert.ToInt32(Remote.RetrieveDoorID(deviceID, 5).Trim)
				Dim d7onID As Integer = Convert.ToInt32(Remote.RetrieveDoorID(deviceID, 6).Trim)
				Dim d8onID As Integer = Convert.ToInt32(Remote.RetrieveDoorID(deviceID, 7).Trim)
				'DoorState - Door "5" inputs begin at the 5th character on. Door "8" inputs begin at the 8th character
				If LogEntryString.Substring(4, 1) = "0" Then
					Remote.UpdateDoorStatus(d5onID, "0")
				Else
					Remote.UpdateDoorStatus(d5onID, "1")
				End If
				If LogEntryString.Substring(5, 1) = "0" Then
					Remote.UpdateDoorStatus(d6onID, "0")
				Else
					Remote.UpdateDoorStatus(d6onID, "1")
				End If
				If LogEntryString.Substring(6, 1) = "0" Then
					Remote.UpdateDoorStatus(d7onID, "0")
				Else
					Remote.UpdateDoorStatus(d7onID, "1")
				End If
				If LogEntryString.Substring(7, 1) = "0" Then
					Remote.UpdateDoorStatus(d8onID, "0")
				Else
					Remote.UpdateDoorStatus(d8onID, "1")
				End If

				'DPSState - Door "5" input begin at the 13th character on. Door "8" input begin at the 16th character
				If LogEntryString.Substring(12, 1) = "1" Then
					Remote.UpdateDPSStatus(d5onID, "0")
				Else
					Remote.UpdateDPSStatus(d5onID, "1")
				End If
				If LogEntryString.Substring(13, 1) = "1" Then
					Remote.UpdateDPSStatus(d6onID, "0")
				Else
					Remote.UpdateDPSStatus(d6onID, "1")
				End If
				If LogEntryString.Substring(14, 1) = "1" Then
					Remote.UpdateDPSStatus(d7onID, "0")
				Else
					Remote.UpdateDPSStatus(d7onID, "1")
				End If
				If LogEntryString.Substring(15, 1) = "1" Then
					Remote.UpdateDPSStatus(d8onID, "0")
				Else
					Remote.UpdateDPSStatus(d8onID, "1")
				End If
			End If

			'DoorState - Door "1" inputs begin at the first character on. Door "4" inputs begin at the 4th character
			If LogEntryString.Substring(0, 1) = "0" Then
				Remote.UpdateDoorStatus(d1onID, "0")
			Else
				Remote.UpdateDoorStatus(d1onID, "1")
			End If
			If LogEntryString.Substring(1, 1) = "0" Then
				Remote.UpdateDoorStatus(d2onID, "0")
			Else
				Remote.UpdateDoorStatus(d2onID, "1")
			End If
			If LogEntryString.Substring(2, 1) = "0" Then
				Remote.UpdateDoorStatus(d3onID, "0")
			Else
				Remote.UpdateDoorStatus(d3onID, "1")
			End If
			If LogEntryString.Substring(3, 1) = "0" Then
				Remote.UpdateDoorStatus(d4onID, "0")
			Else
				Remote.UpdateDoorStatus(d4onID, "1")
			End If

			'DPSState - Door "1" input begin at the 9th character on. Door "4" input begin at the 12 character
			If LogEntryString.Substring(8, 1) = "1" Then
				Remote.UpdateDPSStatus(d1onID, "0")
			Else
				Remote.UpdateDPSStatus(d1onID, "1")
			End If
			If LogEntryString.Substring(9, 1) = "1" Then
				Remote.UpdateDPSStatus(d2onID, "0")
			Else
				Remote.UpdateDPSStatus(d2onID, "1")
			End If
			If LogEntryString.Substring(10, 1) = "1" Then
				Remote.UpdateDPSStatus(d3onID, "0")
			Else
				Remote.UpdateDPSStatus(d3onID, "1")
			End If
			If LogEntryString.Substring(11, 1) = "1" Then
				Remote.UpdateDPSStatus(d4onID, "0")
			Else
				Remote.UpdateDPSStatus(d4onID, "1")
			End If

			' Drops the 16-character head; what remains is the event-log text.
			LogEntryString = LogEntryString.Substring(16)

			' The double negative means the tail is parsed only when "END" (ordinal match) occurs
			' nowhere in it. A tail that contains the marker is skipped as a whole.
			If Not LogEntryString.IndexOf("END", StringComparison.Ordinal) <> -1 Then ProcessLogEntryStringFromHardware(LogEntryString)
		Catch
		End Try
	End Sub


	''' <summary>
	''' Carries out one queued item. Slot 5 selects the action; it is named Priority here, but
	''' SubQueue fills it from its DeviceCommandType argument. Slots 2, 3, 7, 8 and 9 supply the
	''' command, log type, message, location and verify text. Nothing runs once OKToTerminate is
	''' set. A code not listed below, including the empty code of Sync's first item, is dequeued
	''' with no effect.
	''' </summary>
	Public Sub ProcessHardwareCommand(ByVal SubQueueItem() As String)
		' Do work needed
		' Send all info about what to send and wait for to connection handler to execute
		Dim Response As String
		Dim Message As String = SubQueueItem(7)  'This text is logged when an error occurs with the command
		Dim VerifyString As String = SubQueueItem(9) 'The response from the hardware must equal this
		Dim Priority As String = SubQueueItem(5) 'The device command type
		Dim LogType As String = SubQueueItem(3) 'The type of log entry created
		Dim Location As String = SubQueueItem(8) 'What to put in the event table as the location 
		Dim DeviceCommand As String = SubQueueItem(2) 'What to send to the hardware

		If Not OKToTerminate Then
			Select Case Priority
				Case "Z" 'Stop processing device commands / terminate
					' This only sets the flag. The loop's check after ProcessHardwareCommand then
					' exits, and the Finally in TransmitThreadStart clears whatever is still
					' queued.
					OKToTerminate = True
					Exit Sub
				' A failure is logged, always with type "FAIL", when VerifyString is absent from
				' the reply. Every Sync item uses "OK", so a timed-out exchange with an empty
				' reply logs the item's message, and then the loop stops on OKToTerminate. An
				' empty VerifyString is found at index 0, so such an item never logs.
				Case "204" 'Write, verify that a text string is contained in the return value
					If String.IsNullOrEmpty(Location) Then Location = channelDescriptor
					Response = CommandTCPIP(DeviceCommand, True)
					If Not Response.IndexOf(VerifyString, StringComparison.Ordinal) <> -1 Then
						Remote.Log(Message, "FAIL", 0, "", "", "", "", "", "", "", "", "", Location, "", "", "")

					End If
				Case "207" 'Log an event
					If String.IsNullOrEmpty(Location) Then Location = channelDescriptor
					Remote.Log(Message, LogType, 0, "", "", "", "", "", "", "", "", "", Location, "", "", "")
				' CommandTCPIP returns "" right after sending, and nothing is read here.
				Case "200" 'Write without confirmation, normally used only for the OPEN command
					CommandTCPIP(DeviceCommand, False)
				Case "220" 'Write and wait for a response
					CommandTCPIP(DeviceCommand, True)
				' Logs whatever text the device returned, including an empty string after a
				' timeout, under LogType, which defaults to "POST".
				Case "201" 'Log the response from the hardware
					If String.IsNullOrEmpty(Location) Then Location = channelDescriptor
					Response = CommandTCPIP(DeviceCommand, True)
					If String.IsNullOrEmpty(LogType) Then LogType = "POST"
					Remote.Log(Response, LogType, 0, "", "", "", "", "", "", "", "", "", Location, "", "", "")
				' The inverse of 204: Message is logged under LogType only when VerifyString does
				' occur in the reply.
				Case "203" 'The verify string should exist in the return value
					If String.IsNullOrEmpty(Location) Then Location = channelDescriptor
					Response = CommandTCPIP(DeviceCommand, True)
					If Response.IndexOf(VerifyString, StringComparison.Ordinal) <> -1 Then
						Remote.Log(Message, LogType, 0, "", "", "", "", "", "", "", "", "", Location, "", "", "")
					End If
				' Reads the device clock with F870 and logs it in long date and time form.
				' DateTime.Parse uses the server's current culture, so a reply that culture cannot
				' read, or an empty reply, is logged as code 984 instead.
				Case "202"
					Dim RT As String = CommandTCPIP("F870", True).Replace(Convert.ToString(ControlChars.Cr), "").Trim
					Try
						Dim HPtime As DateTime = DateTime.Parse(RT)
						Remote.Log("Clock is set to " & HPtime.ToLongDateString & " " & HPtime.ToLongTimeString, "POST", 437, "", "", "", "", "", "", "", channelDescriptor, "", channelDescriptor, "", "", "")
					Catch
						Remote.Log("Bad response from hardware device.", "FAIL", 984, "", "", "", "", "", "", "", "", "", channelDescriptor, "", "", "")
					End Try
				' Both panic commands are dropped silently when the firmware level is under 30.
				' The success entry is written before the command is sent, so it appears even if
				' the exchange then fails.
				Case "251" 'Set Panic-Mode
					If ControllerFirmwareVersionLevel >= 30 Then
						Remote.Log("Panic-Mode Set", "SUCCESS", 951, "", "", "", "", "", "", "", deviceIP, "", deviceIP, "", "", "")
						CommandTCPIP("F271", True) 'set panic mode command
					End If
				Case "252" 'Reset Panic-Mode
					If ControllerFirmwareVersionLevel >= 30 Then
						Remote.Log("Panic-Mode Reset", "SUCCESS", 951, "", "", "", "", "", "", "", deviceIP, "", deviceIP, "", "", "")
						CommandTCPIP("F272", True) 'reset panic-mode command
					End If
				' Sync only enqueues. The items it builds run on later passes of this same loop,
				' behind any high-priority item.
				Case "223" 'Synchronize the data base to the hardware
					Sync()
			End Select
		End If
	End Sub

	''' <summary>
	''' Encrypts the text with AES using the Aes.Create defaults, CBC mode with PKCS7 padding, over
	''' the StreamWriter default UTF-8 encoding. Output length is the UTF-8 length rounded up to the
	''' next multiple of 16, plus a full block when it is already a multiple. Example: the 4-byte
	''' "F000" becomes 16 bytes, and a 16-byte command becomes 32.
	''' </summary>
	Public Shared Function EncryptStringToBytes_Aes(ByVal plainText As String, ByVal Key() As Byte, ByVal IV() As Byte) As Byte()
		Dim encrypted() As Byte
		' Create an Aes object with the specified key and IV.
		Using aesAlg As Aes = Aes.Create()
			' The Key must be 16, 24 or 32 bytes and the IV 16 bytes, or these setters throw.
			' CommandTCPIP calls this inside its Try, so such a failure stops the connection.
			aesAlg.Key = Key
			aesAlg.IV = IV
			' Create an encryptor to perform the stream transform.
			Dim encryptor As ICryptoTransform = aesAlg.CreateEncryptor(aesAlg.Key, aesAlg.IV)
			' Create the streams used for encryption.
			Using msEncrypt As New MemoryStream()
				Using csEncrypt As New CryptoStream(msEncrypt, encryptor, CryptoStreamMode.Write)
					Using swEncrypt As New StreamWriter(csEncrypt)
						'Write all data to the stream.
						swEncrypt.Write(plainText)
					End Using
					' ToArray is taken only after End Using on the writer has flushed and closed
					' the CryptoStream, which is what writes the final padded block. Reading
					' earlier would drop that block. ToArray still works on the closed
					' MemoryStream.
					encrypted = msEncrypt.ToArray()
				End Using
			End Using
		End Using
		' Return the encrypted bytes from the memory stream.
		Return encrypted
	End Function

	''' <summary>
	''' Builds the wire frame: five bytes of value 2, the 16-byte IV, the ciphertext, then five
	''' bytes of value 3 and five of value 4. A 16-byte ciphertext gives 5 + 16 + 16 + 10 = 47
	''' bytes. CommandTCPIP's receive loop scans for the same two markers, so their values and
	''' lengths must change together on both sides. If anything throws, the empty Catch returns
	''' EncryptionBlock as it stands at that point.
	''' </summary>
	Public Function MelvezaOneEncryptionBlockWrapper(ByVal IV() As Byte, ByVal EncryptedData() As Byte) As Byte()
		Dim EncryptionBlock() As Byte = Array.Empty(Of Byte)
		Try
			Dim StartFlagBytes() As Byte = {2, 2, 2, 2, 2}
			Dim EndFlagBytes() As Byte = {3, 3, 3, 3, 3, 4, 4, 4, 4, 4}
			ReDim EncryptionBlock(StartFlagBytes.Length + IV.Length + EncryptedData.Length + EndFlagBytes.Length - 1)
			System.Buffer.BlockCopy(StartFlagBytes, 0, EncryptionBlock, 0, StartFlagBytes.Length)
			System.Buffer.BlockCopy(IV, 0, EncryptionBlock, StartFlagBytes.Length, IV.Length)
			System.Buffer.BlockCopy(EncryptedData, 0, EncryptionBlock, StartFlagBytes.Length + IV.Length, EncryptedData.Length)
			System.Buffer.BlockCopy(EndFlagBytes, 0, EncryptionBlock, StartFlagBytes.Length + IV.Length + EncryptedData.Length, EndFlagBytes.Length)
		Catch
		End Try
		Return EncryptionBlock
	End Function

	''' <summary>
	''' Takes the first 16 bytes of a received frame body (start marker gone, end marker trimmed) as
	''' the IV. With fewer than 16 bytes BlockCopy throws, and the Catch returns the 16-byte array
	''' without ever filling it.
	''' </summary>
	Public Function ExtractIVSection(ByVal EncryptionBlock() As Byte) As Byte()
		Dim IV(15) As Byte
		Try
			System.Buffer.BlockCopy(EncryptionBlock, 0, IV, 0, 16)
		Catch
		End Try
		Return IV
	End Function

	''' <summary>
	''' Returns everything after the 16-byte IV. ReDim takes an upper bound, so Length - 17 gives
	''' Length - 16 elements: a 48-byte body yields 32 bytes. A body of exactly 16 bytes gives an
	''' empty array. A shorter one makes ReDim throw, which leaves the empty array from the
	''' declaration.
	''' </summary>
	Public Function ExtractDataSection(ByVal EncryptionBlock() As Byte) As Byte()
		Dim EncryptedDataSection() As Byte = Array.Empty(Of Byte)
		Try
			ReDim EncryptedDataSection(EncryptionBlock.Length - 17)
			System.Buffer.BlockCopy(EncryptionBlock, 16, EncryptedDataSection, 0, EncryptionBlock.Length - 16)
		Catch
		End Try
		Return EncryptedDataSection
	End Function

	''' <summary>
	''' Reverses EncryptStringToBytes_Aes using the same key and the IV carried in the frame, and
	''' reads the result with StreamReader (UTF-8 unless a byte-order mark says otherwise). A wrong
	''' key or IV, or damaged ciphertext, normally fails the padding check with a
	''' CryptographicException. That is caught here, and the method then returns Nothing, not "".
	''' Other exception types are not caught.
	''' </summary>
	Public Shared Function DecryptStringFromBytes_Aes(ByVal cipherText() As Byte, ByVal Key() As Byte, ByVal IV() As Byte) As String
		' Declare the string containing the decrypted text
		Dim plaintext As String = Nothing
		Try
			' Create an Aes object with the specified key and IV.
			Using aesAlg As Aes = Aes.Create()
				aesAlg.Key = Key
				aesAlg.IV = IV
				' Create an decrytor to perform the stream transform.
				Dim decryptor As ICryptoTransform = aesAlg.CreateDecryptor(aesAlg.Key, aesAlg.IV)
				' Create the streams used for decryption.
				Using msDecrypt As New MemoryStream(cipherText)
					Using csDecrypt As New CryptoStream(msDecrypt, decryptor, CryptoStreamMode.Read)
						Using srDecrypt As New StreamReader(csDecrypt)
							' Read the decrypted bytes from the decrypting stream and place them in a string.
							plaintext = srDecrypt.ReadToEnd()
						End Using
					End Using
				End Using
			End Using

		Catch ex As CryptographicException
		End Try

		Return plaintext
	End Function

	''' <summary>
	''' Sends one command and, when Wait is True, returns the reply; with Wait False it returns ""
	''' right after sending. The plain path writes the text plus a carriage return and reads byte by
	''' byte up to the first carriage return, which stays on the result. The encrypted path sends
	''' one framed AES block and waits for a framed reply. Both paths stop after 15 seconds, and a
	''' timeout or exception sets OKToTerminate. Every call records its elapsed milliseconds in its
	''' Finally.
	''' </summary>
	Public Function CommandTCPIP(ByVal CommandText As String, ByVal Wait As Boolean) As String
		Dim TimeCommand As Date = DateTime.Now

		' Two-element buffer of which only index 0 is used; every read takes exactly one byte.
		Dim ReceiveByte(1) As Byte
		' Number of bytes collected in SecureResponse since the last start marker, kept equal to
		' its Count. It is reset to 0 whenever a start marker is found.
		Dim counter As Integer = 0

		Dim ResponseString As New StringBuilder
		Dim SecureResponse As New List(Of Byte)

		' If we have a network password for the controller,
		' this essentially wraps the entire TORRELIO protocol (e.g., A101 command) in some other transport (another kind of syntax).
		If Not String.IsNullOrEmpty(networkEncryptionPassword) Then
			Try
				Dim EncryptionBlockDecrypted As Boolean = False

				Dim aesProvider As Aes = Aes.Create()

				' The password is right-padded with "0" characters to 32 and UTF-8 encoded, so an
				' ASCII password of up to 32 characters gives a 32-byte key (AES-256). A longer or
				' non-ASCII password gives another byte count. Aes accepts only 16, 24 or 32
				' bytes, so any other length throws into the Catch below and stops the connection.
				' The reply is decrypted with this same key.
				Dim Key() As Byte = Encoding.UTF8.GetBytes(networkEncryptionPassword.PadRight(32, "0"c))
				' Aes.Create generates a random IV. That IV encrypts this command and also travels
				' in the frame so the device can decrypt it; the reply brings its own IV, which
				' ExtractIVSection reads back.
				Dim EncryptionBlock() As Byte = MelvezaOneEncryptionBlockWrapper(aesProvider.IV, EncryptStringToBytes_Aes(CommandText, Key, aesProvider.IV))

				TCPConnection.Client.Send(EncryptionBlock)

				' Returning from inside the Try still runs the Finally, so fire-and-forget sends
				' also record a round-trip time.
				If Not Wait Then Return ""

				' Fifteen-second budget for receiving the whole reply frame.
				Dim SearchTimeout As Date = DateTime.Now.AddSeconds(15)

				' Byte-at-a-time framing scan. After each byte the buffer is searched for five
				' consecutive 2s, and a hit clears it, so only bytes after the latest start marker
				' are kept. It is then searched for the ten-byte end marker; because this runs
				' after every byte, the marker is found as soon as its last byte arrives, and is
				' therefore the final ten bytes when the loop exits. Example: a 63-byte frame
				' leaves 58 bytes after the start marker and 48 after the end marker is removed,
				' that is 16 IV plus 32 ciphertext.
				Do
					If TCPConnection.Client.Available > 0 Then
						TCPConnection.Client.Receive(ReceiveByte, 0, 1, SocketFlags.None)
						SecureResponse.Add(ReceiveByte(0))
						counter += 1
					End If

					' counter equals SecureResponse.Count here, so the scan tries every start
					' position where a full five-byte marker still fits, 0 to counter - 5.
					If counter >= 5 Then
						For rpt As Integer = 0 To counter - 5
							If SecureResponse(rpt) = 2 And SecureResponse(rpt + 1) = 2 And SecureResponse(rpt + 2) = 2 And SecureResponse(rpt + 3) = 2 And SecureResponse(rpt + 4) = 2 Then
								counter = 0
								SecureResponse.Clear()
								Exit For
							End If
						Next
					End If

					' Same idea for the ten-byte end marker: start positions 0 to counter - 10.
					If counter >= 10 Then
						For rpt As Integer = 0 To counter - 10
							If SecureResponse(rpt) = 3 And SecureResponse(rpt + 1) = 3 And SecureResponse(rpt + 2) = 3 And SecureResponse(rpt + 3) = 3 And SecureResponse(rpt + 4) = 3 And SecureResponse(rpt + 5) = 4 And SecureResponse(rpt + 6) = 4 And SecureResponse(rpt + 7) = 4 And SecureResponse(rpt + 8) = 4 And SecureResponse(rpt + 9) = 4 Then
								EncryptionBlockDecrypted = True
								Exit For
							End If
						Next
					End If

				Loop Until EncryptionBlockDecrypted Or DateTime.Now >= SearchTimeout
				' Timeout check after the loop: the reply is abandoned, the thread is told to
				' stop, and "" goes back to the caller.
				If DateTime.Now >= SearchTimeout Then
					OKToTerminate = True
					Return ""
				End If
				' Removes the end marker, leaving the 16-byte IV followed by the ciphertext.
				SecureResponse.RemoveRange(SecureResponse.Count - 10, 10)

				' When decryption fails this returns Nothing, not "". OKToTerminate is not set in
				' that case, because the decrypt method catches its own CryptographicException.
				Return DecryptStringFromBytes_Aes(ExtractDataSection(SecureResponse.ToArray), Key, ExtractIVSection(SecureResponse.ToArray))

			Catch
				' Any exception on the encrypted path, such as a bad key length or a socket error,
				' stops the thread. Execution then reaches the final Return, which yields ""
				' because ResponseString is never filled on this path.
				OKToTerminate = True
			Finally
				' Elapsed time is rounded with CInt and reported as text: 42.6 ms becomes "43
				' ms.". This runs on every exit, including the early Return when Wait is False.
				Remote.SetDeviceReturnTime(deviceID, CInt(DateTime.Now.Subtract(TimeCommand).TotalMilliseconds).ToString & " ms.")
			End Try
		Else    ' If no network encryption password, handle backwards compatibility and do the things "normally"....
			Try
				'command sent to the controller - normally ends in carriage return (0D, sNl, CR, Carriage Return, Chr(13), \r, vbCr)
				sw.Write(CommandText & ControlChars.Cr)
				' Needed because AutoFlush is off. Without it the command would stay in the
				' writer's buffer, and the read below would wait for a reply to a command never
				' sent.
				sw.Flush()

				'if write only then leave now
				If Not Wait Then Return ""

				' Keep with all the commands that are completed with Cr rather than look for STX/ETX
				Dim TimeoutTime As Date = DateTime.Now.AddSeconds(15)
				' Each byte is decoded as ASCII and appended. The loop ends on the first carriage
				' return or after 15 seconds, but time is checked only after a byte arrives. A
				' silent device is therefore bounded by the socket ReceiveTimeout, whose
				' IOException goes to the Catch below.
				Do
					na.Read(ReceiveByte, 0, 1)
					ResponseString.AppendFormat("{0}", Encoding.ASCII.GetString(ReceiveByte, 0, 1))
				Loop Until Not ResponseString(ResponseString.Length - 1) <> ControlChars.Cr Or DateTime.Now >= TimeoutTime

				' Reaching the time limit counts as failure even if some bytes arrived; they are
				' discarded and "" is returned.
				If DateTime.Now >= TimeoutTime Then
					OKToTerminate = True
					Return ""
				End If
			Catch
				' After an exception, execution continues to the final Return. The caller gets
				' whatever partial text had been read, with OKToTerminate already set.
				OKToTerminate = True
			Finally
				Remote.SetDeviceReturnTime(deviceID, CInt(DateTime.Now.Subtract(TimeCommand).TotalMilliseconds).ToString & " ms.")
			End Try
		End If
		' Plain replies keep their trailing carriage return. TransmitThreadStart and case 202
		' strip it; other callers search or log the text with it attached.
		Return ResponseString.ToString
	End Function


	''' <summary>
	''' Parses the event-log tail of an F500 reply. Only records with exactly four fields are used
	''' (card ID, door index, timestamp, event code); others, such as the empty piece after a
	''' trailing separator, are skipped. Each record is enriched by lookups, logged with the
	''' controller's own timestamp and an event code from 400 to 429, and checked for email alerts.
	''' A bad timestamp or non-numeric door index skips just that record; any other exception ends
	''' the whole batch through the outer Catch.
	''' </summary>
	Public Sub ProcessLogEntryStringFromHardware(ByVal Response As String)
		'This sub will take the record from the MelveZa One and log all access through a door
		Dim CardholderName As String = ""
		Dim folderID As String = ""
		Dim CardholderID As String = ""
		' When no door ID resolves to a name, the controller's IP stands in as the door name.
		Dim DoorName As String = deviceIP
		Dim dbt As DateTime

		Try
			' ChrW(125) is '}', which separates records, and ChrW(124) below is '|', which
			' separates fields.
			For Each RecordEntry As String In Response.Split(ChrW(125))
				Try
					Dim DataElements As String() = RecordEntry.Split(New Char() {ChrW(124)})
					If DataElements.Length = 4 Then
						Dim cid As String = DataElements(0).Trim
						Dim doorid As String = DataElements(1).Trim
						Dim dbts As String = DataElements(2).Trim
						Dim logEvent As String = DataElements(3).Trim

						If Not String.IsNullOrEmpty(cid) Then CardholderName = Remote.LookupCardholderNameByCardID(cid)
						If Not String.IsNullOrEmpty(doorid) Then folderID = Remote.RetrieveDoorID(deviceID, Convert.ToInt32(doorid))
						If Not String.IsNullOrEmpty(cid) Then CardholderID = Remote.LookupCardholderIDByCardID(cid)
						If Not String.IsNullOrEmpty(folderID) Then DoorName = Remote.LookupDoorNameByDoorID(folderID)

						' The timestamp field is MMDDYYYY followed by hhmmss. It is rebuilt as
						' "MM/DD/YYYY hh:mm:ss" and parsed with the invariant culture, whose
						' month-first order matches. Fewer than 14 characters throws
						' ArgumentOutOfRangeException, and an impossible date throws
						' FormatException; both skip the record.
						Dim sD As String = dbts.Substring(0, 8)
						Dim sT As String = dbts.Substring(8, 6)
						dbt = DateTime.Parse((sD.Substring(0, 2) & "/" & sD.Substring(2, 2) & "/" & sD.Substring(4, 4)) & " " & (sT.Substring(0, 2) & ":" & sT.Substring(2, 2) & ":" & sT.Substring(4, 2)), CultureInfo.InvariantCulture)

						' Event 0 is logged only when the door index is present, while codes 1-29
						' are logged regardless. Codes 0-2 and 27-29 carry the cardholder fields
						' and the others pass empty strings; 19-26 also leave out the door ID. A
						' code outside 0-29 writes no log entry, but the email checks below still
						' run.
						If (logEvent = "0") And Not String.IsNullOrEmpty(doorid) Then Remote.Log(dbt, "Access granted, ID: " & cid, "Success", 400, channelDescriptor, devicePort.ToString, "", "", "0", cid, CardholderName, DoorName, "", "", CardholderID, folderID, "")
						If logEvent = "1" Then Remote.Log(dbt, "Access denied, invalid ID: " & cid, "Fail", 401, channelDescriptor, devicePort.ToString, "", "", "0", cid, CardholderName, DoorName, "", "", CardholderID, folderID, "")
						If logEvent = "2" Then Remote.Log(dbt, "Access denied by schedule, ID: " & cid, "Fail", 402, channelDescriptor, devicePort.ToString, "", "", "0", cid, CardholderName, DoorName, "", "", CardholderID, folderID, "")
						If logEvent = "3" Then Remote.Log(dbt, "Access denied, ID expired: " & cid, "Message", 403, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", folderID, "")
						If logEvent = "4" Then Remote.Log(dbt, "Request to exit.", "Message", 404, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", folderID, "")
						If logEvent = "5" Then Remote.Log(dbt, "Door unlocked by schedule.", "Message", 405, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", folderID, "")
						If logEvent = "6" Then Remote.Log(dbt, "Door locked by schedule.", "Message", 406, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", folderID, "")
						If logEvent = "7" Then Remote.Log(dbt, "Door set to normal operation.", "Success", 407, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", folderID, "")
						If logEvent = "8" Then Remote.Log(dbt, "Door set to lock-down mode.", "Success", 408, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", folderID, "")
						If logEvent = "9" Then Remote.Log(dbt, "Door set to passage mode.", "Success", 409, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", folderID, "")
						If logEvent = "10" Then Remote.Log(dbt, "Touchscreen locked.", "Message", 410, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", folderID, "")
						If logEvent = "11" Then Remote.Log(dbt, "Touchscreen unlocked.", "Message", 411, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", folderID, "")
						If logEvent = "12" Then Remote.Log(dbt, "MelvezaOne started.", "Message", 412, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", folderID, "")
						If logEvent = "13" Then Remote.Log(dbt, "Open enrollment mode enabled.", "Message", 413, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", folderID, "")
						If logEvent = "14" Then Remote.Log(dbt, "Open enrollment mode completed.", "Message", 414, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", folderID, "")
						If logEvent = "15" Then Remote.Log(dbt, "ID removal mode enabled.", "Message", 415, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", folderID, "")
						If logEvent = "16" Then Remote.Log(dbt, "ID removal mode completed.", "Message", 416, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", folderID, "")
						If logEvent = "17" Then Remote.Log(dbt, "ID added by open enrollment, ID:" & cid, "Message", 417, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", folderID, "")
						If logEvent = "18" Then Remote.Log(dbt, "ID removed by removal mode, ID:" & cid, "Message", 418, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", folderID, "")
						If logEvent = "19" Then Remote.Log(dbt, "ID added touch screen, ID:" & cid, "Message", 419, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", "", "")
						If logEvent = "20" Then Remote.Log(dbt, "ID removed touch screen, ID:" & cid, "Message", 420, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", "", "")
						If logEvent = "21" Then Remote.Log(dbt, "ID added touch screen bulk, ID:" & cid, "Message", 421, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", "", "")
						If logEvent = "22" Then Remote.Log(dbt, "ID removed touch screen bulk, ID:" & cid, "Message", 422, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", "", "")
						If logEvent = "23" Then Remote.Log(dbt, "Hardware factory reset.", "Message", 423, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", "", "")
						If logEvent = "24" Then Remote.Log(dbt, "Automatic system backup to USB.", "Message", 424, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", "", "")
						If logEvent = "25" Then Remote.Log(dbt, "Automatic system backup to USB failure.", "Fail", 425, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", "", "")
						If logEvent = "26" Then Remote.Log(dbt, "Access granted by valid AID: " & cid, "Success", 426, channelDescriptor, devicePort.ToString, "", "", "0", "", "", DoorName, "", "", "", "", "")
						If logEvent = "27" Then Remote.Log(dbt, "Access granted, but door in lock-down mode, ID: " & cid, "Fail", 427, channelDescriptor, devicePort.ToString, "", "", "0", cid, CardholderName, DoorName, "", "", CardholderID, folderID, "")
						If logEvent = "28" Then Remote.Log(dbt, "OSDP reader failed to communicate", "Fail", 428, channelDescriptor, devicePort.ToString, "", "", "0", cid, CardholderName, DoorName, "", "", CardholderID, folderID, "")
						If logEvent = "29" Then Remote.Log(dbt, "OSDP reader re-established communcation", "Success", 429, channelDescriptor, devicePort.ToString, "", "", "0", cid, CardholderName, DoorName, "", "", CardholderID, folderID, "")

						'check for email alerts
						EmailAlertCheckByCardID(cid.Trim, Remote.LookupDoorNameByDoorID(folderID).Trim)
						' Both alert checks run for every four-field record, whatever its event
						' code. Each call looks up the door name again from folderID, and each may
						' start one email thread per matching alert row.
						EmailAlertCheckByCardholderID(CardholderID, cid.Trim, Remote.LookupDoorNameByDoorID(folderID).Trim)
					End If
				Catch ex As ArgumentOutOfRangeException
				Catch ex As FormatException
				End Try
			Next
		Catch
		End Try
	End Sub

	''' <summary>
	''' Packs one command into an 11-element array (indexes 0-10), filling only slots 2, 3, 5, 7, 8
	''' and 9, the layout ProcessHardwareCommand reads back; the other slots stay Nothing. Priority
	''' must be exactly "HIGH" to reach the high queue; any other value, including "low" or "", goes
	''' to the low queue. SubQueueEvent is not signalled here, so the loop picks the item up on its
	''' next pass.
	''' </summary>
	Public Sub SubQueue(ByVal DeviceCommand As String, ByVal LogType As String, ByVal Priority As String, ByVal DeviceCommandType As String, ByVal Message As String, ByVal Location As String, ByVal VerifyString As String)
		Dim Str(10) As String

		Str(9) = VerifyString
		Str(3) = LogType
		Str(5) = DeviceCommandType
		Str(7) = Message
		Str(8) = Location
		Str(2) = DeviceCommand

		If Priority = "HIGH" Then
			[Global].SubQueueHigh(ConnectionNumber).Enqueue(Str)
		Else
			[Global].SubQueueLow(ConnectionNumber).Enqueue(Str)
		End If
	End Sub

	''' <summary>
	''' Takes the fifth space-separated token of the F000 reply, splits it on '.', removes leading
	''' '0' characters from the first part and appends the second part as digits. Examples: "03.10"
	''' gives "3"+"10" = 310, "2.6" gives 26, and "2.5" gives 25, which returns 0. Values of 26 or
	''' more set ConnectionEstablished and are returned. Anything lower returns 0, as does a missing
	''' token or part, a non-numeric part, or a value too big for Int16 (over 32767).
	''' </summary>
	Public Function DetermineFirmwareVersionLevel(ByVal VersionString As String) As Integer
		Try
			Dim VersionSubparts() As String = VersionString.Split(New Char() {ChrW(32)})(4).Split(New Char() {ChrW(46)})
			Dim VersionNumber As Integer = Convert.ToInt16(VersionSubparts(0).TrimStart(New Char() {ChrW(48)}) & VersionSubparts(1))
			' A version of 36.30 turns out to be: 3630 
			If VersionNumber >= 26 Then
				ConnectionEstablished = True
				Return VersionNumber
			End If
		Catch
			Return 0
		End Try
		Return 0
	End Function

	''' <summary>
	''' Turns the database into low-priority 204 items for this controller, each verified against
	''' "OK". Queue order: an empty no-op item, a start message and F905; F405/F455 schedule entries
	''' per address; unlock schedules; F615 and F605 holidays; F210 relay delays; F565 card batches
	''' per address; F36 door names (level above 0); F270/F273 panic lists (level 30 or more); then
	''' F200 and a completion message. There is no Try here, so a database or conversion error
	''' reaches TransmitThreadStart's catch-all and ends the thread, and its Finally clears the
	''' partly filled queues.
	''' </summary>
	Public Sub Sync()

		' Sync is called when a command is sent to load things like schedules, holidays, and cards to the hardware

		Dim Controllers As Integer = 7
		' Controllers is the last address, not a count: 7 covers addresses 0-7 and 3 covers 0-3.
		If MelvezaDoorType = "160" Then Controllers = 3

		' Upper bound of scheduleid. Slots 1-300 map Schedules rows 0-299; a 301st row overflows
		' the array and, with no Try in this method, ends the thread.
		Const ScheduleArrayMax As Integer = 300
		Dim scheduleid(ScheduleArrayMax) As String
		Dim z, i As Integer 'index variables

		Dim DoorID As String = ""

		Dim permittedSchedule As Boolean

		' Empty command type: ProcessHardwareCommand matches no Case for it, so this item is
		' dequeued without effect.
		SubQueue("", "", "LOW", "", "", "", "")

		'***************************************** Create the Schedules ***********************************************
		SubQueue("", "MESSAGE", "LOW", "207", "Database transmission started.", "", "")
		' By their failure texts, F905 clears the inactive bank and F200, queued last, swaps
		' banks. Queue order places every table command between the two.
		SubQueue("F905", "FAIL", "LOW", "204", "Failure: Unable to clear inactive bank.", "", "OK") 'command, log,

		'get the door id of door 0
		Dim DBText1 As String = "SELECT * FROM Doors WHERE MediaType='CARD' AND DeviceID = '" & deviceID.Replace("'", "''") & "'"
		' Quotes in the device ID are doubled before it is spliced into the SQL. DoorsTable is
		' kept until after the card section, which uses it to map each address to its DoorID.
		Dim Remote1 As DataSet = Remote.RetrieveCustomDataset(DBText1, "Doors")
		Dim DoorsTable As DataTable = Remote1.Tables("Doors")
		For i = 0 To DoorsTable.Rows.Count - 1
			Dim currentDoorNumber As String = Convert.ToString(DoorsTable.Rows(i)("DoorNumber")).Trim
			If (Convert.ToString(DoorsTable.Rows(i)("DeviceID")).Trim = deviceID) And (currentDoorNumber = "0") Then
				DoorID = Convert.ToString(DoorsTable.Rows(i)("DoorID")).TrimEnd()
				Exit For
			End If
		Next

		' Schedules are read once and reused for every address and by the unlock section below.
		' The row order returned here fixes the hardware schedule numbers.
		Dim scd As DataSet = Remote.RetrieveCustomDataset("SELECT * FROM Schedules", "Schedules")
		Dim ScheduleTable As DataTable = scd.Tables("Schedules")
		ScheduleTable.Locale = System.Globalization.CultureInfo.InvariantCulture

		'loop for door
		For Address As Integer = 0 To Controllers
			' Hardware schedule numbers restart at 1 for each address, so a given Schedules row
			' gets the same numbers on every door.
			Dim HPaddress As String = Address.ToString
			Dim HPschedulenumber As Integer = 1  'hardware schedule 

			' create the schedules n1, n2, n3, n4
			Dim TimeCommand As String
			Dim HPscheduleText As String
			Dim StartTime As String
			Dim EndTime As String

			' Each Schedules row i owns hardware numbers 8i+1 to 8i+8, one per interval 1-8,
			' whether or not each interval is used: row 0 uses 001-008 and row 2 uses 017-024.
			' scheduleid(i+1) records the row's ID so the card section can turn a ScheduleID back
			' into 8i+1.
			For i = 0 To scd.Tables("Schedules").Rows.Count - 1

				scheduleid(i + 1) = Convert.ToString(ScheduleTable.Rows(i)("ScheduleID"))
				HPscheduleText = HPschedulenumber.ToString.PadLeft(3, "0"c)

				StartTime = Convert.ToString(ScheduleTable.Rows(i)("Interval1Start")).TrimEnd()
				EndTime = Convert.ToString(ScheduleTable.Rows(i)("Interval1End")).TrimEnd()

				' F405 layout: "F405", address digit, 3-digit schedule number, day digit (0 Sun to
				' 6 Sat, 7 Hol, matching the column tested), then start and end text. Example:
				' address 2, first interval, Monday, start "0800", end "1700" gives
				' "F4052001108001700". Day flags compare as the text "True", so a Boolean True or
				' the string "True" enables the day.
				TimeCommand = "F405" & HPaddress & HPscheduleText & "0" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Sun1")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "1" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Mon1")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "2" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Tue1")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "3" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Wed1")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "4" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Thu1")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "5" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Fri1")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "6" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Sat1")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "7" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Hol1")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If


				'create the link sequence
				HPschedulenumber += 1  'hardware schedule number
				HPscheduleText = HPschedulenumber.ToString.PadLeft(3, "0"c)


				StartTime = Convert.ToString(ScheduleTable.Rows(i)("Interval2Start")).TrimEnd()
				EndTime = Convert.ToString(ScheduleTable.Rows(i)("Interval2End")).TrimEnd()

				TimeCommand = "F405" & HPaddress & HPscheduleText & "0" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Sun2")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "1" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Mon2")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "2" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Tue2")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "3" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Wed2")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "4" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Thu2")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "5" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Fri2")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "6" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Sat2")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "7" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Hol2")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If

				' Create the link only if the second schedule is used
				If (Convert.ToString(ScheduleTable.Rows(i)("Mon2")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Tue2")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Wed2")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Thu2")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Fri2")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Sat2")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Sun2")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Hol2")) = "True") Then

					' F455 joins the previous number to this one only when this interval has at
					' least one day set. Example: row 0 on address 2 sends "F4552001002". With
					' interval 2 empty and interval 3 used, only the 002-to-003 link is sent.
					TimeCommand = "F455" & HPaddress & (HPschedulenumber - 1).ToString.PadLeft(3, "0"c) & (HPschedulenumber).ToString.PadLeft(3, "0"c)
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to link schedule on controller.", "", "OK")
				End If


				'create the link sequence
				HPschedulenumber += 1  'hardware schedule number
				HPscheduleText = HPschedulenumber.ToString.PadLeft(3, "0"c)


				StartTime = Convert.ToString(ScheduleTable.Rows(i)("Interval3Start")).TrimEnd()
				EndTime = Convert.ToString(ScheduleTable.Rows(i)("Interval3End")).TrimEnd()

				TimeCommand = "F405" & HPaddress & HPscheduleText & "0" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Sun3")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "1" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Mon3")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "2" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Tue3")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "3" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Wed3")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "4" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Thu3")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "5" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Fri3")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "6" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Sat3")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "7" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Hol3")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If

				' Create the link only if the third schedule is used
				If (Convert.ToString(ScheduleTable.Rows(i)("Mon3")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Tue3")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Wed3")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Thu3")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Fri3")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Sat3")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Sun3")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Hol3")) = "True") Then
					TimeCommand = "F455" & HPaddress & (HPschedulenumber - 1).ToString.PadLeft(3, "0"c) & (HPschedulenumber).ToString.PadLeft(3, "0"c)
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to link schedule on controller.", "", "OK")
				End If

				'create the link sequence
				HPschedulenumber += 1  'hardware schedule number
				HPscheduleText = HPschedulenumber.ToString.PadLeft(3, "0"c)

				StartTime = Convert.ToString(ScheduleTable.Rows(i)("Interval4Start")).TrimEnd()
				EndTime = Convert.ToString(ScheduleTable.Rows(i)("Interval4End")).TrimEnd()

				TimeCommand = "F405" & HPaddress & HPscheduleText & "0" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Sun4")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "1" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Mon4")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "2" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Tue4")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "3" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Wed4")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "4" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Thu4")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "5" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Fri4")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "6" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Sat4")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "7" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Hol4")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If

				' Create the link only if the fourth schedule is used
				If (Convert.ToString(ScheduleTable.Rows(i)("Mon4")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Tue4")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Wed4")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Thu4")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Fri4")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Sat4")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Sun4")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Hol4")) = "True") Then
					TimeCommand = "F455" & HPaddress & (HPschedulenumber - 1).ToString.PadLeft(3, "0"c) & (HPschedulenumber).ToString.PadLeft(3, "0"c)
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to link schedule on controller.", "", "OK")
				End If

				'create the link sequence
				HPschedulenumber += 1  'hardware schedule number
				HPscheduleText = HPschedulenumber.ToString.PadLeft(3, "0"c)

				StartTime = Convert.ToString(ScheduleTable.Rows(i)("Interval5Start")).TrimEnd()
				EndTime = Convert.ToString(ScheduleTable.Rows(i)("Interval5End")).TrimEnd()

				TimeCommand = "F405" & HPaddress & HPscheduleText & "0" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Sun5")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "1" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Mon5")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "2" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Tue5")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "3" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Wed5")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "4" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Thu5")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "5" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Fri5")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "6" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Sat5")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "7" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Hol5")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If

				' Create the link only if the fifth schedule is used
				If (Convert.ToString(ScheduleTable.Rows(i)("Mon5")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Tue5")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Wed5")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Thu5")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Fri5")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Sat5")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Sun5")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Hol5")) = "True") Then
					TimeCommand = "F455" & HPaddress & (HPschedulenumber - 1).ToString.PadLeft(3, "0"c) & HPschedulenumber.ToString.PadLeft(3, "0"c)
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to link schedule on controller.", "", "OK")
				End If

				'create the link sequence
				HPschedulenumber += 1  'hardware schedule number
				HPscheduleText = HPschedulenumber.ToString.PadLeft(3, "0"c)

				StartTime = Convert.ToString(ScheduleTable.Rows(i)("Interval6Start")).TrimEnd()
				EndTime = Convert.ToString(ScheduleTable.Rows(i)("Interval6End")).TrimEnd()

				TimeCommand = "F405" & HPaddress & HPscheduleText & "0" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Sun6")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "1" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Mon6")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "2" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Tue6")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "3" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Wed6")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "4" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Thu6")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "5" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Fri6")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "6" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Sat6")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "7" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Hol6")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If

				' Create the link only if the sixth schedule is used
				If (Convert.ToString(ScheduleTable.Rows(i)("Mon6")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Tue6")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Wed6")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Thu6")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Fri6")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Sat6")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Sun6")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Hol6")) = "True") Then
					TimeCommand = "F455" & HPaddress & (HPschedulenumber - 1).ToString.PadLeft(3, "0"c) & (HPschedulenumber).ToString.PadLeft(3, "0"c)
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to link schedule on controller.", "", "OK")
				End If

				'create the link sequence
				HPschedulenumber += 1  'hardware schedule number
				HPscheduleText = HPschedulenumber.ToString.PadLeft(3, "0"c)

				StartTime = Convert.ToString(ScheduleTable.Rows(i)("Interval7Start")).TrimEnd()
				EndTime = Convert.ToString(ScheduleTable.Rows(i)("Interval7End")).TrimEnd()

				TimeCommand = "F405" & HPaddress & HPscheduleText & "0" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Sun7")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "1" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Mon7")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "2" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Tue7")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "3" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Wed7")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "4" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Thu7")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "5" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Fri7")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "6" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Sat7")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "7" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Hol7")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If

				' Create the link only if the seventh schedule is used
				If (Convert.ToString(ScheduleTable.Rows(i)("Mon7")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Tue7")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Wed7")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Thu7")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Fri7")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Sat7")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Sun7")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Hol7")) = "True") Then
					TimeCommand = "F455" & HPaddress & (HPschedulenumber - 1).ToString.PadLeft(3, "0"c) & HPschedulenumber.ToString.PadLeft(3, "0"c)
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to link schedule on controller.", "", "OK")
				End If


				'create the link sequence
				HPschedulenumber += 1  'hardware schedule number
				HPscheduleText = HPschedulenumber.ToString.PadLeft(3, "0"c)

				StartTime = Convert.ToString(ScheduleTable.Rows(i)("Interval8Start")).TrimEnd()
				EndTime = Convert.ToString(ScheduleTable.Rows(i)("Interval8End")).TrimEnd()

				TimeCommand = "F405" & HPaddress & HPscheduleText & "0" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Sun8")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "1" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Mon8")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "2" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Tue8")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "3" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Wed8")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "4" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Thu8")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "5" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Fri8")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "6" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Sat8")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If
				TimeCommand = "F405" & HPaddress & HPscheduleText & "7" & StartTime & EndTime
				If Convert.ToString(ScheduleTable.Rows(i)("Hol8")) = "True" Then
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to add schedule on controller.", "", "OK")
				End If

				' Create the link only if the eighth schedule is used
				If (Convert.ToString(ScheduleTable.Rows(i)("Mon8")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Tue8")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Wed8")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Thu8")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Fri8")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Sat8")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Sun8")) = "True" Or
				Convert.ToString(ScheduleTable.Rows(i)("Hol8")) = "True") Then
					TimeCommand = "F455" & HPaddress & (HPschedulenumber - 1).ToString.PadLeft(3, "0"c) & HPschedulenumber.ToString.PadLeft(3, "0"c)
					SubQueue(TimeCommand, "FAIL", "LOW", "204", "Failure: Failure to link schedule on controller.", "", "OK")
				End If

				' Steps past interval 8, so the next row starts at 8(i+1)+1.
				HPschedulenumber += 1    ' setup for next schedule
			Next i

		Next Address

		''***************************************** ACTION SPECIAL ********************************************************

		'Special function to allow the transfer of tables to allow specific schedule to be assigned for unlock
		Dim usLocked As Boolean = False
		Dim usScheduleIdx As Integer = 0

		Dim unlockschedule As DataSet
		' For each address, only the first UnlockSchedules row whose door belongs to this device
		' and whose DoorIndex equals the address is used.
		unlockschedule = Remote.RetrieveCustomDataset("SELECT * FROM UnlockSchedules", "UnlockSchedules")

		For Address As Integer = 0 To Controllers
			Dim HPaddress As String = Address.ToString
			' Unlock intervals count down from 999: 999 for interval 1, 998 for interval 2, down
			' to 992 for interval 8.
			Dim HPschedulenumber As Integer = 999


			Dim RecordIndex As Integer
			usLocked = False


			' create the schedules n1, n2, n3, n4
			Dim mtStr As String
			Dim HPscheduleText As String
			Dim StartTime As String
			Dim EndTime As String

			If unlockschedule.Tables("UnlockSchedules").Rows.Count > 0 Then

				For i = 0 To unlockschedule.Tables("UnlockSchedules").Rows.Count - 1
					Dim UnlockDoorID As String = Convert.ToString(unlockschedule.Tables("UnlockSchedules").Rows(i)("DoorID")).TrimEnd
					' DoorIndex must convert to Int32. LookupDeviceIDByDoorID is called for each
					' row on each address pass until a row matches.
					Dim DoorIndex As Integer = Convert.ToInt32(Convert.ToString(unlockschedule.Tables("UnlockSchedules").Rows(i)("DoorIndex")).TrimEnd)
					If (Remote.LookupDeviceIDByDoorID(UnlockDoorID) = deviceID) And DoorIndex = Address Then
						RecordIndex = i
						usLocked = True
						Exit For
					End If
				Next
			End If

			' "Never" means no unlock schedule: usLocked is cleared, so neither block below runs
			' for this address.
			If usLocked AndAlso (Convert.ToString(unlockschedule.Tables("UnlockSchedules").Rows(RecordIndex)("ScheduleID")).TrimEnd = "Never") Then usLocked = False

			' "Always" sends eight entries for number 999, one per day digit 0-7, each from 0000
			' to 2359, e.g. "F4053999000002359" for address 3, Sunday. F470 with the address and
			' 999 follows them.
			If usLocked AndAlso (Convert.ToString(unlockschedule.Tables("UnlockSchedules").Rows(RecordIndex)("ScheduleID")).TrimEnd = "Always") Then
				'add special unlocked schedule
				mtStr = "F405" & Address.ToString & "999000002359"
				SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				mtStr = "F405" & Address.ToString & "999100002359"
				SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				mtStr = "F405" & Address.ToString & "999200002359"
				SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				mtStr = "F405" & Address.ToString & "999300002359"
				SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				mtStr = "F405" & Address.ToString & "999400002359"
				SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				mtStr = "F405" & Address.ToString & "999500002359"
				SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				mtStr = "F405" & Address.ToString & "999600002359"
				SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				mtStr = "F405" & Address.ToString & "999700002359"
				SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				mtStr = "F470" & Address.ToString & "999"
				SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
			End If


			If usLocked AndAlso unlockschedule.Tables("UnlockSchedules").Rows(RecordIndex)("ScheduleID").ToString.TrimEnd <> "Never" AndAlso
				unlockschedule.Tables("UnlockSchedules").Rows(RecordIndex)("ScheduleID").ToString.TrimEnd <> "Always" Then
				'add special unlocked schedule
				Dim SearchScheduleID As String = unlockschedule.Tables("UnlockSchedules").Rows(RecordIndex)("ScheduleID").ToString.TrimEnd
				HPschedulenumber = 999 'start with two reserved
				ScheduleTable = scd.Tables("Schedules")
				Dim ScheduleLength As Integer = scd.Tables("Schedules").Rows.Count
				' Linear search for the unlock ScheduleID among the Schedules rows; on a match
				' Exit For leaves i at that row. With no match the For finishes with i equal to
				' ScheduleLength, and the next line then skips to the next Address.
				For i = 0 To ScheduleLength - 1
					If scd.Tables("Schedules").Rows(i)("ScheduleID").ToString.TrimEnd = SearchScheduleID Then
						usScheduleIdx = i
						Exit For
					End If
				Next
				If i = ScheduleLength Then Continue For

				HPscheduleText = HPschedulenumber.ToString.PadLeft(3, "0"c)

				' Interval 1 goes to number 999, using the same F405 layout as the normal
				' schedules.
				StartTime = ScheduleTable.Rows(usScheduleIdx)("Interval1Start").ToString.TrimEnd()
				EndTime = ScheduleTable.Rows(usScheduleIdx)("Interval1End").ToString.TrimEnd()

				mtStr = "F405" & Address.ToString & HPscheduleText & "0" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Sun1").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "1" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Mon1").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "2" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Tue1").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "3" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Wed1").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "4" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Thu1").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "5" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Fri1").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "6" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Sat1").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "7" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Hol1").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If


				'create the link
				HPschedulenumber = HPschedulenumber - 1
				HPscheduleText = HPschedulenumber.ToString.PadLeft(3, "0"c)

				StartTime = ScheduleTable.Rows(usScheduleIdx)("Interval2Start").ToString.TrimEnd()
				EndTime = ScheduleTable.Rows(usScheduleIdx)("Interval2End").ToString.TrimEnd()

				mtStr = "F405" & Address.ToString & HPscheduleText & "0" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Sun2").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "1" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Mon2").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "2" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Tue2").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "3" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Wed2").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "4" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Thu2").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "5" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Fri2").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "6" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Sat2").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "7" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Hol2").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If

				' Create the link only if the second schedule is used
				If (ScheduleTable.Rows(usScheduleIdx)("Mon2").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Tue2").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Wed2").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Thu2").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Fri2").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Sat2").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Sun2").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Hol2").ToString = "True") Then

					' Links here run from the higher number to the lower, because the numbers
					' count down. Example: address 3 sends "F4553999998" to join 999 to 998.
					mtStr = "F455" & Address.ToString & (HPschedulenumber + 1).ToString.PadLeft(3, "0"c) & HPschedulenumber.ToString.PadLeft(3, "0"c)
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If


				'create the link
				HPschedulenumber = HPschedulenumber - 1
				HPscheduleText = HPschedulenumber.ToString.PadLeft(3, "0"c)

				StartTime = ScheduleTable.Rows(usScheduleIdx)("Interval3Start").ToString.TrimEnd()
				EndTime = ScheduleTable.Rows(usScheduleIdx)("Interval3End").ToString.TrimEnd()

				mtStr = "F405" & Address.ToString & HPscheduleText & "0" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Sun3").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "1" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Mon3").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "2" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Tue3").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "3" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Wed3").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "4" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Thu3").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "5" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Fri3").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "6" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Sat3").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "7" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Hol3").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If

				' Create the link only if the third schedule is used
				If (ScheduleTable.Rows(usScheduleIdx)("Mon3").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Tue3").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Wed3").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Thu3").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Fri3").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Sat3").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Sun3").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Hol3").ToString = "True") Then
					mtStr = "F455" & Address.ToString & (HPschedulenumber + 1).ToString.PadLeft(3, "0"c) & HPschedulenumber.ToString.PadLeft(3, "0"c)
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If


				'create the link
				HPschedulenumber = HPschedulenumber - 1
				HPscheduleText = HPschedulenumber.ToString.PadLeft(3, "0"c)

				StartTime = ScheduleTable.Rows(usScheduleIdx)("Interval4Start").ToString.TrimEnd()
				EndTime = ScheduleTable.Rows(usScheduleIdx)("Interval4End").ToString.TrimEnd()

				mtStr = "F405" & Address.ToString & HPscheduleText & "0" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Sun4").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "1" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Mon4").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "2" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Tue4").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "3" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Wed4").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "4" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Thu4").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "5" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Fri4").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "6" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Sat4").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "7" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Hol4").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If

				' Create the link only if the fourth schedule is used
				If (ScheduleTable.Rows(usScheduleIdx)("Mon4").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Tue4").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Wed4").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Thu4").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Fri4").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Sat4").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Sun4").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Hol4").ToString = "True") Then
					mtStr = "F455" & Address.ToString & (HPschedulenumber + 1).ToString.PadLeft(3, "0"c) & HPschedulenumber.ToString.PadLeft(3, "0"c)
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If

				'create the link
				HPschedulenumber = HPschedulenumber - 1
				HPscheduleText = HPschedulenumber.ToString.PadLeft(3, "0"c)

				StartTime = ScheduleTable.Rows(usScheduleIdx)("Interval5Start").ToString.TrimEnd()
				EndTime = ScheduleTable.Rows(usScheduleIdx)("Interval5End").ToString.TrimEnd()

				mtStr = "F405" & Address.ToString & HPscheduleText & "0" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Sun5").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "1" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Mon5").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "2" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Tue5").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "3" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Wed5").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "4" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Thu5").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "5" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Fri5").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "6" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Sat5").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "7" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Hol5").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If

				' Create the link only if the fifth schedule is used
				If (ScheduleTable.Rows(usScheduleIdx)("Mon5").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Tue5").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Wed5").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Thu5").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Fri5").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Sat5").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Sun5").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Hol5").ToString = "True") Then
					mtStr = "F455" & Address.ToString & (HPschedulenumber + 1).ToString.PadLeft(3, "0"c) & HPschedulenumber.ToString.PadLeft(3, "0"c)
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If

				'create the link
				HPschedulenumber = HPschedulenumber - 1
				HPscheduleText = HPschedulenumber.ToString.PadLeft(3, "0"c)

				StartTime = ScheduleTable.Rows(usScheduleIdx)("Interval6Start").ToString.TrimEnd()
				EndTime = ScheduleTable.Rows(usScheduleIdx)("Interval6End").ToString.TrimEnd()

				mtStr = "F405" & Address.ToString & HPscheduleText & "0" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Sun6").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "1" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Mon6").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "2" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Tue6").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "3" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Wed6").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "4" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Thu6").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "5" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Fri6").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "6" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Sat6").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "7" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Hol6").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If

				' Create the link only if the sixth schedule is used
				If (ScheduleTable.Rows(usScheduleIdx)("Mon6").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Tue6").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Wed6").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Thu6").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Fri6").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Sat6").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Sun6").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Hol6").ToString = "True") Then
					mtStr = "F455" & Address.ToString & (HPschedulenumber + 1).ToString.PadLeft(3, "0"c) & HPschedulenumber.ToString.PadLeft(3, "0"c)
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If

				'create the link
				HPschedulenumber = HPschedulenumber - 1
				HPscheduleText = HPschedulenumber.ToString.PadLeft(3, "0"c)

				StartTime = ScheduleTable.Rows(usScheduleIdx)("Interval7Start").ToString.TrimEnd()
				EndTime = ScheduleTable.Rows(usScheduleIdx)("Interval7End").ToString.TrimEnd()

				mtStr = "F405" & Address.ToString & HPscheduleText & "0" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Sun7").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "1" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Mon7").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "2" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Tue7").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "3" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Wed7").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "4" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Thu7").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "5" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Fri7").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "6" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Sat7").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "7" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Hol7").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If

				' Create the link only if the seventh schedule is used
				If (ScheduleTable.Rows(usScheduleIdx)("Mon7").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Tue7").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Wed7").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Thu7").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Fri7").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Sat7").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Sun7").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Hol7").ToString = "True") Then
					mtStr = "F455" & Address.ToString & (HPschedulenumber + 1).ToString.PadLeft(3, "0"c) & HPschedulenumber.ToString.PadLeft(3, "0"c)
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If

				'create the link
				HPschedulenumber = HPschedulenumber - 1
				HPscheduleText = HPschedulenumber.ToString.PadLeft(3, "0"c)

				StartTime = ScheduleTable.Rows(usScheduleIdx)("Interval8Start").ToString.TrimEnd()
				EndTime = ScheduleTable.Rows(usScheduleIdx)("Interval8End").ToString.TrimEnd()

				mtStr = "F405" & Address.ToString & HPscheduleText & "0" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Sun8").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "1" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Mon8").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "2" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Tue8").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "3" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Wed8").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "4" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Thu8").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "5" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Fri8").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "6" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Sat8").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If
				mtStr = "F405" & Address.ToString & HPscheduleText & "7" & StartTime & EndTime
				If ScheduleTable.Rows(usScheduleIdx)("Hol8").ToString = "True" Then
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If

				' Create the link only if the eighth schedule is used
				If (ScheduleTable.Rows(usScheduleIdx)("Mon8").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Tue8").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Wed8").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Thu8").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Fri8").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Sat8").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Sun8").ToString = "True" Or
				ScheduleTable.Rows(usScheduleIdx)("Hol8").ToString = "True") Then
					mtStr = "F455" & Address.ToString & (HPschedulenumber + 1).ToString.PadLeft(3, "0"c) & HPschedulenumber.ToString.PadLeft(3, "0"c)
					SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
				End If

				'delete the special schedule
				mtStr = "F470" & Address.ToString & "999"
				SubQueue(mtStr, "FAIL", "LOW", "204", "Failure: Failure to add unlock schedule on controller.", "", "OK")
			End If
		Next Address

		' The schedule data is no longer read after this point.
		scd.Dispose()
		ScheduleTable.Dispose()

		'***************************************** Create the Holidays ***********************************************
		' Start with event date Holidays
		Dim EventStartDateTime As Date
		Dim EventEndDateTime As Date
		Dim SED, SEM, SEY, SEH, SEMin As String
		Dim EED, EEM, EEY, EEH, EEMin As String


		' Event holidays are numbered by row position from 000 upward and sent as F615 plus the
		' index plus start and end, each as MMDDYYYYhhmm. Month, day, hour and minute are padded
		' to two digits; the year is not padded. StartDate and EndDate must parse with the
		' invariant culture, or Sync throws.
		Dim holid As DataSet = Remote.RetrieveCustomDataset("SELECT * FROM EventHolidays", "EventHolidays")
		holid.Locale = System.Globalization.CultureInfo.InvariantCulture
		Dim HolidayTable As DataTable = holid.Tables("EventHolidays")
		For i = 0 To HolidayTable.Rows.Count - 1
			EventStartDateTime = Date.Parse(Convert.ToString(HolidayTable.Rows(i)("StartDate")).TrimEnd(), CultureInfo.InvariantCulture)
			EventEndDateTime = Date.Parse(Convert.ToString(HolidayTable.Rows(i)("EndDate")).TrimEnd(), CultureInfo.InvariantCulture)

			SEY = EventStartDateTime.Year.ToString
			SEM = EventStartDateTime.Month.ToString.PadLeft(2, "0"c)
			SED = EventStartDateTime.Day.ToString.PadLeft(2, "0"c)
			SEH = EventStartDateTime.Hour.ToString.PadLeft(2, "0"c)
			SEMin = EventStartDateTime.Minute.ToString.PadLeft(2, "0"c)
			EEY = EventEndDateTime.Year.ToString
			EEM = EventEndDateTime.Month.ToString.PadLeft(2, "0"c)
			EED = EventEndDateTime.Day.ToString.PadLeft(2, "0"c)
			EEH = EventEndDateTime.Hour.ToString.PadLeft(2, "0"c)
			EEMin = EventEndDateTime.Minute.ToString.PadLeft(2, "0"c)

			Dim TimeCommand As String = "F615" & i.ToString.PadLeft(3, "0"c) & SEM & SED & SEY & SEH & SEMin
			TimeCommand = TimeCommand & EEM & EED & EEY & EEH & EEMin
			' Case 204 always logs failures as "FAIL", so the empty LogType on holiday items makes
			' no difference.
			SubQueue(TimeCommand, "", "LOW", "204", "Failure: Failure to add event holiday on controller.", "", "OK")

		Next i

		holid.Dispose()
		HolidayTable.Dispose()

		' Now create recurring holidays
		Dim rholid As DataSet = Remote.RetrieveCustomDataset("SELECT * FROM RecurringHolidays", "RecurringHolidays")
		rholid.Locale = System.Globalization.CultureInfo.InvariantCulture
		Dim rHolidayTable As DataTable = rholid.Tables("RecurringHolidays")

		For i = 0 To rHolidayTable.Rows.Count - 1
			Dim holidayID, startTime As String
			Dim startMonth As String
			Dim startDate As String
			Dim endTime As String
			Dim endMonth As String
			Dim endDate As String

			' Recurring holidays are also numbered from 000 by row position, separately from event
			' holidays. F605 carries start month, day and time, then end month, day and time;
			' months and days are padded to two digits (e.g. "1" becomes "01"), and times are sent
			' as stored.
			holidayID = i.ToString.PadLeft(3, "0"c)

			startMonth = Convert.ToString(rHolidayTable.Rows(i)("StartMonth")).TrimEnd.PadLeft(2, "0"c)
			startDate = Convert.ToString(rHolidayTable.Rows(i)("StartDate")).TrimEnd.PadLeft(2, "0"c)
			startTime = Convert.ToString(rHolidayTable.Rows(i)("StartTime")).TrimEnd()
			endMonth = Convert.ToString(rHolidayTable.Rows(i)("EndMonth")).TrimEnd.PadLeft(2, "0"c)
			endDate = Convert.ToString(rHolidayTable.Rows(i)("EndDate")).TrimEnd.PadLeft(2, "0"c)
			endTime = Convert.ToString(rHolidayTable.Rows(i)("EndTime")).TrimEnd()

			'F605 xxx where xxx = holiday number
			Dim tcomm As String = "F605" & holidayID & startMonth & startDate & startTime & endMonth & endDate & endTime
			SubQueue(tcomm, "", "LOW", "204", "Failure: Failure to add recurring holiday on controller.", "", "OK")
		Next i
		rholid.Dispose()
		rHolidayTable.Dispose()


		' *************************************Set the relay delay timers ***********************************************

		' look up the delay times for each relay
		Dim DTText(8) As String
		For i = 0 To 7
			' Delays for relays 0-7 are read one by one, converted to Int32 and padded to two
			' digits, so each must be 0-99 to fill exactly two characters. Example: delays 1, 5,
			' 15, 30, 45, 60, 1, 1 give "F2100105153045600101". Eight values are sent even for the
			' 4-door type.
			DTText(i) = Convert.ToInt32(Remote.LookupRelayDelayTimeByDeviceID(deviceID, i.ToString)).ToString.PadLeft(2, "0"c)
		Next
		'F210 dcc dcc dcc dcc dcc dcc dcc dcc  where d=doorID, c = click delay in seconds (01,05,15,30,45,60)
		Dim CommandDelayString As String = "F210" & DTText(0) & DTText(1) & DTText(2) & DTText(3) & DTText(4) & DTText(5) & DTText(6) & DTText(7)
		SubQueue(CommandDelayString, "FAIL", "LOW", "204", "Failure: Unable to set relay delay time.", "", "OK") 'command, log,

		'***************************************** Create the cards ***********************************************

		Dim dbase As String = "SELECT AccessLevel,Status,CardID,CardExpires,ExpirationDate " &
			"FROM Cards WHERE AccessLevel != 'NA' AND Status='Active' AND PanicModeSetCard='0' AND PanicModeResetCard='0' ORDER BY CardID"

		' The query already limits the list to active, non-panic cards that have an access level,
		' sorted by CardID. The loop below still checks expiry and Status for each card.
		Dim currentDataSet As DataSet = Remote.RetrieveCustomDataset(dbase, "Cards")
		Dim cardListTable As DataTable = currentDataSet.Tables("Cards")
		cardListTable.Locale = System.Globalization.CultureInfo.InvariantCulture

		' For each address the card list is built from scratch. Every card is tested against that
		' door's access-level entry, and permitted cards are packed into F565 batches for that
		' address.
		For Address As Integer = 0 To Controllers
			DoorID = ""
			' Maps the address to a DoorID through DoorsTable, where both DeviceID and DoorNumber
			' must match after Trim. If no door matches, DoorID stays empty, and with a non-empty
			' AccessLevelMatrix every card resolves to "Never" for this address.
			For RecordIndex = 0 To DoorsTable.Rows.Count - 1
				Dim currentDoorNumber As String = Convert.ToString(DoorsTable.Rows(RecordIndex)("DoorNumber")).Trim
				If (Convert.ToString(DoorsTable.Rows(RecordIndex)("DeviceID")).Trim = deviceID.Trim) And (currentDoorNumber = Address.ToString.Trim) Then
					DoorID = Convert.ToString(DoorsTable.Rows(RecordIndex)("DoorID")).Trim
					Exit For
				End If
			Next

			Dim IDString As String = String.Empty
			Dim idstringHasSomethingInIt As Boolean = False


			' The Integer count is used as a Boolean: any non-zero row count is True.
			If cardListTable.Rows.Count Then  'only if the database has something in it
				For j = 0 To cardListTable.Rows.Count - 1
					permittedSchedule = False
					Dim AccessLevel As String = Convert.ToString(cardListTable.Rows(j)("AccessLevel")).Trim

					' A card counts as expired when CardExpires is true and ExpirationDate is
					' today or earlier. Both fields must be non-empty for this test to apply.
					If ((Not String.IsNullOrEmpty(cardListTable.Rows(j)("CardExpires").ToString)) And (Not String.IsNullOrEmpty(cardListTable.Rows(j)("ExpirationDate").ToString))) AndAlso (Convert.ToBoolean(cardListTable.Rows(j)("CardExpires")) AndAlso (CDate(cardListTable.Rows(j)("ExpirationDate")) <= Date.Today)) Then
						permittedSchedule = False
					ElseIf Convert.ToString(cardListTable.Rows(j)("Status")).Trim <> "Active" Then
						permittedSchedule = False
					Else
						Dim accessLevelsTable As DataTable
						' AccessLevelMatrix is fetched again for every card on every address, one
						' database query each time.
						Dim accessLevelMatrixData As DataSet = Remote.RetrieveCustomDataset("SELECT * FROM AccessLevelMatrix", "AccessLevelMatrix")
						accessLevelsTable = accessLevelMatrixData.Tables("AccessLevelMatrix")
						Dim Counter As Integer = accessLevelsTable.Rows.Count - 1
						Dim cardScheduleID As String = ""

						' Finds the matrix row for this door and the card's access level. Each
						' non-matching row passed sets "Never", so with no match the result is
						' "Never"; with an empty matrix it stays "".
						For k = 0 To Counter
							If (Convert.ToString(accessLevelsTable.Rows(k)("DoorID")).Trim = DoorID) And (Convert.ToString(accessLevelsTable.Rows(k)("AccessLevelID")).Trim = AccessLevel) Then
								cardScheduleID = Convert.ToString(accessLevelsTable.Rows(k)("ScheduleID")).Trim
								Exit For
							Else
								cardScheduleID = "Never"
							End If
						Next 'k

						' z becomes the schedule number in the card record: 0 for "Always", or
						' 8(n-1)+1, where n is the scheduleid slot holding the ID, which is the
						' first hardware number given to that Schedules row. Example: a card on
						' the third Schedules row finds slot 3 and gets z = 17, sent as "017".
						If cardScheduleID = "Always" Then
							permittedSchedule = True
							z = 0
						ElseIf cardScheduleID = "Never" Then
							permittedSchedule = False
						Else
							' z is rewritten inside the loop before Exit For, so the converted
							' number is what survives.
							For z = 1 To scheduleid.Length - 1
								If cardScheduleID = scheduleid(z) Then
									permittedSchedule = True
									z = (z - 1) * 8 + 1
									Exit For
								End If
							Next z
						End If
					End If

					If permittedSchedule Then
						Dim IByear, IBmonth, IBdate As String
						Dim IBDateTime As String

						' Expiry for the record comes from a separate CardExpires lookup, not from
						' the column tested above. Expiring cards send MMDDYYYY, others
						' "00000000"; if ExpirationDate cannot be read, the fallback values also
						' give "00000000".
						If Remote.CardExpires(Convert.ToString(cardListTable.Rows(j)("CardID")).Trim) Then
							Dim ExpirationDate As Date
							IBmonth = "00"
							IBdate = "00"
							IByear = "0000"

							Try
								ExpirationDate = CDate(cardListTable.Rows(j)("ExpirationDate"))
								IBmonth = Convert.ToString(ExpirationDate.Month).PadLeft(2, "0"c)
								IBdate = Convert.ToString(ExpirationDate.Day).PadLeft(2, "0"c)
								IByear = Convert.ToString(ExpirationDate.Year).PadLeft(4, "0"c)
							Catch
							End Try
							IBDateTime = IBmonth & IBdate & IByear
						Else
							IBDateTime = "00000000"
						End If

						Dim cardString As String = Convert.ToString(cardListTable.Rows(j)("CardID")).Trim
						' Card record layout: CardID|zzz|MMDDYYYY, e.g. "12345|017|00000000" for a
						' non-expiring card on schedule 17. The name part below is added when the
						' firmware level is above 0.
						cardString = cardString & "|" & z.ToString.PadLeft(3, "0"c).Trim
						cardString = cardString & "|" & IBDateTime

						If ControllerFirmwareVersionLevel > 0 Then
							' Name parts 0-2 are joined with a space placed only before a
							' non-empty part: parts "A", "", "C" give "|A C".
							Dim NameInfo() As String = Remote.LookupCardholderNameByCardIDNameAsStringArray(Convert.ToString(cardListTable.Rows(j)("CardID")).Trim)
							cardString = cardString & "|" & NameInfo(0)
							If Not String.IsNullOrEmpty(NameInfo(1)) Then cardString = cardString & " "
							cardString = cardString & NameInfo(1)
							If Not String.IsNullOrEmpty(NameInfo(2)) Then cardString = cardString & " "
							cardString = cardString & NameInfo(2)
						End If

						'1450 is the command length limit that the One can handle in a single transmission
						If ((IDString.Length < 1450) And (Not j = (cardListTable.Rows.Count - 1))) Then

							' The length test happens before appending, so a batch already past
							' 1450 still takes one more card in the sending branch. Example: at
							' 1440 characters a 30-character record brings it to 1471, and the
							' next card is appended (1502) before the whole batch is sent.
							If idstringHasSomethingInIt Then IDString = IDString & "}"

							IDString = IDString & cardString
							idstringHasSomethingInIt = True
						Else

							If idstringHasSomethingInIt Then IDString = IDString & "}"

							IDString = IDString & cardString
							' The F565 prefix and address digit are added only when a batch is
							' sent, so they do not count toward the 1450 test.
							IDString = "F565" & Address.ToString & IDString
							SubQueue(IDString, "FAIL", "LOW", "204", "Failure: Failure to add ID.", "", "OK")

							' clean and prepare for next one
							IDString = String.Empty
							idstringHasSomethingInIt = False
						End If
					End If

					' at the very end if there is anything in it.
					If (j = (cardListTable.Rows.Count - 1)) And (Not (IDString = String.Empty)) Then 'end of the table
						'must add the F565 front command 
						IDString = "F565" & Address.ToString & IDString
						' Flushes a leftover batch at the last row. It only has content when the
						' last card was not permitted, because a permitted last card is sent by
						' the branch above, which empties IDString.
						SubQueue(IDString, "FAIL", "LOW", "204", "Failure: Failure to add ID.", "", "OK")

						'*** clean up and get ready for another card!!!
						IDString = String.Empty
						idstringHasSomethingInIt = False
					End If
				Next
			End If
		Next


		currentDataSet.Dispose()
		cardListTable.Dispose()
		Remote1.Dispose()
		DoorsTable.Dispose()

		'Set all door names
		If ControllerFirmwareVersionLevel > 0 Then
			For doorNumber As Integer = 0 To Controllers
				' One door name per address from 0 to Controllers, sent as "F36" plus a single
				' address digit plus the name, e.g. "F360" followed by door 0's name.
				SubQueue("F36" & Convert.ToString(doorNumber) & Remote.RetrieveDoorName(deviceID, doorNumber),
						 "FAIL", "LOW", "204", "Failure: Unable to set door name.", "", "OK")
			Next
		End If

		'Set List of all PanicMode Set Cards
		If ControllerFirmwareVersionLevel >= 30 Then
			' Panic set cards are joined with '|'. A chunk is queued as soon as it grows past 1450
			' characters and keeps the '|' that followed its last ID; whatever remains is queued
			' after the loop.
			Dim PanicModeSetCard As String = "SELECT CardID FROM Cards WHERE PanicModeSetCard ='1' AND Status='Active' ORDER BY CardID"
			Dim PanicModeSetCardListTable As DataTable = Remote.RetrieveCustomDataset(PanicModeSetCard, "Cards").Tables("Cards")
			PanicModeSetCardListTable.Locale = System.Globalization.CultureInfo.InvariantCulture

			If PanicModeSetCardListTable.Rows.Count Then
				Dim cardString As String = ""
				For recordindex As Integer = 0 To PanicModeSetCardListTable.Rows.Count - 1
					If recordindex = PanicModeSetCardListTable.Rows.Count - 1 Then
						cardString = cardString & Convert.ToString(PanicModeSetCardListTable.Rows(recordindex)("CardID")).Trim

					Else
						cardString = cardString & Convert.ToString(PanicModeSetCardListTable.Rows(recordindex)("CardID")).Trim & "|"
					End If
					If cardString.Length > 1450 Then
						SubQueue("F270" & cardString,
						"FAIL", "LOW", "204", "Failure: Failure to add Panic-Mode Set Card.", "", "OK")
						cardString = ""
					End If
				Next
				If Not cardString = "" Then SubQueue("F270" & cardString,
						 "FAIL", "LOW", "204", "Failure: Failure to add Panic-Mode Set Card.", "", "OK")

			End If
		End If


		'Set List of all PanicMode Reset Cards
		If ControllerFirmwareVersionLevel >= 30 Then
			' Same chunking as the set list, but with F273 as the prefix.
			Dim PanicModeResetCard As String = "Select CardID FROM Cards Where PanicModeResetCard ='1' AND Status='Active' ORDER BY CardID"
			Dim PanicModeResetCardListTable As DataTable = Remote.RetrieveCustomDataset(PanicModeResetCard, "Cards").Tables("Cards")
			PanicModeResetCardListTable.Locale = System.Globalization.CultureInfo.InvariantCulture

			If PanicModeResetCardListTable.Rows.Count Then
				Dim cardstring As String = ""
				For recordindex As Integer = 0 To PanicModeResetCardListTable.Rows.Count - 1
					If recordindex = PanicModeResetCardListTable.Rows.Count - 1 Then
						cardstring = cardstring & Convert.ToString(PanicModeResetCardListTable.Rows(recordindex)("CardID")).Trim
					Else
						cardstring = cardstring & Convert.ToString(PanicModeResetCardListTable.Rows(recordindex)("CardID")).Trim & "|"
					End If
					If cardstring.Length > 1450 Then
						SubQueue("F273" & cardstring,
						"FAIL", "LOW", "204", "Failure: Failure to add Panic-Mode Reset Card.", "", "OK")
						cardstring = ""
					End If
				Next
				If Not cardstring = "" Then SubQueue("F273" & cardstring,
						 "FAIL", "LOW", "204", "Failure: Failure to add Panic-Mode Reset Card.", "", "OK")

			End If
		End If

		' Queued last so that, with first-in first-out queue order, these run only after every
		' earlier Sync item.
		SubQueue("F200", "FAIL", "LOW", "204", "Failure: Unable to swap memory banks.", "", "OK") 'command, log,
		SubQueue("", "MESSAGE", "LOW", "207", "Database transmission completed.", "", "") 'command, log, 
		'end of sync sub

	End Sub

	''' <summary>
	''' Sends one alert for each EmailAlertsCards row whose CardID matches the used ID (trailing
	''' spaces ignored) and logs code 1034's sibling code 1033 per row. Each send runs on its own
	''' background thread so it does not hold up the connection loop. The whole table is read on
	''' every call, and any error is swallowed.
	''' </summary>
	Public Sub EmailAlertCheckByCardID(ByVal CardID As String, ByVal Location As String)
		Try
			Dim EmailAlertTable As DataSet = Remote.RetrieveCustomDataset("SELECT * FROM EmailAlertsCards", "EmailAlertsCards")

			Dim j As Integer
			For j = 0 To EmailAlertTable.Tables("EmailAlertsCards").Rows.Count - 1
				If EmailAlertTable.Tables("EmailAlertsCards").Rows(j)("CardID").ToString.TrimEnd() = CardID.TrimEnd() Then
					Dim thisEmail As String = EmailAlertTable.Tables("EmailAlertsCards").Rows(j)("Email").ToString.Trim
					Dim thisComment As String = EmailAlertTable.Tables("EmailAlertsCards").Rows(j)("Comments").ToString.Trim

					'Send an email alert to the address and log the action
					Dim SendEmailThread As New Thread(AddressOf SendEmailAlert) With {
						.IsBackground = True
					}
					Dim thisSubject As String = "TORRELIO Email Alert"
					' Lines are separated by a bare carriage return (vbCr).
					Dim thisMessage As String = "ID " & CardID & " was used at " & Location & "." & vbCr & "User is: " & Remote.LookupCardholderNameByCardID(CardID) & vbCr & "Comments: " & thisComment
					Dim thisRecipient As String = thisEmail.Trim
					Dim thisSender As String = Remote.EmailFrom().TrimEnd()
					' The four fields travel as one string joined with vbNullChar, because
					' Thread.Start passes a single object; SendEmailAlert splits it back apart.
					Dim thisArgument As String = thisSubject & vbNullChar & thisMessage & vbNullChar & thisRecipient & vbNullChar & thisSender
					SendEmailThread.Start(thisArgument)
					Remote.Log("ID email alert sent to: " & thisEmail, "SUCCESS", 1033, "", "", "", "", "", CardID, "", Location, "", "", "", "", "")

				End If
			Next
		Catch
		End Try
	End Sub

	''' <summary>
	''' Thread entry for both alert checks. It splits the NUL-joined packet into subject, message,
	''' recipient and sender in that order; a NUL inside any field would shift the fields after it.
	''' </summary>
	Public Sub SendEmailAlert(ByVal EmailObject As Object)
		Dim EmailPacket() As String = Convert.ToString(EmailObject).Split(New Char() {ChrW(0)})
		Remote.SendEmail(EmailPacket(0), EmailPacket(1), EmailPacket(2), EmailPacket(3), "")
	End Sub

	''' <summary>
	''' Same flow as EmailAlertCheckByCardID, but keyed on CardholderID from EmailAlertsCardholders
	''' and logging code 1034. Only DataException is caught here; other exceptions propagate to the
	''' record handling in ProcessLogEntryStringFromHardware.
	''' </summary>
	Public Sub EmailAlertCheckByCardholderID(ByVal CardholderID As String, ByVal CardID As String, ByVal Location As String)
		' For Cardholder reading a card
		' Look for the email from the EmailAlertsCardholders table based off the cardholder
		Try
			Dim EmailAlertData As New DataSet With {
				.Locale = CultureInfo.InvariantCulture
			}
			EmailAlertData = Remote.RetrieveCustomDataset("SELECT * FROM EmailAlertsCardholders", "EmailAlertsCardholders")

			Dim j As Integer
			For j = 0 To EmailAlertData.Tables("EmailAlertsCardholders").Rows.Count - 1

				If EmailAlertData.Tables("EmailAlertsCardholders").Rows(j)("CardholderID").ToString.TrimEnd = CardholderID.TrimEnd() Then
					Dim thisCardholderEmail As String = EmailAlertData.Tables("EmailAlertsCardholders").Rows(j)("Email").ToString.Trim
					Dim thisCardholderComment As String = EmailAlertData.Tables("EmailAlertsCardholders").Rows(j)("Comments").ToString.Trim

					'Send an email alert to the address and log the action
					Dim SendEmailThread As New Thread(AddressOf SendEmailAlert) With {
						.IsBackground = True
					}
					Dim thisSubject As String = "TORRELIO Email Alert"
					Dim thisMessage As String = "ID " & CardID & " was used at " & Location & "." & vbCr & "User is: " & Remote.LookupCardholderNameByCardID(CardID) & vbCr & "Comments: " & thisCardholderComment
					Dim thisRecipient As String = thisCardholderEmail.Trim
					Dim thisSender As String = Remote.EmailFrom().Trim
					Dim thisArgument As String = thisSubject & vbNullChar & thisMessage & vbNullChar & thisRecipient & vbNullChar & thisSender

					SendEmailThread.Start(thisArgument)
					Remote.Log("Email alert sent to: " & thisCardholderEmail, "SUCCESS", 1034, "", "", "", "", "", "", "", Location, "", "", "", "", "")
				End If
			Next
		Catch se As DataException
		End Try

	End Sub

#Region " IDisposable Support "
	' This code added by Visual Basic to correctly implement the disposable pattern.
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		' Only sets disposedValue. The socket, stream and writer are closed by TransmitThreadStart
		' when its loop ends, not here.
		If Not disposedValue Then

		End If
		disposedValue = True
	End Sub

	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region

End Class
