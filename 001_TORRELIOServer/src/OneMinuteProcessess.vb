Imports System.Data.SqlClient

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
            If IsSyncDue(p_DataAccess.SyncInterval(), Date.Now, LastSync) AndAlso LastChange <> [Global].TimeOfLastChangeInDatabase Then
                LastSync = Date.Now
                Main.Queue("109", "", "", "", "HIGH")
                p_DataAccess.Log("Automatic synchronization requested.", "MESSAGE", 0, "", "", "", "", "", "", "", Environment.MachineName, "", "", "", "", "")
            End If

            Dim PurgeDays As Integer = CInt(Val(p_DataAccess.PurgeInterval()))
            If PurgeDays > 0 AndAlso IsPurgeDue(p_DataAccess.PurgeTime(), Date.Now, LastPurge) Then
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

End Class
