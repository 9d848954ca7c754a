''' <summary>
''' Checks that every value of Encryption.Algorithm turns a connection string with non-ASCII letters
''' into different text and back again, twenty times each so that output which varies between runs
''' is exercised. Also checks that the one-argument Decrypt hands plain connection text back
''' unchanged.
''' </summary>
Public Class EncryptionTests

    <Fact>
    Public Sub EachAlgorithmDecryptsWhatItEncrypted()
        Const cText As String = "Data Source=Ærøskøbing;Initial Catalog=Café"
        For Each lAlgorithm As Encryption.Algorithm In [Enum].GetValues(GetType(Encryption.Algorithm))
            ' MelrevoPro starts from a random character: try it several times.
            For lTry As Integer = 1 To 20
                Dim lEncrypted As String = Encryption.Encrypt(cText, lAlgorithm)
                Assert.NotEqual(cText, lEncrypted)
                Assert.Equal(cText, Encryption.Decrypt(lEncrypted, lAlgorithm))
            Next
        Next
    End Sub

    <Fact>
    Public Sub MelrevoProGivesBackTextThatIsNotItsBase64()
        Assert.Equal("Data Source=clinic", Encryption.Decrypt("Data Source=clinic"))
    End Sub

End Class
