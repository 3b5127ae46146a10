Public Class CryptographyTests
    ''' <summary>
    ''' The login check (code 500) compares the typed password with the stored 36-byte salted hash.
    ''' </summary>
    <Fact>
    Public Sub StoredPasswordMatchesOnlyItself()
        Dim c As New TORRELIOServer.Cryptography()
        Dim stored = c.CreateDBPassword("password")
        Assert.Equal(36, stored.Length)
        Assert.True(c.ComparePasswords(stored, "password"))
        Assert.False(c.ComparePasswords(stored, "Password"))
    End Sub
End Class
