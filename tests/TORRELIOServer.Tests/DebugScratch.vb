<Collection("Devices")>
Public Class DebugScratch
    Private ReadOnly F As DeviceFixture
    Public Sub New(ByVal fixture As DeviceFixture)
        F = fixture
    End Sub
    <Fact>
    Public Sub Probe()
        Dim c = F.Controllers.Add("150")
        Dim d = F.AddDevice("150", c.Port)
        F.Send("102|" & d.ID & "|||HIGH")
        Dim s = ""
        For i = 1 To 5
            Threading.Thread.Sleep(300)
            s &= " [" & F.Send("133|" & d.ID) & " slot=" & Array.IndexOf(TORRELIOServer.[Global].ConnectionThreadTable, d.ID) & " rx=" & c.ReceivedSoFar().Length & "]"
        Next
        Assert.True(False, s)
    End Sub
End Class
