Imports System.Threading
Imports TORRELIOServer

''' <summary>
''' The rules the jobs rest on: queue routing by priority, slot allocation, the due times of the
''' one-minute process and the database version gate.
''' </summary>
<Collection("Service")>
Public Class ServiceRuleTests
    Private ReadOnly Db As ServiceDatabase

    ''' <summary>
    ''' Queues and the event are reset for each test. Slot tables are reset only by the tests that
    ''' use them.
    ''' </summary>
    Public Sub New(db As ServiceDatabase)
        Me.Db = db
        [Global].HighPriorityQueue.Clear()
        [Global].LowPriorityQueue.Clear()
        [Global].MainQueueEvent = New AutoResetEvent(False)
    End Sub

    <Fact>
    Public Sub OnlyExactHighGoesToTheHighQueue()
        ' Only a priority field of exactly "HIGH" goes to the high queue, so "high" and a missing
        ' field both go to the low queue. The stored item gains a "1" after the sixth field and
        ' Nothing as its last entry.
        AsynchronousSocketListener.AnswerCommand("104|7|F117|SUCCESS|HIGH|220|Door set to normal operation.|Door|OK")
        AsynchronousSocketListener.AnswerCommand("104|7|F117|SUCCESS|high|220")
        AsynchronousSocketListener.AnswerCommand("102|7")
        Assert.Equal({"104", "7", "F117", "SUCCESS", "HIGH", "220", "1", "Door set to normal operation.", "Door", "OK", Nothing}, [Global].HighPriorityQueue.Dequeue())
        Assert.Equal(2, [Global].LowPriorityQueue.Count)
    End Sub

    <Fact>
    Public Sub DeviceStartTakesTheFirstFreeSlotOnceAndOnlyWhenEnabled()
        Dim cs As String = Db.Create()
        For Each enabled As Integer In {1, 0}
            ServiceDatabase.Execute(cs, "INSERT INTO Devices (DeviceName, DeviceType, NetworkID, Enabled) VALUES ('d', '0', '1', " & enabled & ")")
        Next
        ' Slots 0 and 1 are taken and the rest are "NULL". Enabled device 1, started twice, takes
        ' slot 2 once, and disabled device 2 takes no slot.
        For y As Integer = 0 To 32000
            [Global].ConnectionThreadTable(y) = If(y < 2, "x" & y, "NULL")
            [Global].SubQueueEvent(y) = New AutoResetEvent(False)
        Next
        Dim processor As Object = Activator.CreateInstance(GetType(Main).Assembly.GetType("TORRELIOServer.ComProcessor"))
        For Each id As String In {"1", "1", "2"}
            processor.ProcessCommand("102", id, "", "", "LOW", "", "", "", "")
        Next
        Assert.Equal({"x0", "x1", "1", "NULL"}, [Global].ConnectionThreadTable.Take(4).ToArray())
        ' The item sent to slot 2's high sub-queue carries "Y" in its sixth field.
        Assert.Equal("Y", CType([Global].SubQueueHigh(2).Peek(), String())(5))
    End Sub

    <Fact>
    Public Sub SyncAndPurgeFallDueAtTheirTimes()
        ' At 13:00, interval "0" is never due. "5" becomes due once five minutes have passed.
        ' "12:30" is due after a day but not after 20 minutes. Purge time "1400" is not due before
        ' 14:00.
        Dim now As Date = Date.Today.AddHours(13)
        Assert.False(OneMinuteProcessess.IsSyncDue("0", now, Date.MinValue))
        Assert.False(OneMinuteProcessess.IsSyncDue("5", now, now.AddMinutes(-4)))
        Assert.True(OneMinuteProcessess.IsSyncDue("5", now, now.AddMinutes(-5)))
        Assert.True(OneMinuteProcessess.IsSyncDue("12:30", now, now.AddDays(-1)))
        Assert.False(OneMinuteProcessess.IsSyncDue("12:30", now, now.AddMinutes(-20)))
        Assert.False(OneMinuteProcessess.IsPurgeDue("1400", now, Date.MinValue))
        Assert.True(OneMinuteProcessess.IsPurgeDue("12:00", now, now.AddDays(-1)))
    End Sub

    <Fact>
    Public Sub StartStopsAtAWrongDatabaseVersion()
        ' With version 7.1, start-up is expected to log one ActionID 9400 row and no 9500 row.
        Db.Create("7.1")
        Dim service As New TestService
        service.Start()
        service.Halt()
        Assert.Equal("1", ServiceDatabase.Scalar("SELECT COUNT(*) FROM History WHERE ActionID = 9400"))
        Assert.Equal("0", ServiceDatabase.Scalar("SELECT COUNT(*) FROM History WHERE ActionID = 9500"))
    End Sub
End Class
