Option Strict Off
Option Explicit On

Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
''' <summary>
''' Converts strings to and from encrypted text with one of three Algorithm values chosen through
''' Encrypt and Decrypt. Melrevo and MelrevoRijndael both end in the RijndaelManaged pair.
''' MelrevoPro works on characters instead: a random lead character seeds an XOR chain, the tail is
''' reversed, pairs are swapped by the lead character's bits, and the result is base64 encoded.
''' </summary>
Public Class Encryption
    ''' <summary>
    ''' The key and the initialization vector are shared by MelrevoRijndaelEncrypt and
    ''' MelrevoRijndaelDecrypt, so altering either makes every value encrypted earlier unreadable.
    ''' </summary>
    Private Shared ReadOnly _RijndaelInitializationVector As Byte() = {&H0, &H0, _
                                                                       &H0, &H0, _
                                                                       &H0, &H0, _
                                                                       &H0, &H0, _
                                                                       &H0, &H0, _
                                                                       &H0, &H0, _
                                                                       &H0, &H0, _
                                                                       &H0, &H0}
    Private Shared ReadOnly _RijndaelKey As Byte() = {&H0, &H0, _
                                                         &H0, &H0, _
                                                         &H0, &H0, _
                                                         &H0, &H0, _
                                                         &H0, &H0, _
                                                         &H0, &H0, _
                                                         &H0, &H0, _
                                                         &H0, &H0, _
                                                         &H0, &H0, _
                                                         &H0, &H0, _
                                                         &H0, &H0, _
                                                         &H0, &H0, _
                                                         &H0, &H0, _
                                                         &H0, &H0, _
                                                         &H0, &H0, _
                                                         &H0, &H0}

    ''' <summary>
    ''' Melrevo and MelrevoRijndael give the same output, since fMelrevoEncrypt forwards to
    ''' MelrevoRijndaelEncrypt.
    ''' </summary>
    Enum Algorithm
        MelrevoPro
        Melrevo
        MelrevoRijndael
    End Enum


    ''' <summary>
    ''' Keeps character 1 and uses its code as an 8-bit mask over the character pairs (2,3), (4,5)
    ''' and so on. Bit k decides whether the k-th pair in each run of eight is swapped; for example,
    ''' a lead code of 5 swaps pairs 1 and 3 and keeps pair 2. The lead character never changes, so
    ''' applying the function twice restores the input, which is how fMelrevoProDecrypt undoes it.
    ''' </summary>
    Private Shared Function fMelrevoProSubCrypt(ByVal vInn As String) As String
        Dim j, i, s As Integer
        Dim a, sOut As String

        a = vInn
        sOut = Left(a, 1)
        s = Asc(sOut)

        i = 2
        While i < Len(a)
            j = 1
            For k = 1 To 8
                If i >= Len(a) Then Exit While
                If (s And j) Then
                    sOut = sOut & Mid(a, i + 1, 1) & Mid(a, i, 1)
                Else
                    sOut = sOut & Mid(a, i, 1) & Mid(a, i + 1, 1)
                End If
                j = j * 2
                i = i + 2
            Next
        End While

        ' For an even length the last character has no partner and is appended unchanged. For
        ' example, length 6 pairs 2-3 and 4-5, leaving i = 6.
        If i = Len(a) Then sOut = sOut & Right(a, 1)
        fMelrevoProSubCrypt = sOut
    End Function


    ''' <summary>
    ''' Maps one character of the standard base64 alphabet to its 6-bit value (A=0, a=26, 0=52, + is
    ''' 62, / is 63) and returns -1 for anything else, which callers treat as invalid input.
    ''' </summary>
    Private Shared Function fBase64Sub(ByVal vInn As String) As Integer

        If Asc(vInn) >= Asc("A") And Asc(vInn) <= Asc("Z") Then
            fBase64Sub = Asc(vInn) - Asc("A")
        ElseIf Asc(vInn) >= Asc("a") And Asc(vInn) <= Asc("z") Then
            fBase64Sub = Asc(vInn) - Asc("a") + 26
        ElseIf Asc(vInn) >= Asc("0") And Asc(vInn) <= Asc("9") Then
            fBase64Sub = Asc(vInn) - Asc("0") + 52
        ElseIf vInn = "+" Then
            fBase64Sub = 62
        ElseIf vInn = "/" Then
            fBase64Sub = 63
        Else
            fBase64Sub = -1
            Exit Function
        End If

    End Function


    ''' <summary>
    ''' Decodes base64 four characters at a time into up to three characters built with Chr. It
    ''' returns an empty string for any character outside the alphabet, an '=' in either of a
    ''' group's first two positions, or a group that ends before its third character.
    ''' </summary>
    Private Shared Function fFraBase64(ByVal vInn As String) As String

        Dim g1, g2, g3, g4 As Integer
        Dim aa, bb, cc As Integer
        '
        fFraBase64 = ""

        ' g1 is the 1-based read position, and cc, bb and aa collect the first, second and third
        ' output byte of the current group.
        g1 = 1
        While g1 <= Len(vInn)
            '
            If g1 < Len(vInn) Then
                If Mid(vInn, g1, 1) = "=" Then
                    Return String.Empty
                End If
                g2 = fBase64Sub(Mid(vInn, g1, 1))
                If g2 < 0 Then
                    Return String.Empty
                End If
                cc = g2 * 4
                g1 = g1 + 1
            Else
                Return String.Empty
            End If
            '
            If g1 < Len(vInn) Then
                If Mid(vInn, g1, 1) = "=" Then
                    Return String.Empty
                End If
                g2 = fBase64Sub(Mid(vInn, g1, 1))
                If g2 < 0 Then
                    Return String.Empty
                End If
                cc = cc + g2 \ 16
                bb = (g2 And 15) * 16
                g1 = g1 + 1
            Else
                Return String.Empty
            End If

            If g1 < Len(vInn) Then
                If Mid(vInn, g1, 1) <> "=" Then
                    g2 = fBase64Sub(Mid(vInn, g1, 1))
                    If g2 < 0 Then
                        Return String.Empty
                    End If
                    bb = bb + g2 \ 4
                    aa = (g2 And 3) * 64
                Else
                    ' An '=' in the third position marks a one-byte group, so both later bytes are
                    ' flagged with -1 and skipped at output.
                    bb = -1
                    aa = -1
                End If
                g1 = g1 + 1
            Else
                Return String.Empty
            End If

            ' The fourth character may be absent at the very end of the input, and the group is
            ' then still emitted with three characters.
            If g1 <= Len(vInn) Then
                If Mid(vInn, g1, 1) <> "=" Then
                    g2 = fBase64Sub(Mid(vInn, g1, 1))
                    If g2 < 0 Then
                        Return String.Empty
                    End If
                    aa = aa + g2
                Else
                    aa = -1
                End If
                g1 = g1 + 1
            End If

            ' Worked example: in "QQ==", Q is 16, so cc = 64 + 16 \ 16 = 65 while bb and aa become
            ' -1, producing Chr(65), "A". Chr maps codes above 127 through the current ANSI code
            ' page, matching the GetEncoding call in fMelrevoProEncrypt.
            fFraBase64 = fFraBase64 & Chr(cc)
            If bb >= 0 Then
                fFraBase64 = fFraBase64 & Chr(bb)
                If aa >= 0 Then
                    fFraBase64 = fFraBase64 & Chr(aa)
                End If
            End If
        End While
    End Function


    'Encrypts vInn using the MelrevoPro algorithm
    Public Shared Function fMelrevoProEncrypt(ByVal vInn As String) As String

        'nothing equals nothing
        If vInn = "" Then
            fMelrevoProEncrypt = vInn
            Exit Function
        End If

        'nonsense
        Dim enc As String
        ' The random lead character has a code from 1 to 255 and seeds the chain. The same input
        ' therefore encrypts to different text on each call yet still decrypts, because the lead
        ' character travels in the output.
        enc = Chr(Int(Rnd() * 255 + 1))

        'encryption
        For i = 1 To Len(vInn) : enc = enc & Chr(((Asc(Mid(vInn, i, 1)) Xor Asc(Mid(enc, i, 1))) + (i Mod 3)) And 255) : Next

        ' The loop above made character i+1 equal to (input i XOR character i) + (i Mod 3), masked
        ' to a byte, so each output character depends on the one before it. The reversal leaves
        ' the lead character in front so fMelrevoProSubCrypt can read it as its mask.
        enc = Left(enc, 1) & StrReverse(Right(enc, Len(enc) - 1))
        fMelrevoProEncrypt = fMelrevoProSubCrypt(enc)

        'Base64 Translation
        Dim base As Byte() = System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(fMelrevoProEncrypt.ToCharArray())
        ' Characters become bytes through the current ANSI code page before base64 encoding, and
        ' fFraBase64 reverses this with Chr, so both sides need the same code page.
        fMelrevoProEncrypt = Convert.ToBase64String(base)

    End Function

    'Decrypts vInn using the MelrevoPro algorithm
    Public Shared Function fMelrevoProDecrypt(ByVal vInn As String) As String
        Dim i As Integer
        Dim s As String = String.Empty
        Dim t As String = String.Empty

        'Base64 Translation
        s = fFraBase64(vInn)
        ' Invalid or empty base64 makes fFraBase64 return an empty string, and the input is then
        ' handed back unchanged instead of decrypted.
        If s = "" Then
            fMelrevoProDecrypt = vInn
            Exit Function
        End If

        'decrypt
        s = fMelrevoProSubCrypt(s)
        s = Left(s, 1) & StrReverse(Right(s, Len(s) - 1))

        ' Undoes the chain: plain character i is character i XOR ((character i+1 minus i Mod 3)
        ' And 255). For example, with i = 1, lead code 200 and next code 66, the mask is 65 and
        ' the result is 200 XOR 65 = 137. The And 255 wraps a negative difference, so 0 - 1
        ' becomes 255, and the output is one character shorter than s.
        For i = 1 To Len(s) - 1 : t = t & Chr(Asc(Mid(s, i, 1)) Xor (Asc(Mid(s, i + 1, 1)) - i Mod 3) And 255) : Next

        fMelrevoProDecrypt = t
    End Function

    'Encrypts vText with obsolete algorithm
    Public Shared Function fMelrevoEncrypt(ByVal vText As String) As String
        'Now use the Rijndael Challenger
        Return MelrevoRijndaelEncrypt(vText)
    End Function

    'Decrypts vText with obsolete algorithm
    Public Shared Function fMelrevoDecrypt(ByVal vText As String) As String
        'Now use the Rijndael Challenger
        Return MelrevoRijndaelDecrypt(vText)
    End Function

    'Encrypts vText with the new RijndaelManaged algorithm
    Public Shared Function MelrevoRijndaelEncrypt(ByVal vText As String) As String
        ' RijndaelManaged runs with its default CBC mode and PKCS7 padding. The text becomes UTF-8
        ' bytes, and the cipher bytes are returned as base64.
        Dim rijndael As New RijndaelManaged()
        Dim rijndaelEncryptor As ICryptoTransform = rijndael.CreateEncryptor(_RijndaelKey, _RijndaelInitializationVector)
        Dim plainString As Byte() = System.Text.Encoding.UTF8.GetBytes(vText)

        Using encryptedStream As New MemoryStream()
            Using encrypter As New CryptoStream(encryptedStream, rijndaelEncryptor, CryptoStreamMode.Write)
                'Encrypt the data
                encrypter.Write(plainString, 0, plainString.Length)
                ' FlushFinalBlock writes the padded last block into the memory stream before
                ' ToArray reads it.
                encrypter.FlushFinalBlock()
            End Using

            'Then convert the data to identify the stream back to the user
            Return Convert.ToBase64String(encryptedStream.ToArray())
        End Using
    End Function

    'Decrypts vText with the new RijndaelManaged algorithm
    Public Shared Function MelrevoRijndaelDecrypt(ByVal vText As String) As String
        Dim rijndael As New RijndaelManaged()
        Dim rijndaelDecryptor As ICryptoTransform = rijndael.CreateDecryptor(_RijndaelKey, _RijndaelInitializationVector)
        ' Non-base64 input makes FromBase64String throw, and mismatched or corrupted data can make
        ' FlushFinalBlock throw. Neither is caught here, and
        ' ConnectionHelper.DecryptConnectionString catches both.
        Dim encryptedData As Byte() = Convert.FromBase64String(vText)
        Using decryptedStream As New MemoryStream()
            Using decrypter As New CryptoStream(decryptedStream, rijndaelDecryptor, CryptoStreamMode.Write)
                decrypter.Write(encryptedData, 0, encryptedData.Length)
                decrypter.FlushFinalBlock()
            End Using
            Return System.Text.Encoding.UTF8.GetString(decryptedStream.ToArray())
        End Using
    End Function

    'Encrypts vText with the specified Algorithm
    Public Shared Function Encrypt(ByVal stringToEncrypt As String, Optional ByVal algorithm As Algorithm = Algorithm.MelrevoPro) As String
        ' When the algorithm is omitted, MelrevoPro is used rather than Rijndael, and a value
        ' outside the enum returns the input unchanged.
        Select Case algorithm
            Case Algorithm.MelrevoPro : Return fMelrevoProEncrypt(stringToEncrypt)
            Case Algorithm.Melrevo : Return fMelrevoEncrypt(stringToEncrypt)
            Case Algorithm.MelrevoRijndael : Return MelrevoRijndaelEncrypt(stringToEncrypt)
            Case Else : Return stringToEncrypt
        End Select
    End Function

    'Decrypts vText with the specified Algorithm
    Public Shared Function Decrypt(ByVal stringToDecrypt As String, Optional ByVal algorithm As Algorithm = Algorithm.MelrevoPro) As String
        ' Decrypt needs the same Algorithm used to encrypt. The default MelrevoPro returns its
        ' input unchanged when that input is not valid base64.
        Select Case algorithm
            Case Algorithm.MelrevoPro : Return fMelrevoProDecrypt(stringToDecrypt)
            Case Algorithm.Melrevo : Return fMelrevoDecrypt(stringToDecrypt)
            Case Algorithm.MelrevoRijndael : Return MelrevoRijndaelDecrypt(stringToDecrypt)
            Case Else : Return stringToDecrypt
        End Select
    End Function

End Class
