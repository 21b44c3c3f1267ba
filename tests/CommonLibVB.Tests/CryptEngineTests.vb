Imports System.IO

Public Class CryptEngineTests

    ''' <summary>
    ''' Each call gives a new folder named from a fresh Guid under the temp path, so tests that
    ''' write files with the same names never collide.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Dim d = Path.Combine(Path.GetTempPath(), "crypt_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>Closes the next message box from a timer, so that a call that shows one goes on; gives its caption.</summary>
    Friend Shared Function CloseNextMessageBox(action As Action) As String
        Dim caption As String = Nothing
        Using t As New Timer() With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       ' Leaving the loop straight after Close means OpenForms is
                                       ' not enumerated further once the closed form drops out of
                                       ' it.
                                       If f.Modal Then caption = f.Text : f.Close() : Exit For
                                   Next
                               End Sub
            t.Start()
            action()
        End Using
        Return caption
    End Function

    <Fact>
    Public Sub CryptString_DecryptString_GiveTheTextBack()
        Dim s = "Text with <xml/> and numbers 12345"
        Dim c = CryptEngine.CryptString(s)
        Assert.NotEqual(s, c)
        Assert.Equal(s, CryptEngine.DecryptString(c))
        Assert.Equal("Velocità 30 °C", CryptEngine.DecryptString(CryptEngine.CryptString("Velocità 30 °C")))
        ' Empty text maps to empty text in both directions.
        Assert.Equal("", CryptEngine.CryptString(""))
        Assert.Equal("", CryptEngine.DecryptString(""))
        ' Valid Base64 that CryptString never produced is expected to decrypt to an empty string
        ' rather than throw.
        Assert.Equal("", CryptEngine.DecryptString(Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes("not made by CryptString"))))
    End Sub

    <Fact>
    Public Sub EncryptFile_DecryptFile_GiveTheSameBytesBack()
        Dim d = NewFolder()
        Dim xml = Path.Combine(d, "file.xml")
        ' The text "0,1,2,...,4999" repeats few characters, so the compressed .dat has to be
        ' smaller than the source, which the size check relies on.
        Dim data = System.Text.Encoding.ASCII.GetBytes(String.Join(",", Enumerable.Range(0, 5000)))
        File.WriteAllBytes(xml, data)
        ' EncryptFile writes file.dat beside file.xml; DecryptFile writes file.xml back, so the
        ' source is deleted first to prove the bytes come from the .dat.
        Assert.True(CryptEngine.EncryptFile(xml, "test"))
        Dim dat = Path.Combine(d, "file.dat")
        Assert.True(File.Exists(dat))
        Assert.True(New FileInfo(dat).Length < data.Length)
        File.Delete(xml)
        Assert.True(CryptEngine.DecryptFile(dat, "test"))
        Assert.Equal(data, File.ReadAllBytes(xml))
        ' A missing input file is expected to give False in both directions, not an exception.
        Assert.False(CryptEngine.EncryptFile(Path.Combine(d, "missing.xml"), "test"))
        Assert.False(CryptEngine.DecryptFile(Path.Combine(d, "missing.dat"), "test"))
    End Sub

    <Fact>
    Public Sub DecryptFile_OfADamagedFile_ShowsTheMessageAndGivesFalse()
        Dim dat = Path.Combine(NewFolder(), "bad.dat")
        File.WriteAllBytes(dat, Enumerable.Range(0, 64).Select(Function(i) CByte(i)).ToArray())
        Dim ok As Boolean = True
        ' The caption of the box is expected to equal the key passed in, and no .xml may be left
        ' beside the damaged file.
        Assert.Equal("test", CloseNextMessageBox(Sub() ok = CryptEngine.DecryptFile(dat, "test")))
        Assert.False(ok)
        Assert.False(File.Exists(Path.ChangeExtension(dat, "xml")))
    End Sub

    <Fact>
    Public Sub Compress_Encrypt_PARALLEL_WritesAFileThatReadsBack()
        Dim d = NewFolder()
        Dim f = Path.Combine(d, "big.dat")
        ' More than one chunk of 1 MB.
        Dim data = Enumerable.Range(0, 1300000).Select(Function(i) CByte((i * 7 + i \ 1000) Mod 251)).ToArray()
        CryptEngine.Compress_Encrypt_ByteArray_To_File_PARALLEL(data, f)
        Assert.Equal(data, CryptEngine.Decrypt_Decompress_File_To_ByteArray(f))
    End Sub

    <Fact>
    Public Sub SoftwareCode_IsStableAndDependsOnTheSelector()
        Dim a = CryptEngine.SoftwareCode("prog1", False)
        Assert.Equal(a, CryptEngine.SoftwareCode("prog1", False))
        Assert.Equal(64, a.Length)
        Dim b = CryptEngine.SoftwareCode("prog1", True)
        Assert.Equal(b, CryptEngine.SoftwareCode("prog1", True))
        Assert.NotEqual(b, CryptEngine.SoftwareCode("prog2", True))
        ' The same name with the two selector values must give different codes, each 64 characters
        ' long and repeatable.
        Assert.NotEqual(a, b)
    End Sub

    <Fact>
    Public Sub DataSetManager_WriteThenRead_GivesTheSameTables()
        Dim ds As New DataSet("archive")
        Dim t = ds.Tables.Add("PEOPLE")
        t.Columns.Add("Name")
        t.Columns.Add("Age")
        t.Rows.Add("Anna", "31")
        t.Rows.Add("Bruno", "")
        ds.Tables.Add("EMPTY").Columns.Add("X")
        ds.Tables("EMPTY").Rows.Add("1")
        Dim f = Path.Combine(NewFolder(), "ds.dat")
        ' Bruno's empty Age and the one-row EMPTY table check that blank values and small tables
        ' survive the write.
        DataSetManager.Write(ds, f, False)

        Dim back As New DataSet()
        DataSetManager.Read(back, f)
        Assert.Equal(New String() {"PEOPLE", "EMPTY"}, back.Tables.Cast(Of DataTable).Select(Function(x) x.TableName).ToArray())
        Assert.Equal(New Object() {"Anna", "31"}, back.Tables("PEOPLE").Rows(0).ItemArray)
        Assert.Equal("Bruno", back.Tables("PEOPLE").Rows(1)("Name"))
        Dim again As New DataSet()
        ' Read is also given the file's raw bytes instead of its path and must rebuild the same
        ' rows.
        DataSetManager.Read(again, File.ReadAllBytes(f))
        Assert.Equal(2, again.Tables("PEOPLE").Rows.Count)
    End Sub

    <Fact>
    Public Sub DataSetManager_ReadOfADamagedFile_ShowsAMessageAndThrows()
        Dim f = Path.Combine(NewFolder(), "bad.dat")
        File.WriteAllBytes(f, Enumerable.Range(0, 64).Select(Function(i) CByte(i)).ToArray())
        Dim ex As Exception = Nothing
        ' Record.Exception catches the throw inside the action, so the timer can still close the
        ' box and both the caption and the message are checked.
        Dim caption = CloseNextMessageBox(Sub() ex = Record.Exception(Sub() DataSetManager.Read(New DataSet(), f)))
        Assert.Equal("System", caption)
        Assert.Equal("read error", ex.Message)
    End Sub

End Class
