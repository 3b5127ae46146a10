Imports System.Data.SqlClient
Imports System.Globalization

''' <summary>
''' Runs once a minute from [Global].SixtySecond: the automatic device sync (DatabaseParameters
''' SyncInterval) and the automatic History purge (PurgeInterval days, at PurgeTime).
''' </summary>
Public Class OneMinuteProcessess

    Private LastSync As Date = Date.MinValue
    Private LastPurge As Date = Date.MinValue

    Public Sub EverySixtySeconds(source As Object, e As System.Timers.ElapsedEventArgs)
        Dim p_DataAccess As New DataAccess
        Try
            ' A sync is only sent when the database changed since the devices were last synced.
            Dim LastChange As String = p_DataAccess.LookupDatabaseLastChange
            If IsSyncDue(SettingValue("SyncInterval"), Date.Now, LastSync) AndAlso LastChange <> [Global].TimeOfLastChangeInDatabase Then
                LastSync = Date.Now
                Queue("109", "", "", "", "HIGH")
                p_DataAccess.Log("Automatic synchronization requested.", "MESSAGE", 0, "", "", "", "", "", "", "", Environment.MachineName, "", "", "", "", "")
            End If

            Dim PurgeDays As Integer = CInt(Val(SettingValue("PurgeInterval")))
            If PurgeDays > 0 AndAlso IsPurgeDue(SettingValue("PurgeTime"), Date.Now, LastPurge) Then
                LastPurge = Date.Now
                Using sqlConnection1 As New SqlConnection(LoadConnectionString()), cmd As New SqlCommand("DELETE FROM History WHERE Timestamp < @Cutoff", sqlConnection1)
                    cmd.Parameters.Add("@Cutoff", SqlDbType.DateTime).Value = Date.Now.AddDays(-PurgeDays)
                    sqlConnection1.Open()
                    cmd.ExecuteNonQuery()
                End Using
                p_DataAccess.Log("History older than " & PurgeDays.ToString & " days purged automatically.", "MESSAGE", 0, "", "", "", "", "", "", "", Environment.MachineName, "", "", "", "", "")
            End If
        Catch
        Finally
            [Global].SixtySecond.Start()
        End Try
    End Sub

    ''' <summary>
    ''' SyncInterval "0" is off; fewer than 4 characters is a number of minutes since the last sync;
    ''' otherwise "HH:MM" once a day, on the first tick at or after that time.
    ''' </summary>
    Public Shared Function IsSyncDue(ByVal interval As String, ByVal now As Date, ByVal lastSync As Date) As Boolean
        interval = interval.Trim
        If interval.Length < 4 Then
            Dim minutes As Integer = CInt(Val(interval))
            Return minutes > 0 AndAlso now >= lastSync.AddMinutes(minutes)
        End If
        Return IsDailyTimeDue(interval, now, lastSync)
    End Function

    ''' <summary>
    ''' PurgeTime "HH:MM" or "HHMM": once a day, on the first tick at or after that time.
    ''' </summary>
    Public Shared Function IsPurgeDue(ByVal purgeTime As String, ByVal now As Date, ByVal lastPurge As Date) As Boolean
        Return IsDailyTimeDue(purgeTime, now, lastPurge)
    End Function

    Private Shared Function IsDailyTimeDue(ByVal timeOfDay As String, ByVal now As Date, ByVal lastRun As Date) As Boolean
        Dim hhmm As String = timeOfDay.Replace(":", "").Trim.PadLeft(4, "0"c)
        Dim dueTime As Date = now.Date.AddHours(CInt(Val(hhmm.Substring(0, 2)))).AddMinutes(CInt(Val(hhmm.Substring(2, 2))))
        Return now >= dueTime AndAlso lastRun < dueTime
    End Function

    Private Shared Function SettingValue(ByVal parameter As String) As String
        Dim ds As DataSet = New DataAccess().RetrieveCustomDataset("SELECT Parameter, Value FROM DatabaseParameters", "DatabaseParameters")
        For Each row As DataRow In ds.Tables("DatabaseParameters").Rows
            If Convert.ToString(row("Parameter")).Trim = parameter Then Return Convert.ToString(row("Value")).Trim
        Next
        Return ""
    End Function

    Private Shared Sub Queue(ByVal cmd As String, ByVal deviceId As String, ByVal deviceCommand As String, ByVal logType As String, ByVal priority As String)
        Try
            Dim values As String() = {cmd, deviceId, deviceCommand, logType, priority, "", "1", "", "", "", Nothing}
            If priority = "HIGH" Then
                [Global].HighPriorityQueue.Enqueue(values)
            Else
                [Global].LowPriorityQueue.Enqueue(values)
            End If
            [Global].MainQueueEvent.Set()
        Catch e1 As NullReferenceException
        End Try
    End Sub

End Class
