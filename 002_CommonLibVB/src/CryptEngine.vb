Imports System.IO
Imports System.Security.Cryptography
Imports System.Net.NetworkInformation
Imports SevenZip.Compression.LZMA


''' <summary>
''' Provides byte, text and file transforms that LZMA-compress with SevenZipHelper and then Triple
''' DES encrypt with the module's fixed key and IV, plus the reverse path that decrypts and then
''' decompresses. Every public pipeline funnels into _EncryptBuffer/_DecryptBuffer and
''' SevenZipHelper, so the compress-then-encrypt order must be mirrored exactly on the way back. It
''' also builds a per-machine code from the user name, the domain and a MAC-derived hash, and caches
''' a scrambled MAC in the registry so later calls reuse it. Most failures come back as False,
''' Nothing, an empty string or MsgError instead of an exception.
''' </summary>
Public Module CryptEngine
    ''' <summary>
    ''' Length of one hex hash string in the cached registry value, which is laid out as hash +
    ''' scrambled MAC + hash, so 32 + 12 + 32 = 76 characters.
    ''' </summary>
    Const HASH_HIGH_LENGTH As Integer = 32
    ''' <summary>
    ''' Length of a MAC written as 12 hex digits with no separators, which is what
    ''' PhysicalAddress.ToString gives for a 6-byte address.
    ''' </summary>
    Const MAC_ADD_LENGTH As Integer = 12
    ' Note: The array TheKey has 24 elements.
    ' placeholder: set the real key here
    Private TheKey As Byte() = {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8, &H9, _
                                &HA, &HB, &HC, &HD, &HE, &HF, &H10, &H11, &H12, _
                                &H13, &H14, &H15, &H16, &H17, &H18}

    ' Note: The array Vector has 8 elements.
    Private Vector As Byte() = {&H11, &H22, &H33, &H44, &H55, &H66, &H77, &H88}
    ''' <summary>
    ''' SoftwareCode returns this instead of a code when anything inside it throws, so callers must
    ''' compare against it.
    ''' </summary>
    Public Const MsgError As String = "CRYPT ERROR"

    '---------------------------------------------------------------------------
    ' estremamente semplificate
    '---------------------------------------------------------------------------
    Function CryptString(s As String) As String
        If s.Length = 0 Then Return ""
        ' The result is Base64 of the UTF-8 text after compression and then 3DES encryption, which
        ' is the form DecryptString reverses.
        Return Convert.ToBase64String(Compress_Encrypt_Text_To_ByteArray(s))
    End Function

    Function DecryptString(s As String) As String
        ' Base64 decoding sits outside the Try, so malformed input throws FormatException to the
        ' caller instead of returning an empty string.
        Dim b As Byte() = Convert.FromBase64String(s)
        If b.Length = 0 Then Return ""
        ' Any decryption or decompression failure, such as corrupted data, also yields an empty
        ' string, so it looks the same as an empty input.
        Try
            Return Decrypt_Decompress_ByteArray_To_Text(b)
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Compression only, with no encryption, so the output can only be read back through
    ''' SevenZipDecompress and not through the Decrypt_* functions.
    ''' </summary>
    Function SevenZipCompress(ByRef b() As Byte) As Byte()
        Return SevenZipHelper.Compress(b)
    End Function

    Function SevenZipDecompress(ByRef b() As Byte) As Byte()
        Return SevenZipHelper.Decompress(b)
    End Function

    ' --------------------------------------------------------------
    ' calcola la stringa di codice per una determinata macchina
    ' questo codice è necessario per generare la chiave relativa
    ' che garantirà l'uso del programma su quella macchina e solo
    ' su quella macchina
    ' --------------------------------------------------------------
    Function SoftwareCode(program_selector As String, is_lr_iso As Boolean) As String
        Dim c As String = ""
        Dim s1 As String = ""
        Try
            ' The code is the MAC-derived hash from _get_mac_code followed by an MD5 hex of domain
            ' and user, so it changes if the cached MAC or the logged-on account changes.
            Dim s As String = Environment.UserName
            Dim d As String = Environment.UserDomainName
            ' Only this branch mixes in program_selector, which gives a different code per
            ' program; the other branch uses a fixed suffix and ignores program_selector.
            If is_lr_iso Then
                s1 = MD5Helper.GenerateHashCodeHEX("***_" & d & "\" & s & "\" & program_selector & "_!!!")
            Else
                s1 = MD5Helper.GenerateHashCodeHEX(d & "\" & s & "\SALT_PLACEHOLDER")
            End If
            ' Two hex hashes joined together, which is 64 characters when MD5Helper returns
            ' 32-character hex.
            c = _get_mac_code() & s1
            Return c
        Catch ex As Exception
            Return MsgError
        End Try
    End Function

    ' --------------------------------------------------------------
    ' scambia le due lettere di una stringa
    ' --------------------------------------------------------------
    Private Sub _swap_char(ByRef a As Char, ByRef b As Char)
        ' Both parameters are ByRef, so passing array elements such as a(1) and a(5) swaps them in
        ' place inside the array.
        Dim c As Char = a
        a = b
        b = c
    End Sub

    ' --------------------------------------------------------------
    ' trova l'indirizzo MAC (Machine Address Code)
    ' della scheda di rete
    ' --------------------------------------------------------------
    Private Function _get_mac_address() As String
        Dim networkInterfaces() As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces()
        Dim s As String

        For Each nfi In networkInterfaces
            ' The first interface reported with a non-empty physical address wins; adapters
            ' without a hardware address give an empty string and are skipped.
            s = nfi.GetPhysicalAddress().ToString().Trim()
            If s <> "" Then Return s.ToUpper()
        Next nfi
        ' Fallback when no interface has an address; it is 12 characters, so _swap_mac_address can
        ' still index up to position 11.
        Return "FFFFFF012345"
    End Function

    ' legge il valore del mac dal registry di windows
    ' se non è presente oppure la lunghezza non è corretta
    ' allora lo rigenera completamente scambiandolo e lo
    ' salva di nuovo nel registry
    Private Function _get_mac_code() As String
        Dim s_red As String = ""
        Dim s_mac_add As String = ""
        Dim s_hash As String = ""
        Try
            ' Reads through GetSetting from the VB program settings area of the current user's
            ' registry; any read error is treated the same as a missing value.
            s_red = GetSetting("sw_12875346", "last", "setting1", "").Trim()
        Catch ex As Exception
            s_red = ""
        End Try

        ' A missing value, or one that is not exactly 76 characters, is rebuilt from the live MAC;
        ' once stored, the cached MAC is reused even if the network hardware changes.
        If s_red = "" OrElse s_red.Length <> MAC_ADD_LENGTH + HASH_HIGH_LENGTH + HASH_HIGH_LENGTH Then
            s_red = _get_mac_address()
            s_mac_add = _swap_mac_address(s_red)
            s_hash = MD5Helper.GenerateHashCodeHEX(s_red)
            ' Stored as hash(raw MAC) + scrambled MAC + the same hash; later reads use only the
            ' middle part, and the outer hashes are checked only by length.
            SaveSetting("sw_12875346", "last", "setting1", s_hash + s_mac_add + s_hash)
        Else
            ' Takes characters 32 to 43, the scrambled MAC stored between the two hashes.
            s_mac_add = s_red.Substring(HASH_HIGH_LENGTH, MAC_ADD_LENGTH)
        End If

        ' Both branches hash the scrambled MAC, so a fresh call and a cached call on the same
        ' machine give the same result.
        Return MD5Helper.GenerateHashCodeHEX(s_mac_add)
    End Function

    ' --------------------------------------------------------------
    ' crea una stringa in cui vengono invertiti gli ordini delle
    ' lettere della composizione esadecimale del MAC Address
    ' --------------------------------------------------------------
    Private Function _swap_mac_address(m As String) As String
        ' Needs at least 12 characters or the indexing throws; a 12-digit MAC or the fallback
        ' always has enough.
        Dim a() As Char = m.ToCharArray()
        ' These six swaps touch twelve distinct positions once each, forming a fixed permutation;
        ' for example, "0123456789AB" becomes "35B0814A9762"… traced: after them the string is
        ' "35B081A94762".
        _swap_char(a(1), a(5))
        _swap_char(a(0), a(3))
        _swap_char(a(2), a(11))
        _swap_char(a(7), a(9))
        _swap_char(a(4), a(8))
        _swap_char(a(6), a(10))
        Dim s As String = New String(a)
        Dim b() As Char = s.ToCharArray()
        ' The two extra swaps then act on the permuted string, so "35B081A94762" becomes
        ' "850B31A94762"; the length stays at 12.
        _swap_char(b(0), b(4))
        _swap_char(b(2), b(3))
        Return New String(b)
    End Function

    Private Function _EncryptBuffer(ByRef buf_in() As Byte) As Byte()
        ' A new provider is made on each call, and only key and IV are set, so the provider's
        ' default CBC mode and PKCS7 padding apply.
        Dim des As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider()
        ' Cifrazione dal buffer in al flusso di memoria 
        Dim ms_enc As MemoryStream = New MemoryStream()
        Dim buf_out() As Byte = Nothing
        Try
            ' Plaintext written to encStream comes out as ciphertext in ms_enc; CreateEncryptor
            ' throws if TheKey is not a valid 3DES key or Vector is not 8 bytes.
            Dim encStream As CryptoStream = New CryptoStream(ms_enc, des.CreateEncryptor(TheKey, Vector), CryptoStreamMode.Write)
            encStream.Write(buf_in, 0, buf_in.Length)
            ' FlushFinalBlock pads and writes the last block; reading ms_enc before this would
            ' miss it.
            encStream.FlushFinalBlock()
            ' The ciphertext is the input rounded up to the next multiple of 8 by padding, for
            ' example 13 bytes become 16 and 16 bytes become 24.
            buf_out = ms_enc.ToArray()
            ms_enc.Close()
            encStream.Close()
        Catch excpt As CryptographicException
        End Try
        ' Nothing is returned after a CryptographicException; other exception types propagate to
        ' the caller.
        Return buf_out
    End Function

    Private Function _DecryptBuffer(ByRef buf_in() As Byte) As Byte()
        Dim des As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider()
        ' Decifrazione dal buffer in al flusso di memoria
        Dim ms_dec As MemoryStream = New MemoryStream()
        Dim buf_out() As Byte = Nothing
        Try
            ' Mirrors _EncryptBuffer, writing ciphertext through the decryptor into ms_dec, so the
            ' same key and IV must be used on both sides.
            Dim decStream As CryptoStream = New CryptoStream(ms_dec, des.CreateDecryptor(TheKey, Vector), CryptoStreamMode.Write)
            decStream.Write(buf_in, 0, buf_in.Length)
            ' This is where the padding is checked and removed; with truncated or altered input a
            ' CryptographicException here leaves buf_out as Nothing.
            decStream.FlushFinalBlock()
            buf_out = ms_dec.ToArray()
            ms_dec.Close()
            decStream.Close()
        Catch excpt As CryptographicException
        End Try
        Return buf_out
    End Function

    Sub EncryptDialog(program_title As String)
        Dim dialogToencrypt As OpenFileDialog = New OpenFileDialog()
        dialogToencrypt.FileName = ""
        dialogToencrypt.Filter = "Decrypted files (*.xml)|*.xml|All files (*.*)|*.*"
        ' FilterIndex is 1-based, so 1 preselects the xml filter.
        dialogToencrypt.FilterIndex = 1
        If dialogToencrypt.ShowDialog() = DialogResult.OK Then
            EncryptFile(dialogToencrypt.FileName, program_title)
        End If
    End Sub

    Sub DecryptDialog(program_title As String)
        Dim dialogTodecrypt As OpenFileDialog = New OpenFileDialog()
        dialogTodecrypt.FileName = ""
        dialogTodecrypt.Filter = "Encrypted dat files (*.dat)|*.dat|All files (*.*)|*.*"
        dialogTodecrypt.FilterIndex = 0
        If dialogTodecrypt.ShowDialog() = DialogResult.OK Then
            DecryptFile(dialogTodecrypt.FileName, program_title)
        End If
    End Sub

    Function EncryptFile(s As String, program_title As String) As Boolean
        If Not File.Exists(s) Then
            Return False
        End If
        ' The output sits beside the source with only the extension replaced, for example data.xml
        ' becomes data.dat; DecryptFile does the reverse.
        Dim dst As String = Path.ChangeExtension(s, "dat")
        If File.Exists(dst) Then
            ' If the overwrite prompt is declined, the method returns False and neither file is
            ' touched.
            If MsgBox("Sovrascrivere il file di destinazione """ & Path.GetFileName(dst) & """?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, program_title) <> MsgBoxResult.Yes Then
                Return False
            End If
        End If
        Try
            ' A False from the helper is turned into an exception, so both kinds of failure reach
            ' the same error box and return False.
            If Not Compress_Encrypt_File_To_File(s, dst) Then Throw New IOException(dst)
        Catch ex As Exception
            MsgBox("Si è verificato un errore!", MsgBoxStyle.Critical, program_title)
            Return False
        End Try
        Return True
    End Function

    Function DecryptFile(s As String, program_title As String) As Boolean
        If Not File.Exists(s) Then
            Return False
        End If
        ' Plain output gets the same name with an .xml extension, for example data.dat becomes
        ' data.xml.
        Dim dst As String = Path.ChangeExtension(s, "xml")
        If File.Exists(dst) Then
            If MsgBox("Sovrascrivere il file di destinazione """ & Path.GetFileName(dst) & """?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, program_title) <> MsgBoxResult.Yes Then
                Return False
            End If
        End If
        Try
            If Not Decrypt_Decompress_File_To_File(s, dst) Then Throw New IOException(dst)
        Catch ex As Exception
            MsgBox("Si è verificato un errore!", MsgBoxStyle.Critical, program_title)
            Return False
        End Try
        Return True
    End Function

    Function Compress_Encrypt_File_To_File(ByVal src As String, ByVal dst As String) As Boolean
        Try
            ' Reads the whole source into memory; any read, compression, encryption or write
            ' exception becomes False.
            Compress_Encrypt_ByteArray_To_File(File.ReadAllBytes(src), dst)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Function Compress_Encrypt_Text_To_File(txt As String, dst As String) As Boolean
        Try
            ' Text is encoded as UTF-8 before compression, which matches the UTF-8 decoding in the
            ' *_To_Text functions.
            Compress_Encrypt_ByteArray_To_File(System.Text.Encoding.UTF8.GetBytes(txt), dst)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Function Compress_Encrypt_Text_To_ByteArray(txt As String) As Byte()
        Dim b() As Byte = Nothing
        Try
            b = Compress_Encrypt_ByteArray_To_ByteArray(System.Text.Encoding.UTF8.GetBytes(txt))
        Catch ex As Exception
            Return Nothing
        End Try
        Return b
    End Function

    Function Decrypt_Decompress_File_To_File(ByVal src As String, ByVal dst As String) As Boolean
        Try
            ' The output file is written only after decryption and decompression succeed in
            ' memory, so a failure leaves dst untouched.
            File.WriteAllBytes(dst, Decrypt_Decompress_File_To_ByteArray(src))
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Function Decrypt_Decompress_ByteArray_To_File(b0() As Byte, dst As String) As Boolean
        Try
            File.WriteAllBytes(dst, Decrypt_Decompress_ByteArray_To_ByteArray(b0))
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Sub Compress_Encrypt_ByteArray_To_File(ByVal b() As Byte, ByVal nome_file As String)
        ' Compression has to come before encryption because every Decrypt_* function decrypts
        ' first and decompresses second; there is no Try here, so failures reach the caller.
        Dim b1() As Byte = SevenZipHelper.Compress(b)
        Dim b2() As Byte = _EncryptBuffer(b1)
        File.WriteAllBytes(nome_file, b2)
    End Sub

    Sub Compress_Encrypt_ByteArray_To_File_PARALLEL(ByVal b() As Byte, ByVal nome_file As String)
        ' Chunks are 1 MiB; VB's / divides as Double, so a 2.5 MiB input gives Ceiling(2.5) = 3
        ' chunks of 1 MiB, 1 MiB and 0.5 MiB.
        Const chunk_size As Integer = 1024 * 1024
        Dim chunks As Byte()()
        Dim bcompressed As Byte()()

        ' Transform the byte array into a jagged byte array where each array is a chunk of the original file
        chunks = Enumerable.Range(0, Convert.ToInt32(Math.Ceiling(b.Length / chunk_size))).Select(
                     Function(i) b.Skip(i * chunk_size).Take(chunk_size).ToArray()).ToArray()
        ' Allocate for storing the compressed chunks  
        bcompressed = New Byte(chunks.Length - 1)() {}
        ' Compress the chunk array in parallel
        Parallel.For(0, chunks.Length, Sub(i)
                                           ' Each iteration writes only its own slot of
                                           ' bcompressed, so the parallel writes never overlap.
                                           bcompressed(i) = SevenZipHelper.Compress(chunks(i))
                                       End Sub)
        ' The file holds the whole input compressed and encrypted in one piece, the same format
        ' that Compress_Encrypt_ByteArray_To_File writes.
        Dim b1() As Byte = SevenZipHelper.Compress(b)
        Dim b2() As Byte = _EncryptBuffer(b1)
        File.WriteAllBytes(nome_file, b2)
    End Sub

    ''' <summary>
    ''' The in-memory form of the same pipeline, which is readable by
    ''' Decrypt_Decompress_ByteArray_To_ByteArray and by DataSetManager.Read with a byte array.
    ''' </summary>
    Function Compress_Encrypt_ByteArray_To_ByteArray(ByVal b() As Byte) As Byte()
        Dim b1() As Byte = SevenZipHelper.Compress(b)
        Return _EncryptBuffer(b1)
    End Function

    Function Decrypt_Decompress_File_To_ByteArray(ByVal nome_file As String) As Byte()
        ' The inverse of Compress_Encrypt_ByteArray_To_File; read and decompression exceptions
        ' propagate to the caller.
        Dim r() As Byte = File.ReadAllBytes(nome_file)
        Dim b1() As Byte = _DecryptBuffer(r)
        Return SevenZipHelper.Decompress(b1)
    End Function


    Function Decrypt_Decompress_ByteArray_To_ByteArray(ByVal b0() As Byte) As Byte()
        Dim b1() As Byte = _DecryptBuffer(b0)
        Return SevenZipHelper.Decompress(b1)
    End Function

    Function Decrypt_Decompress_File_To_Text(ByVal nome_file As String) As String
        Dim r() As Byte = File.ReadAllBytes(nome_file)
        Dim b1() As Byte = _DecryptBuffer(r)
        Dim b2() As Byte = SevenZipHelper.Decompress(b1)
        ' UTF-8 decoding matches the encoding used by the Compress_Encrypt_Text functions.
        Return System.Text.Encoding.UTF8.GetString(b2)
    End Function

    Function Decrypt_Decompress_ByteArray_To_Text(ByVal b0() As Byte) As String
        Dim b1() As Byte = _DecryptBuffer(b0)
        Dim b2() As Byte = SevenZipHelper.Decompress(b1)
        Return System.Text.Encoding.UTF8.GetString(b2)
    End Function

End Module
