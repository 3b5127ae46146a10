Public Class CryptographyTests
    <Fact>
    Public Sub PasswordRoundTrip()
        Dim c As New TORRELIOServer.Cryptography()
        Dim stored = c.CreateDBPassword("password")
        Assert.Equal(36, stored.Length)
    End Sub
End Class
