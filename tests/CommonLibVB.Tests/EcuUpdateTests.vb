Imports System.IO
Imports System.Text

Public Class EcuUpdateTests

    ' --- files made for the purpose ---

    Private Shared Function Hx(b As IEnumerable(Of Byte)) As String
        ' Two uppercase hex digits per byte, with no separator.
        Return String.Concat(b.Select(Function(x) x.ToString("X2")))
    End Function

    Private Shared Function IntelHexLine(address As Integer, type As Byte, data As Byte()) As String
        ' Record layout: byte count, address high and low byte, record type, then the data.
        Dim b = New Byte() {CByte(data.Length), CByte(address >> 8), CByte(address And 255), type}.Concat(data).ToArray()
        ' The checksum is the two's complement of the byte sum; for IntelHexLine(0, 4, {0, 8}) the
        ' bytes 02 00 00 04 00 08 sum to 14, giving (256 - 14) Mod 256 = 242, so the line is
        ' ":020000040008F2".
        Return ":" & Hx(b) & CByte((256 - b.Sum(Function(x) CInt(x)) Mod 256) Mod 256).ToString("X2")
    End Function

    Private Shared Function S1Line(address As Integer, data As Byte()) As String
        ' The S1 count covers the two address bytes, the data and the checksum byte, hence
        ' data.Length + 3; a 32-byte record has count 35, shown as 23.
        Dim b = New Byte() {CByte(data.Length + 3), CByte(address >> 8), CByte(address And 255)}.Concat(data).ToArray()
        ' Mod binds tighter than the minus, so this is 255 - (sum Mod 256), the one's complement
        ' of the low byte of the sum.
        Return "S1" & Hx(b) & CByte(255 - b.Sum(Function(x) CInt(x)) Mod 256).ToString("X2")
    End Function

    ''' <summary>A firmware image of the given size with text put at some offsets, the rest FF.</summary>
    Private Shared Function Image(size As Integer, ParamArray parts() As Object) As Byte()
        ' Parts alternate offset and text, so parts(0) is an offset and parts(1) its text; a text
        ' running past size makes CopyTo throw.
        Dim img = Enumerable.Repeat(CByte(&HFF), size).ToArray()
        For i = 0 To parts.Length - 1 Step 2
            Encoding.ASCII.GetBytes(CStr(parts(i + 1))).CopyTo(img, CInt(parts(i)))
        Next
        Return img
    End Function

    ''' <summary>An S19 file of 32-byte records from 0x4000: name "AB123456G37" at 100, calibration "CAL_V1.02" at 794.</summary>
    Friend Shared Function MakeS19(folder As String) As String
        ' Seven NUL characters pad the calibration text to 16 bytes, ending at offset 810, which
        ' matches the length 16 read at offset 794.
        Dim img = Image(1024, 100, "AB123456G37", 794, "CAL_V1.02" & New String(ChrW(0), 7))
        Dim lines As New List(Of String) From {"S00600004844521B"}
        ' A 1024-byte image gives 32 S1 records at 0x4000, 0x4020 and so on up to 0x43E0.
        For a = 0 To img.Length - 1 Step 32
            lines.Add(S1Line(&H4000 + a, img.Skip(a).Take(32).ToArray()))
        Next
        lines.Add("S9030100FB")
        Dim f = Path.Combine(folder, "fw_ab.s19")
        File.WriteAllLines(f, lines)
        Return f
    End Function

    ''' <summary>An Intel HEX file at 0x80000 with the name "CD765432M24" at 300.</summary>
    Friend Shared Function MakeHex(folder As String) As String
        Dim img = Image(512, 300, "CD765432M24")
        ' A type 4 record with data 0008 sets the upper 16 address bits, so the 16-bit addresses
        ' of the data records that follow land at 0x80000 upwards.
        Dim lines As New List(Of String) From {IntelHexLine(0, 4, New Byte() {0, 8})}
        For a = 0 To img.Length - 1 Step 16
            lines.Add(IntelHexLine(a, 0, img.Skip(a).Take(16).ToArray()))
        Next
        ' The standard Intel HEX end-of-file record.
        lines.Add(":00000001FF")
        Dim f = Path.Combine(folder, "fw_cd.hex")
        File.WriteAllLines(f, lines)
        Return f
    End Function

    Private Shared Function NewFolder() As String
        Dim d = Path.Combine(Path.GetTempPath(), "ecu_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>Answers the next file dialog from a timer: types the file name and presses Save.</summary>
    Private Shared Sub AnswerNextFileDialog(fileName As String, action As Action)
        Using t As New Timer() With {.Interval = 300}
            AddHandler t.Tick, Sub()
                                   Dim dlg = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Modal)
                                   If dlg Is Nothing Then Return
                                   ' Stopping at the first modal form found means the dialog is
                                   ' answered only once, even if the action opens more forms
                                   ' later.
                                   t.Stop()
                                   Dim all = dlg.Controls.Cast(Of Control)()
                                   ' The exact type test skips ComboBox subclasses, and only an
                                   ' editable drop-down counts, to reach the file name box.
                                   all.OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                                   all.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
                               End Sub
            t.Start()
            action()
        End Using
    End Sub

    ''' <summary>Runs the action while a timer closes each message box it shows; returns how many.</summary>
    Private Shared Function ClosingMessageBoxes(action As Action) As Integer
        Dim closed As Integer = 0
        Using t As New Timer() With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   ' ToList takes a copy first, so closing boxes does not change
                                   ' OpenForms while it is enumerated; closed counts every box
                                   ' found on every tick.
                                   For Each box In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType().Name.Contains("MessageBox")).ToList()
                                       box.Close()
                                       closed += 1
                                   Next
                               End Sub
            t.Start()
            action()
        End Using
        Return closed
    End Function

    ''' <summary>A grid whose header can be clicked from code.</summary>
    Private Class ClickGrid
        Inherits DataGridView
        Public Sub ClickHeader(column As Integer)
            ' Row index -1 marks the column header; the protected handler is raised directly, as a
            ' real left click would raise it.
            OnColumnHeaderMouseClick(New DataGridViewCellMouseEventArgs(column, -1, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)))
        End Sub
    End Class

    ' --- jobs ---

    <Fact>
    Public Sub GridHelper_AddsFiles_ImportsIntoAnArchive_ReopensSortsAndExports()
        Dim d = NewFolder()
        Dim hex = MakeHex(d), s19 = MakeS19(d)
        Using f As New Form() With {.Width = 1200, .Height = 400}
            Dim g As DataGridView = New ClickGrid() With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False}
            f.Controls.Add(g)
            f.Show()
            Dim h As New EcuUpdateManager.GridHelper(g)
            h.InitColumns()
            h.AddRow(hex)
            h.AddRow(s19)
            ' The expected CRC is computed over the whole file, with its length taken from
            ' FileInfo.
            Dim crc = Function(file As String) (New CommonLib.Checksum.CRC_32).Compute(IO.File.ReadAllBytes(file), CUInt(New FileInfo(file).Length))
            ' Rows keep the order of AddRow, and the hex image carries no calibration, so its
            ' third cell is expected to be empty.
            Assert.Equal(New Object() {"fw_cd.hex", "CD765432M24", ""}, {g.Rows(0).Cells(0).Value, g.Rows(0).Cells(1).Value, g.Rows(0).Cells(2).Value})
            Assert.Equal(New Object() {"fw_ab.s19", "AB123456G37", "CAL_V1.02"}, {g.Rows(1).Cells(0).Value, g.Rows(1).Cells(1).Value, g.Rows(1).Cells(2).Value})
            Assert.Equal(crc(hex), g.Rows(0).Cells("Crc32").Value)
            Assert.Equal(crc(s19), g.Rows(1).Cells("Crc32").Value)
            ' The user fills in hardware and group.
            g.Rows(0).Cells("Hardware").Value = "HW1" : g.Rows(0).Cells("Group").Value = "GRP_B"
            g.Rows(1).Cells("Hardware").Value = "HW2" : g.Rows(1).Cells("Group").Value = "GRP_A"

            Dim archive = Path.Combine(d, "archive.dat")
            Dim m As New EcuUpdateManager(archive)
            m.ImportGridSoftwareRows(g.Rows)
            Assert.True(File.Exists(archive))
            ' Rows added as they come, reset flag untouched, still give their SoftwareInfo.
            Assert.Equal("AB123456G37", New EcuUpdateManager(archive).FindLastSoftwareRev("GRP_A", "HW2").SoftwareName)

            ' Reopened from its file, the rows come back sorted by group.
            Dim rows = New EcuUpdateManager(archive).GetTableSoftwareRows()
            Assert.Equal(2, rows.Count)
            h.InitColumns()
            h.AddRows(rows)
            ' GRP_A sorts before GRP_B, so the S19 row that was added second now comes first,
            ' together with its hardware HW2.
            Assert.Equal({"AB123456G37", "CD765432M24"}, g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray())
            Assert.Equal({"HW2", "HW1"}, g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(3).Value)).ToArray())

            ' A header click sorts by that column, a second click the other way round.
            DirectCast(g, ClickGrid).ClickHeader(0)
            Assert.Equal("fw_ab.s19", g.Rows(0).Cells(0).Value)
            DirectCast(g, ClickGrid).ClickHeader(0)
            Assert.Equal("fw_cd.hex", g.Rows(0).Cells(0).Value)

            ' Export of the selected row gives back the file's bytes.
            g.CurrentCell = g.Rows(1).Cells(1)
            Dim exported = Path.Combine(d, "exported.s19")
            AnswerNextFileDialog(exported, Sub() h.ExportSelectedRow())
            Assert.Equal(File.ReadAllBytes(s19), File.ReadAllBytes(exported))
        End Using
    End Sub

    Private Shared Sub AddSoftware(m As EcuUpdateManager, name As String, calib As String, hardware As String, group As String, rev As Integer)
        ' Values are positional; the ninth is the revision read back as Rev, and the last is the
        ' Base64 of the name, read back as Binary.
        m.GetTableSoftwareRows().Add(name & ".hex", name, calib, hardware, "0", "794", "16", group, CStr(rev), "0", "", "", "0", Base64.Encode(name))
    End Sub

    <Fact>
    Public Sub EcuUpdateManager_FindsSoftwareByNameGroupHardwareAndCalibration()
        Dim m As New EcuUpdateManager()
        AddSoftware(m, "AB123456G03", "C3", "HW2", "G", 3)
        AddSoftware(m, "AB123456G01", "C1", "HW1", "G", 1)
        AddSoftware(m, "AB123456G02", "C2", "HW1, HW2", "G", 2)
        AddSoftware(m, "XY000001M01", "K1", "HW1", "K", 5)

        ' The three rows of group G are expected to give one name.
        Assert.Equal({"G", "K"}, m.GetGroupNames().ToArray())
        Dim byName = m.FindSoftwareByName("AB123456G02")
        Assert.Equal(2, byName.Single().Rev)
        Assert.Equal("AB123456G02", Encoding.ASCII.GetString(byName(0).Binary))
        Assert.Empty(m.FindSoftwareByName("ZZ999999G99"))
        ' A comma list of hardware matches each of its entries; newest first.
        Assert.Equal({2, 1}, m.FindSoftwareByGroupAndHardware("G", "HW1").Select(Function(s) s.Rev).ToArray())
        Assert.Equal({3, 2}, m.FindSoftwareByGroupAndHardware("G", "HW2").Select(Function(s) s.Rev).ToArray())
        ' The only K row lists HW1, so HW2 finds nothing there.
        Assert.Empty(m.FindSoftwareByGroupAndHardware("K", "HW2"))
        Assert.Equal("C1", m.FindSoftwareByNameAndCalib("AB123456G01", "C1").CalibName)
        Assert.Null(m.FindSoftwareByNameAndCalib("AB123456G01", "C2"))
        Assert.Equal("AB123456G03", m.FindLastSoftwareRev("G", "HW2").SoftwareName)
        Assert.Null(m.FindLastSoftwareRev("G", "HW9"))
        ' G01 runs on HW1 in group G, where rev 2 is the newest, so G02 is expected; G03 is
        ' already the newest for HW2 and gets Nothing.
        Assert.Equal("AB123456G02", m.FindNewVersion("AB123456G01", "C1").SoftwareName)
        Assert.Null(m.FindNewVersion("AB123456G03", "C3"))
        Assert.Null(m.FindNewVersion("ZZ999999G99", "C1"))
    End Sub

    <Fact>
    Public Sub EcuUpdateManager_LoadsAnArchiveWhoseSoftwareTableHasNoRows()
        ' Written with its schema, the empty software table is kept in the file.
        Dim ds As New DataSet()
        ds.Tables.Add("TABLE_ARCHIVE").Columns.Add("Rev")
        ds.Tables(0).Rows.Add("3")
        ds.Tables.Add("TABLE_SOFTWARE").Columns.Add("FileName")
        Dim text As New StringWriter()
        ds.WriteXml(text, XmlWriteMode.WriteSchema)
        Dim m As New EcuUpdateManager(CryptEngine.Compress_Encrypt_Text_To_ByteArray(text.ToString()))
        Assert.Equal(0, m.GetTableSoftwareRows().Count)
        ' The missing columns were added, so a full row fits.
        AddSoftware(m, "AB123456G01", "C1", "HW1", "G", 1)
        Assert.Equal(1, m.FindSoftwareByName("AB123456G01").Single().Rev)
    End Sub

    ' --- EcuUpdater ---

    Private Shared Function Grid(ParamArray rows()() As String) As DataGridView
        Dim g As New DataGridView() With {.AllowUserToAddRows = False}
        ' Column count comes from the first row, so at least one row must be given; the columns
        ' are named c0, c1 and so on.
        For i = 0 To rows(0).Length - 1
            g.Columns.Add("c" & i, "c" & i)
        Next
        For Each r In rows
            g.Rows.Add(r)
        Next
        Return g
    End Function

    <Fact>
    Public Sub EcuUpdater_ImportsCatalogue_AndFindsTheUpdateForABoard()
        Dim file = Path.Combine(NewFolder(), "catalogue.dat")
        Dim u As New EcuUpdater()
        ' A missing file opens as an empty catalogue.
        Assert.True(u.Open(file))
        Assert.Equal(0, u.TableRows(EcuUpdater.Section.FIRMWARE).Count)
        Assert.Equal(0, u.TableRows(EcuUpdater.Section.CALIBRATION).Count)
        Assert.Equal(0, u.Basic_Rev)

        Dim b64 = Function(s As String) Base64.Encode(s)
        ' Firmware rows: name, hardware, three numbers, a date, a revision and the Base64 binary.
        Dim fw = Grid({"AB123456G01", "HW1", "0", "794", "16", "2026-01-01", "1", b64("fw1")},
                      {"AB123457G01", "HW1", "0", "794", "16", "2026-02-01", "2", b64("fw2")},
                      {"AB123458G01", "HW2", "0", "794", "16", "2026-03-01", "3", b64("fw3")},
                      {"AB123459M01", "HW1", "0", "794", "16", "2026-03-01", "4", b64("fw4")})
        u.ImportDataGridRows(fw.Rows, EcuUpdater.Section.FIRMWARE)
        ' Calibration rows: name, group, a number, the firmware it goes with, hardware, a date, a
        ' revision and the Base64 binary.
        Dim cal = Grid({"CALX", "GRP", "1", "AB123456G01", "HW1", "2026-01-01", "11", b64("calx")},
                       {"CALY.bin", "GRP", "2", "AB123457G01", "HW1", "2026-02-01", "12", b64("caly")},
                       {"CALZ", "OTHER", "7", "AB123456G01", "HW1", "2026-02-01", "13", b64("calz")})
        u.ImportDataGridRows(cal.Rows, EcuUpdater.Section.CALIBRATION)

        ' A new updater is opened on the same file, so the checks below see only what the imports
        ' wrote to disk.
        u = New EcuUpdater()
        Assert.True(u.Open(file))
        Assert.Equal(4, u.TableRows(EcuUpdater.Section.FIRMWARE).Count)
        Assert.NotNull(u.SearchFirmware("HW1", "AB123457G01"))
        Assert.Null(u.SearchFirmware("HW2", "AB123457G01"))
        ' Neither the HW2 row nor the M row is expected among the newer firmware for HW1; with
        ' True the current firmware is listed too, newest first, and a malformed name gives
        ' Nothing.
        Assert.Equal({"AB123457G01"}, u.SearchNewFirmwares("HW1", "AB123456G01").ToArray())
        Assert.Equal({"AB123457G01", "AB123456G01"}, u.SearchNewFirmwares("HW1", "AB123456G01", True).ToArray())
        Assert.Null(u.SearchNewFirmwares("HW1", "bad"))
        Assert.Equal({"GRP", "OTHER"}, u.GetCalibrationGroups().ToArray())

        Dim board As New EcuUpdater.BoardInfo() With {.Hardware = "HW1", .Firmware = "AB123456G01", .Calibration = "CALX_0001"}
        ' The board reports CALX_0001 and is expected to match the row named CALX.
        Assert.Equal("CALX", u.SearchCalibration(board)("Nome"))
        Dim res As EcuUpdater.Results = Nothing
        Assert.True(u.FindUpdate(board, res))
        ' The newest GRP calibration for HW1 is CALY, tied to AB123457G01, so both parts need an
        ' upload; the row imported as CALY.bin is expected to come back named CALY.
        Assert.Equal({"CALY", "AB123457G01"}, {res.cInfo.Nome, res.fInfo.Nome})
        Assert.True(res.cInfo.DoUpload And res.fInfo.DoUpload)
        Assert.Equal("fw2", Encoding.ASCII.GetString(res.fInfo.Binario))
        ' Group OTHER holds only CALZ, tied to the firmware the board already runs, so only the
        ' calibration is to be uploaded.
        Assert.True(u.FindUpdate("OTHER", board, res))
        Assert.Equal({"CALZ", "AB123456G01"}, {res.cInfo.Nome, res.fInfo.Nome})
        Assert.False(res.fInfo.DoUpload)
        ' GetUpdateInfo is expected to describe what the board has now, with no upload flagged on
        ' either part.
        Assert.True(u.GetUpdateInfo(board, res))
        Assert.Equal({"CALX", "AB123456G01"}, {res.cInfo.Nome, res.fInfo.Nome})
        Assert.False(res.cInfo.DoUpload Or res.fInfo.DoUpload)

        ' A board on the newest calibration has no update; an unknown board has none either.
        Dim current As New EcuUpdater.BoardInfo() With {.Hardware = "HW1", .Firmware = "AB123457G01", .Calibration = "CALY.bin"}
        Assert.False(u.FindUpdate(current, res))
        Dim unknown As New EcuUpdater.BoardInfo() With {.Hardware = "HW9", .Firmware = "AB123456G01", .Calibration = "CALX"}
        Assert.False(u.FindUpdate(unknown, res))
        Assert.False(u.GetUpdateInfo(unknown, res))
    End Sub

    <Fact>
    Public Sub EcuUpdater_DoesNotOpenACatalogueFileItCannotRead()
        Dim file = Path.Combine(NewFolder(), "catalogue.dat")
        IO.File.WriteAllText(file, "not a catalogue")
        Dim u As New EcuUpdater()
        Dim opened As Boolean = True
        ' Exactly one message box is expected before Open returns False and leaves the updater
        ' closed.
        Assert.Equal(1, ClosingMessageBoxes(Sub() opened = u.Open(file)))
        Assert.False(opened)
        Assert.False(u.IsOpen)
    End Sub

    <Fact>
    Public Sub EcuUpdater_CheckFirmwareName_WantsTwoLettersSixDigitsGOrMTwoDigits()
        Assert.True(EcuUpdater.CheckFirmwareName("AB123456G01"))
        Assert.True(EcuUpdater.CheckFirmwareName("ZZ000000M99"))
        ' The cases in order: lowercase letters, a letter among the digits, a letter other than G
        ' or M, a non-digit at the end, one character short, and empty.
        For Each bad In {"ab123456G01", "AB12345XG01", "AB123456X01", "AB123456G0A", "AB123456G1", ""}
            Assert.False(EcuUpdater.CheckFirmwareName(bad), bad)
        Next
    End Sub

    ' --- LC02.Utils ---

    <Fact>
    Public Sub LC02Utils_FindsFirmwareAndCalibrationNames()
        Dim d = NewFolder()
        Dim hex As New CommonLib.FileFormatIntelHex(File.ReadAllBytes(MakeHex(d)))
        Dim s19 As New CommonLib.FileFormatMotorolaS19Blocks(File.ReadAllBytes(MakeS19(d)))
        Assert.Equal("CD765432M24", LC02.Utils.SearchFirmwareName(hex))
        Assert.Equal("AB123456G37", LC02.Utils.SearchFirmwareName(s19))
        Assert.Equal("CAL_V1.02", LC02.Utils.GetCalibrationName(s19, 794, 16))
        ' At offset 1020 the four remaining image bytes are FF and the range runs past the image
        ' end, and an empty name is expected.
        Assert.Equal("", LC02.Utils.GetCalibrationName(s19, 1020, 16))
        Assert.Equal("", LC02.Utils.SearchFirmwareName(Image(64)))
    End Sub

    <Fact>
    Public Sub LC02Utils_SearchFirmwareName_WantsTwoLettersAndSixDigitsBeforeTheMarker()
        Assert.Equal("XY012345L57", LC02.Utils.SearchFirmwareName(Encoding.ASCII.GetBytes("..XY012345L57..")))
        ' Lowercase letters are accepted here, and the suffix x2X counts as a marker.
        Assert.Equal("ab999999x2X", LC02.Utils.SearchFirmwareName(Encoding.ASCII.GetBytes("#ab999999x2X")))
        Assert.Equal("", LC02.Utils.SearchFirmwareName(Encoding.ASCII.GetBytes("..X1012345G37..")))  ' a digit among the letters
        Assert.Equal("", LC02.Utils.SearchFirmwareName(Encoding.ASCII.GetBytes("..XY01234AG37..")))  ' a letter among the digits
        ' Unlike G37 and G24, the suffix G39 is expected not to be found.
        Assert.Equal("", LC02.Utils.SearchFirmwareName(Encoding.ASCII.GetBytes("..XY012345G39..")))  ' not a marker
        ' Blocks are searched in order: the second block of an S19 file is searched too.
        Dim s19 = Encoding.ASCII.GetBytes(S1Line(&H100, Image(16)) & vbCrLf & S1Line(&H200, Encoding.ASCII.GetBytes("-MN123456G24-")))
        Assert.Equal("MN123456G24", LC02.Utils.SearchFirmwareName(New CommonLib.FileFormatMotorolaS19Blocks(s19)))
    End Sub

End Class
