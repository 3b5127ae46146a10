Imports System.Security.Cryptography
Imports System.Text

Public Class Cryptography
''' <summary>
''' Number of random salt bytes appended to each stored value; ComparePasswords reads exactly this
''' many from the end, so changing it breaks existing stored values.
''' </summary>
Private Const SaltLength As Integer = 4


''' <summary>
''' Returns 36 bytes: SHA-256 of (SHA-256 of the UTF-8 password followed by 4 random salt bytes),
''' then the salt itself.
''' </summary>
Public Function CreateDBPassword(ByVal password As String) As Byte()
    Dim UnsaltedPasswordHash As Byte() = CreatePasswordHash(password)
    Dim saltValue(SaltLength - 1) As Byte
    Using rng As New RNGCryptoServiceProvider
        rng.GetBytes(saltValue)
    End Using
    Return CreateSaltedPassword(saltValue, UnsaltedPasswordHash)
End Function

Private Function CreatePasswordHash(ByVal password As String) As Byte()
    Dim passwordHash As Byte()
    Using sha As New SHA256Cng
        passwordHash = sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(password))
    End Using
    Return passwordHash
End Function

Private Function CreateSaltedPassword(ByVal saltValue As Byte(), ByVal unsaltedPassword As Byte()) As Byte()
    ' The buffer holds the 32 hash bytes plus 4 salt bytes, 36 in all, before it is hashed again.
    Dim rawSalted(unsaltedPassword.Length + saltValue.Length - 1) As Byte
    unsaltedPassword.CopyTo(rawSalted, 0)
    saltValue.CopyTo(rawSalted, unsaltedPassword.Length)

    Dim saltedPassword As Byte()
    Using sha As New SHA256Cng
        saltedPassword = sha.ComputeHash(rawSalted)
    End Using

    ' The salt goes after the 32-byte digest so it can be recovered from the tail.
    Dim DBField(saltedPassword.Length + saltValue.Length - 1) As Byte
    saltedPassword.CopyTo(DBField, 0)
    saltValue.CopyTo(DBField, saltedPassword.Length)
    Return DBField
End Function
Private Function ConvertStringToByte(ByVal S As String) As Byte()
    Dim x As Integer
    Dim tmp(S.Length - 1) As Byte

    For x = 0 To S.Length - 1
        ' CByte throws OverflowException if Asc returns a code outside 0 to 255.
        tmp(x) = CByte(Asc(S(x)))
    Next
    Return tmp

End Function
Function CompareByteArray(ByVal arrayA() As Byte, ByVal arrayB() As Byte) As Boolean
    If arrayA.Length <> arrayB.Length Then
        Return False
    End If

    Dim i As Integer
    For i = 0 To arrayA.Length - 1
        If Not (arrayA(i).Equals(arrayB(i))) Then
            Return False
        End If
    Next
    Return True

End Function

Function DecryptPassword(ByVal DBField As String) As Byte()
    ' Keeps the first 36 characters (256 \ 8 = 32 digest bytes plus 4 salt bytes); Substring
    ' throws if the string is shorter.
    Dim DBField2 As String = DBField.Substring(0, 256 \ 8 + SaltLength)
    Return ConvertStringToByte(DBField2)
End Function
Function ComparePasswords(ByVal storedPassword() As Byte, ByVal suppliedPassword As String) As Boolean
    Dim saltValue(SaltLength - 1) As Byte
    Dim i As Integer
    ' The salt is the last four bytes, matching the layout CreateSaltedPassword writes.
    Dim start As Integer = storedPassword.Length - SaltLength
    For i = 0 To SaltLength - 1
        saltValue(i) = storedPassword(start + i)
    Next

    Dim UnsaltedsuppliedPasswordHash As Byte() = CreatePasswordHash(suppliedPassword)
    Dim DBFieldsuppliedPassword() As Byte = CreateSaltedPassword(saltValue, UnsaltedsuppliedPasswordHash)
    ' The salt bytes match by construction, so the result rests on the digest.
    Return CompareByteArray(storedPassword, DBFieldsuppliedPassword)

End Function


End Class
