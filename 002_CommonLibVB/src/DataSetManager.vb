''' <summary>
''' Loads and saves a DataSet as XML kept in CryptEngine's compressed and encrypted format, either
''' from a file or from an in-memory byte array. Read decrypts and decompresses before calling
''' ReadXml, and Write serialises with WriteXml before compressing and encrypting to the file. Every
''' failure shows a message box and is then rethrown wrapped around the original exception.
''' </summary>
Public Class DataSetManager
    Shared Sub Read(ByRef ds As DataSet, ByVal nome_file As String)
        Try
            Dim b() As Byte = CryptEngine.Decrypt_Decompress_File_To_ByteArray(nome_file)
            Dim mem_stream As System.IO.MemoryStream = New System.IO.MemoryStream(b)
            ' ReadXml adds to whatever ds already holds, so to load fresh data the caller must
            ' clear ds first.
            ds.ReadXml(mem_stream)
        Catch ex As Exception
            MsgBox("Errore durante la lettura del file " & nome_file, MsgBoxStyle.Critical, "System")
            Throw New Exception("read error", ex)
        End Try
    End Sub

    Shared Sub Read(ByRef ds As DataSet, ByVal byte_array() As Byte)
        Try
            Dim b() As Byte = CryptEngine.Decrypt_Decompress_ByteArray_To_ByteArray(byte_array)
            Dim mem_stream As System.IO.MemoryStream = New System.IO.MemoryStream(b)
            ds.ReadXml(mem_stream)
        Catch ex As Exception
            MsgBox("Errore durante la lettura del contenuto del file di risorse", MsgBoxStyle.Critical, "System")
            Throw New Exception("read error", ex)
        End Try
    End Sub

    Shared Sub Write(ByRef ds As DataSet, ByVal nome_file As String, ByVal save_decrypted_file As Boolean)
        Try
            Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()
            ds.WriteXml(ms)
            CryptEngine.Compress_Encrypt_ByteArray_To_File(ms.ToArray(), nome_file)
            If save_decrypted_file Then
                ' This writes a plain copy beside nome_file with an .xml extension and may ask
                ' before overwriting; its failures show their own box and return False rather than
                ' throwing.
                CryptEngine.DecryptFile(nome_file, "")
            End If
        Catch ex As Exception
            MsgBox("Errore durante la scrittura del file " & nome_file, MsgBoxStyle.Critical, "System")
            Throw New Exception("write error", ex)
        End Try
    End Sub

End Class
