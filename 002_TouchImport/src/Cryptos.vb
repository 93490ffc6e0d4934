Imports System.Text
Imports System.Security.Cryptography
Imports System.IO

''' <summary>
''' Converts text to and from Base64 TripleDES ciphertext with a fixed IV and either the built-in
''' key or one given by the caller, and also builds MD5-based strings.
''' </summary>
Public Class Cryptos

    Private tdesKey As Byte() = System.Text.Encoding.ASCII.GetBytes("PLACEHOLDER_KEY_24_BYTES")
    Private tdesIV As Byte() = System.Text.Encoding.ASCII.GetBytes("PLCHLDIV")

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The key is the string's ASCII bytes; TripleDES accepts only 16- or 24-byte keys, so other
    ''' lengths make Encrypt and Decrypt fail and return "".
    ''' </summary>
    Public Sub New(ByVal strKey As String)
        tdesKey = System.Text.Encoding.ASCII.GetBytes(strKey)
    End Sub

    ''' <summary>
    ''' Converts UTF-8 bytes to ciphertext and then to Base64, or returns "" on any failure.
    ''' FlushFinalBlock adds padding, so 5 bytes of text give 8 ciphertext bytes and 12 Base64
    ''' characters.
    ''' </summary>
    Function Encrypt(ByVal plainText As String) As String

        Try
            Dim UTF8Enc As UTF8Encoding = New UTF8Encoding()
            Dim clearData As Byte() = UTF8Enc.GetBytes(plainText)
            Dim alg As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider()
            Dim tdesEncrypto As ICryptoTransform = alg.CreateEncryptor(tdesKey, tdesIV)
            Dim memStream As MemoryStream = New MemoryStream()
            Dim crStream As CryptoStream = New CryptoStream(memStream, tdesEncrypto, CryptoStreamMode.Write)

            crStream.Write(clearData, 0, clearData.Length)
            crStream.FlushFinalBlock()

            memStream.Position = 0
            Dim base64(memStream.Length - 1) As Byte

            memStream.Read(base64, 0, memStream.Length)
            crStream.Close()

            Encrypt = Convert.ToBase64String(base64)

        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Base64 decoding runs before the Try, so invalid Base64 throws to the caller; a wrong key or
    ''' bad padding returns "".
    ''' </summary>
    Function Decrypt(ByVal base64Text As String) As String

        Dim encryptedData As Byte() = Convert.FromBase64String(base64Text)

        Try

            Dim UTF8Enc As UTF8Encoding = New UTF8Encoding()
            Dim alg As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider()
            Dim tdesDecrypto As ICryptoTransform = alg.CreateDecryptor(tdesKey, tdesIV)
            Dim memStream As MemoryStream = New MemoryStream()
            Dim cdStream As CryptoStream = New CryptoStream(memStream, tdesDecrypto, CryptoStreamMode.Write)

            cdStream.Write(encryptedData, 0, encryptedData.Length)
            cdStream.FlushFinalBlock()

            memStream.Position = 0

            Dim decryptedData As Byte() = New Byte(memStream.Length - 1) {}
            memStream.Read(decryptedData, 0, memStream.Length)

            cdStream.Close()

            Dim UTF8Dec As UTF8Encoding = New UTF8Encoding()
            Return UTF8Dec.GetString(decryptedData)

        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Trimming and lowercasing come first, so "Abc " and "abc" hash alike; the 16-byte MD5 of the
    ''' UTF-16 bytes always gives 24 Base64 characters.
    ''' </summary>
    Function GenerateMD5(ByVal SourceText As String) As String

        Dim UE As New UnicodeEncoding()
        Dim ByteSource As Byte() = UE.GetBytes(SourceText.Trim.ToLower)
        Dim Md5 As New MD5CryptoServiceProvider()
        Dim ByteHash As Byte() = Md5.ComputeHash(ByteSource)
        Dim strHash As String = Convert.ToBase64String(ByteHash)

        Return strHash

    End Function

    Function GenerateDailyPassword() As String

        Dim b As Byte
        Dim lngSet As String
        Dim i As Integer
        Dim strDate As String

        lngSet = "ABCDEFGHJKLMNPQRSTUVWXYZ0123456789"

        strDate = Format(Date.Now, "yyMMdd00ddMMyy")

        Dim UE As New UnicodeEncoding()
        Dim ByteSource As Byte() = UE.GetBytes(strDate.Trim.ToLower)
        Dim Md5 As New MD5CryptoServiceProvider()
        Dim ByteHash As Byte() = Md5.ComputeHash(ByteSource)
        strDate = ""


        For i = 0 To ByteHash.Length - 1

            b = Math.Abs(ByteHash(i))

            ' Reduces each byte into 1 to 34 as a position in lngSet, e.g. 200 becomes 30, which
            ' selects "5"; a zero byte is mapped to 1.
            While b > 34
                b -= 34
            End While

            If b <= 0 Then b = 1

            strDate = strDate & Mid(lngSet, b, 1)

        Next

        Return strDate

    End Function

End Class
