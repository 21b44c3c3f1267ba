Imports System.Security.Cryptography
Imports System.Text

Public Class MD5Helper
    ' 128 bit di codice
    Public Shared Function GenerateHashCode(ByteSourceData As Byte()) As String
        ' Create a new instance of the MD5CryptoServiceProvider object.
        '----------------------
        Dim Md5Hasher As New MD5CryptoServiceProvider()
        ' Compute the hash.
        '------------------------------------------------------
        ' base64 può contenere i caratteri seguenti: '-','_','.','+','/','=','\' e generare
        ' problemi nei nomi dei file
        Return Convert.ToBase64String(Md5Hasher.ComputeHash(ByteSourceData))
    End Function
    Public Shared Function GenerateHashCode(SourceText As String) As String
        ' Create a new instance of the UnicodeEncoding class to
        ' convert the string into an array of Unicode bytes.
        '--------------------------------------------------------
        Dim ByteSourceData As Byte() = New UnicodeEncoding().GetBytes(SourceText)
        Dim Md5Hasher As New MD5CryptoServiceProvider()
        ' Compute the hash.
        '------------------------------------------------------
        ' base64 può contenere i caratteri seguenti: '-','_','.','+','/','=','\' e generare
        ' problemi nei nomi dei file
        Return Convert.ToBase64String(Md5Hasher.ComputeHash(ByteSourceData))
    End Function

    ' difficilmente usabile come nomi di file la codifica esadecimale produce
    ' caratteri OK-nomi_file
    Public Shared Function GenerateHashCodeHEX(SourceText As String) As String
        ' Create a new instance of the UnicodeEncoding class to
        ' convert the string into an array of Unicode bytes.
        '--------------------------------------------------------
        Dim ByteSourceData As Byte() = New UnicodeEncoding().GetBytes(SourceText)
        Dim Md5Hasher As New MD5CryptoServiceProvider()
        ' Compute the hash.
        '------------------------------------------------------
        ' la codifica esadecimale evita i problemi di base64 nei nomi dei file
        Return BitConverter.ToString(Md5Hasher.ComputeHash(ByteSourceData)).Replace("-", "").ToUpper()
    End Function
    ' difficilmente usabile come nomi di file la codifica esadecimale produce
    ' caratteri OK-nomi_file
    Public Shared Function GenerateHashCodeHEX(ByteSourceData As Byte()) As String
        ' Create a new instance of the MD5CryptoServiceProvider object.
        '----------------------
        Dim Md5Hasher As New MD5CryptoServiceProvider()
        ' Compute the hash.
        '------------------------------------------------------
        ' la codifica esadecimale evita i problemi di base64 nei nomi dei file
        Return BitConverter.ToString(Md5Hasher.ComputeHash(ByteSourceData)).Replace("-", "").ToUpper()
    End Function

    ' 32 bit di codice
    Public Shared Function GenerateShortHashCode(ByVal c As String) As String
        ' riduciamo la stringa lasciando la parte significativa
        If (c.Length > 16) Then
            c = c.Substring(2, c.Length - 6)
        End If
        Dim c1 As String = GenerateHashCodeHEX(c)
        Return c1.Substring(8, 8).ToUpper()
    End Function

    ' 40 bit di codice
    Public Shared Function GenerateShortHashCode10(ByVal c As String) As String
        ' riduciamo la stringa lasciando la parte significativa
        If (c.Length > 16) Then
            c = c.Substring(2, c.Length - 4)
        End If
        Dim c1 As String = GenerateHashCodeHEX(c)
        Return c1.Substring(4, 10).ToUpper()
    End Function

End Class
