' Keeps a catalogue of ECU firmware and calibration images in a DataSet of three tables, loaded
' from a file or byte array through DataSetManager, and answers update queries against it. Open
' fills _ds, then CheckSections repairs or creates each table with string columns named after the
' Section* enums, so those enum names and their order are the schema. Most other members need a
' successful Open first: the searches scan the FIRMWARE and CALIBRATION rows, FindUpdate picks the
' highest-revision calibration of a group plus the firmware it needs, and the nested Results types
' copy a row into typed fields with decoded binaries. Only ImportDataGridRows saves the file,
' stamping the BASIC row's modification time first.
Imports System.ComponentModel
Imports System.Math
Imports System.Windows.Forms

''' <summary>
''' Classe preposta a contenere paramenti e funzioni per effettuare
''' l'update da firmware dell'elettronica di bordo.
''' 
''' La classe contiene un DataSet  _ds che deve contenere 3
''' sezioni (DataTable) che vanno cosí gestite
''' 
''' FIRMWARE
''' --------------------------------------
''' - nome firmware
''' - nome hardware
''' - offset reset diagnostica
''' - offset nome calibrazione
''' - lunghezza nome calibrazione
''' - data
''' - crc
''' - dati (binario codificato in base64)
''' 
''' CALIBRATION
''' --------------------------------------
''' - nome 
''' - gruppo
''' - revisione (importante, fa da timestamp!!)
''' - firmware compatibile
''' - hardware compatibile
''' - data
''' - crc
''' - dati
'''
'''
''' BASIC
''' --------------------------------------
''' - utcDateModification  SOLO LETTURA, aggiornata al salvataggio ds
''' - revisione
''' - note
''' 
''' </summary>
Public Class EcuUpdater
    Enum Section
        FIRMWARE
        CALIBRATION
        BASIC
    End Enum

    Enum SectionBasic
        UtcDateModification
        Rev
        Note
    End Enum

    Public ReadOnly Property Basic_UtcDateModification As String
        Get
            ' Read-only to callers; it is refreshed only by _WriteDataSet just before each save.
            Return Me.Basic(SectionBasic.UtcDateModification)
        End Get
    End Property

    Public Property Basic_Rev As Integer
        Get
            ' The stored text is converted to Integer implicitly, so a non-numeric value in the
            ' column makes this getter throw.
            Return Me.Basic(SectionBasic.Rev)
        End Get
        Set(value As Integer)
            Me.Basic(SectionBasic.Rev) = value

        End Set
    End Property
    Public Property Basic_Note As String
        Get
            Return Me.Basic(SectionBasic.Note)
        End Get
        Set(value As String)
            Me.Basic(SectionBasic.Note) = value

        End Set
    End Property

    Private Sub Basic_Update_UtcDateModification()
        Me.Basic(SectionBasic.UtcDateModification) = System.DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm:ss")
    End Sub
    Public Sub Basic_Update_Rev()
        ' Changes only the in-memory row; the new revision reaches the file only with the next
        ' save through ImportDataGridRows.
        Me.Basic_Rev = Me.Basic_Rev + 1
    End Sub


    ''' <summary>
    ''' Reads and writes row 0 of the BASIC table, which CheckSections guarantees after an Open. The
    ''' enum is used as a column ordinal, not a name, and MakeDefaultSection adds columns in enum
    ''' declaration order, so ordinal 1 is the Rev column of a table it built.
    ''' </summary>
    Private Property Basic(ByVal nome_param As SectionBasic) As String
        Get
            Dim stmp As String = Section.BASIC.ToString()
            Dim r As DataRow = _ds.Tables(stmp).Rows(0)
            Try
                ' A DBNull cell cannot be cast to String; the Catch turns that into an empty
                ' string instead of an exception.
                Return CType(r(nome_param), String)
            Catch ex As Exception
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Dim stmp As String = Section.BASIC.ToString()
            _ds.Tables(stmp).Rows(0)(nome_param) = value
        End Set
    End Property

    ''' <summary>
    ''' Stamps the UTC time first so that the saved file carries the moment of this save.
    ''' </summary>
    Private Sub _WriteDataSet()
        Basic_Update_UtcDateModification()
        DataSetManager.Write(_ds, _NomeFile, False)
    End Sub

    Public Sub New()

    End Sub

    ''' <summary>
    ''' When True, CheckSection accepts any non-empty table without checking or adding its columns.
    ''' </summary>
    Private _enable_quick_check As Boolean = False


    Dim dnow = System.DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm:ss")
    Dim _ds As DataSet

    Private _NomeFile As String
    Public Property NomeFile As String
        Get
            Return Me._NomeFile
        End Get
        Set(value As String)
            Me._NomeFile = value

        End Set
    End Property

    Private Function Exists() As Boolean
        Return IO.File.Exists(NomeFile)
    End Function

    Public Function Open() As Boolean
        If Not _open(NomeFile) Then
            Return False

        Else
            Return True
        End If
    End Function

    Public Function Open(ByVal nome_file As String) As Boolean
        NomeFile = nome_file
        Return Open()
    End Function

    ''' <summary>
    ''' The data comes from memory, so NomeFile is cleared and Exists no longer points at an earlier
    ''' file.
    ''' </summary>
    Public Function Open(ByVal byte_array As Byte()) As Boolean
        NomeFile = ""
        Return _open(byte_array)
    End Function


    Private Function _open(ByVal nome_file As String) As Boolean
        ' _ds is replaced before reading, so the previous catalogue is discarded even when this
        ' open fails.
        _ds = New DataSet()

        ' A missing file gives an empty DataSet, which CheckSections fills with default sections.
        ' A file that cannot be read leaves the catalogue closed, and Open returns False.
        If Exists() Then
            Try
                DataSetManager.Read(_ds, NomeFile)

            Catch ex As Exception
                _IsOpen = False
                Return _IsOpen
            End Try

        End If

        _IsOpen = CheckSections()
        Return _IsOpen

    End Function

    Private Function _open(ByVal byte_array As Byte()) As Boolean
        _ds = New DataSet()
        Try
            DataSetManager.Read(_ds, byte_array)

        Catch ex As Exception
            _IsOpen = False
            Return _IsOpen
        End Try

        ' CheckSections can still fail after a good read, and IsOpen reflects that result too.
        _IsOpen = CheckSections()
        Return _IsOpen

    End Function


    Dim _IsOpen As Boolean

    Public ReadOnly Property IsOpen As Boolean
        Get
            Return _IsOpen
        End Get
    End Property

    Public Sub Close()
        _ds = Nothing
        _IsOpen = False
        NomeFile = ""
    End Sub

    ''' <summary>
    ''' The names come back in enum declaration order and double as column names and as the cell
    ''' order used by ImportDataGridRows; any other value gives Nothing.
    ''' </summary>
    Private Function _get_nomi(ByVal s As EcuUpdater.Section) As String()
        Select Case s
            Case Section.FIRMWARE
                Return System.Enum.GetNames(GetType(SectionFirmware))

            Case Section.CALIBRATION
                Return System.Enum.GetNames(GetType(SectionCalibration))

            Case Section.BASIC
                Return System.Enum.GetNames(GetType(SectionBasic))

            Case Else
                Return Nothing

        End Select

    End Function

    Public ReadOnly Property SubSectionNames(ByVal s As Section) As String()
        Get
            Return _get_nomi(s)

        End Get
    End Property

    ''' <summary>
    ''' Verifica che il nome del firmware sia a norma (11 caratteri). 
    ''' - 2 caratteri di intestazione MAIUSCOLI
    ''' - 6 caratteri numerici
    ''' - 1 carattere modificatore del firmware (G o M)
    ''' - 2 caratteri numerici
    ''' </summary>
    Public Shared Function CheckFirmwareName(ByVal nome As String) As Boolean
        ' A Nothing argument throws here. Example: "AB123456G01" passes every check below, while
        ' "ab123456G01" fails on the lowercase header and "AB123456X01" on the modifier.
        If nome.Length <> 11 Then Return False

        Dim ch As Integer

        For i As Integer = 0 To 1
            ch = Asc(nome(i))
            If ch < Asc("A") Or ch > Asc("Z") Then
                Return False
            End If
        Next
        For i As Integer = 2 To 7
            ch = Asc(nome(i))
            If ch < Asc("0") Or ch > Asc("9") Then
                Return False
            End If
        Next

        ch = Asc(nome(8))
        If ch <> Asc("G") And ch <> Asc("M") Then
            Return False
        End If

        For i As Integer = 9 To 10
            ch = Asc(nome(i))
            If ch < Asc("0") Or ch > Asc("9") Then
                Return False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Returns the live row collection; edits made through it change _ds but are not saved until
    ''' ImportDataGridRows runs.
    ''' </summary>
    Public Function TableRows(ByVal s As EcuUpdater.Section) As DataRowCollection
        Dim stmp = s.ToString()

        Return _ds.Tables(stmp).Rows

    End Function

    ''' <summary>
    ''' Replaces every row of one section with the grid contents and saves the file. For BASIC the
    ''' grid must supply at least one row, because the save writes the timestamp into row 0.
    ''' </summary>
    Public Sub ImportDataGridRows(ByRef rows As DataGridViewRowCollection, ByVal s As Section)
        Dim stmp As String = s.ToString()

        Try
            ' When the table is missing, Tables returns Nothing and Clear throws, so the Catch
            ' builds an empty table with the default columns.
            _ds.Tables(stmp).Rows.Clear()

        Catch ex As Exception
            MakeDefaultSection(s)
        End Try

        Dim field_names As String() = _get_nomi(s)


        For Each row As DataGridViewRow In rows
            Dim r As DataRow = _ds.Tables(stmp).NewRow()

            ' Cells are matched by position: cell i fills the column named by the i-th enum
            ' member. A missing cell or one whose value cannot become a String is stored as an
            ' empty string.
            For i As Integer = 0 To field_names.Length - 1
                Dim value As String
                Try

                    value = CType(row.Cells(i).Value, String)
                Catch ex As Exception
                    value = ""
                End Try

                r(field_names(i)) = value

            Next

            _ds.Tables(stmp).Rows.Add(r)

        Next

        _WriteDataSet()

    End Sub


    ''' <summary>
    ''' Restituisce il primo firmware con hw e nome specificati
    ''' </summary>
    Public Function SearchFirmware(ByVal nome_hw As String, ByVal nome_fw As String) As DataRow
        Dim s As Section = Section.FIRMWARE
        Dim stmp = s.ToString()

        ' Linear scan that returns the first row whose name and hardware both match, or Nothing.
        For Each r As DataRow In _ds.Tables(stmp).Rows
            If r(SectionFirmware.Nome.ToString()) = nome_fw And r(SectionFirmware.Hardware.ToString()) = nome_hw Then
                Return r
            End If

        Next

        Return Nothing

    End Function

    Public Function SearchFirmware(ByVal nome_hw As String, ByVal nome_fw As String, ByRef f As EcuUpdater.Results.FirmwareInfo) As Boolean

        Dim r As DataRow = Me.SearchFirmware(nome_hw, nome_fw)
        If r Is Nothing Then
            Return False

        Else
            ' Fills the caller's object in place, so f must already be an instance; the reference
            ' itself is not replaced.
            f.Importa(r)
            Return True

        End If

    End Function


    ''' <summary>
    ''' Restituisce i firmware piú nuovi di quello corrente, dal piú nuovo
    ''' </summary>
    Public Function SearchNewFirmwares(ByVal current_hw As String, ByVal current_fw As String, Optional ByVal add_current_fw As Boolean = False) As List(Of String)
        ' Returns Nothing, not an empty list, for a malformed current name.
        If Not CheckFirmwareName(current_fw) Then Return Nothing

        Dim s As Section = Section.FIRMWARE
        Dim stmp = s.ToString()

        ' Only digits 3 to 7 are compared; digit 2 stays in the prefix. Example: "AB123456G01"
        ' gives fw_current 23456, pre "AB1", post "G01", so "AB124000G01" on the same hardware is
        ' kept (24000 > 23456) while "AB223456G01" is not, since its prefix differs.
        Dim fw_current As Integer = CInt(Val(current_fw.Substring(3, 5)))
        Dim pre As String = current_fw.Substring(0, 3)
        Dim post As String = current_fw.Substring(8, 3)

        Dim nomi As New List(Of String)

        For Each r As DataRow In _ds.Tables(stmp).Rows
            Dim nome As String = r(SectionFirmware.Nome.ToString())
            If CStr(r(SectionFirmware.Hardware.ToString())) = current_hw Then
                If nome.StartsWith(pre) = True And nome.EndsWith(post) = True Then
                    ' Skips duplicate names and rows whose names break the naming rule, so
                    ' Substring below cannot run past the end.
                    If nomi.IndexOf(nome) = -1 AndAlso CheckFirmwareName(nome) Then
                        Dim fw As Integer = CInt(Val(nome.Substring(3, 5)))

                        If add_current_fw Then
                            If fw >= fw_current Then
                                nomi.Add(nome)
                            End If
                        Else
                            If fw > fw_current Then
                                nomi.Add(nome)
                            End If
                        End If

                    End If

                End If
            End If

        Next

        ' Every kept name shares prefix, suffix and a fixed-width digit run, so the text sort
        ' orders them by number and Reverse puts the newest first.
        nomi.Sort()
        nomi.Reverse()

        Return nomi

    End Function


    Public Function SearchCalibration(ByVal b As BoardInfo) As DataRow
        Dim s As Section = Section.CALIBRATION
        Dim stmp = s.ToString()

        For Each r As DataRow In _ds.Tables(stmp).Rows

            ' The board's calibration only has to start with the row's name, while firmware and
            ' hardware must match exactly. Example: a board reporting "CAL01_X" matches a row
            ' named "CAL01".
            If b.Calibration.StartsWith(r(SectionCalibration.Nome.ToString())) And
                b.Firmware = r(SectionCalibration.Firmware.ToString()) And
                b.Hardware = r(SectionCalibration.Hardware.ToString()) Then
                Return r
            End If

        Next

        Return Nothing

    End Function

    Public Function SearchCalibration(ByVal b As BoardInfo, ByRef f As EcuUpdater.Results.CalibrationInfo) As Boolean

        Dim r As DataRow = Me.SearchCalibration(b)
        If r Is Nothing Then
            Return False

        Else
            f.Importa(r)
            Return True

        End If

    End Function

    Public Function GetCalibrationGroups() As List(Of String)
        Dim l As New List(Of String)
        Dim s As Section = Section.CALIBRATION
        Dim stmp = s.ToString()
        For Each r As DataRow In _ds.Tables(stmp).Rows
            ' Uses the enum as a column ordinal, so the Group column must stay second in the
            ' table.
            Dim gr As String = CStr(r.Item(SectionCalibration.Group))
            If l.IndexOf(gr) = -1 Then l.Add(gr)
        Next

        l.Sort()

        Return l

    End Function

    ''' <summary>
    ''' Picks the newest calibration of the chosen group for the board's hardware, whatever the
    ''' board currently holds, then the firmware that calibration names.
    ''' </summary>
    Public Function FindUpdate(ByVal gruppo_selezionato As String, ByVal b_info As BoardInfo, ByRef u As Results) As Boolean
        '
        ' Seleziona tutte le calibrazioni compatibili con questo gruppo
        '
        Dim icalib As New EcuUpdater.Results.CalibrationInfo()
        Dim s As Section = Section.CALIBRATION
        Dim stmp = s.ToString()
        For Each r As DataRow In _ds.Tables(stmp).Rows

            If gruppo_selezionato = r.Item(EcuUpdater.SectionCalibration.Group.ToString()) And
                b_info.Hardware = r.Item(EcuUpdater.SectionCalibration.Hardware.ToString()) Then

                ' Rev starts at -1, so the first matching row always wins and later rows replace
                ' it only with a strictly higher revision; the stored text is compared as a
                ' number, so "10" beats "9". Example: revisions 3, 7, 5 select 7, and on ties the
                ' first row is kept.
                If icalib.Rev < r.Item(EcuUpdater.SectionCalibration.Rev.ToString()) Then
                    icalib.Importa(r)
                    icalib.DoUpload = True

                End If
            End If

        Next

        If Not icalib.DoUpload Then Return False

        '
        ' Cerca il firmware
        '
        Dim fInfo As New EcuUpdater.Results.FirmwareInfo()
        ' A calibration whose firmware is not in the catalogue for this hardware gives no update
        ' at all.
        If Not SearchFirmware(b_info.Hardware, icalib.Firmware, fInfo) Then Return False

        '
        ' Verifica se e' necessario aggiornare il firmware
        '
        If icalib.Firmware <> b_info.Firmware Then
            fInfo.DoUpload = True

        End If

        '
        ' Crea la struttura dati con i risultati
        '
        fInfo.Ready = True
        u = New Results(fInfo, icalib)
        Return True

    End Function

    ''' <summary>
    ''' Uses the board's current calibration to learn its group, then looks for a higher revision
    ''' within that group and hardware.
    ''' </summary>
    Public Function FindUpdate(ByVal b_info As BoardInfo, ByRef u As Results) As Boolean

        '
        ' Cerca la calibrazione
        '
        Dim icalib As New Results.CalibrationInfo()
        If Not SearchCalibration(b_info, icalib) Then Return False

        ' Seleziona tutte le calibrazioni compatibili con il gruppo selezionato
        '
        Dim s As Section = Section.CALIBRATION
        Dim stmp = s.ToString()
        ' icalib starts from the board's current revision, so only strictly newer rows set
        ' DoUpload. Example: current revision 4 with rows 4 and 6 selects 6; with only row 4 the
        ' method returns False.
        For Each r As DataRow In _ds.Tables(stmp).Rows

            If icalib.Group = r(SectionCalibration.Group.ToString()) And
                icalib.Hardware = r(SectionCalibration.Hardware.ToString()) Then

                If icalib.Rev < r(SectionCalibration.Rev.ToString()) Then
                    icalib.Importa(r)
                    icalib.DoUpload = True

                End If
            End If

        Next

        If Not icalib.DoUpload Then Return False

        '
        ' Cerca il firmware
        '
        Dim fInfo As New Results.FirmwareInfo()
        If Not SearchFirmware(b_info.Hardware, icalib.Firmware, fInfo) Then Return False

        '
        ' Verifica se e' necessario aggiornare il firmware
        '
        If icalib.Firmware <> b_info.Firmware Then
            fInfo.DoUpload = True

        End If

        '
        ' Crea la struttura dati con i risultati
        '
        fInfo.Ready = True
        u = New Results(fInfo, icalib)
        Return True

    End Function

    ''' <summary>
    ''' Returns the board's current calibration and its firmware without looking for newer ones;
    ''' both DoUpload flags stay False.
    ''' </summary>
    Public Function GetUpdateInfo(ByVal b_info As BoardInfo, ByRef u As Results) As Boolean

        '
        ' Cerca la calibrazione
        '
        Dim icalib As New Results.CalibrationInfo()
        Dim fInfo As New Results.FirmwareInfo()
        If Not SearchCalibration(b_info, icalib) Then Return False

        If Not SearchFirmware(b_info.Hardware, icalib.Firmware, fInfo) Then Return False

        u = New Results(fInfo, icalib)
        Return True

    End Function

    ''' <summary>
    ''' Any exception while repairing makes the open fail; a missing or emptied BASIC table also
    ''' gets its single starter row.
    ''' </summary>
    Private Function CheckSections() As Boolean
        Try

            If Not CheckSection(Section.FIRMWARE) Then
                MakeDefaultSection(Section.FIRMWARE)

            End If
            If Not CheckSection(Section.CALIBRATION) Then
                MakeDefaultSection(Section.CALIBRATION)

            End If
            If Not CheckSection(Section.BASIC) Then
                MakeDefaultSection(Section.BASIC)
                MakeDefaultSectionBasicFirstRow()

            End If

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub MakeDefaultSectionBasicFirstRow()
        Dim s As Section = Section.BASIC
        Dim stmp = s.ToString()
        Dim r As DataRow = _ds.Tables(stmp).NewRow()
        ' Rev starts at "0" so Basic_Rev can convert it.
        r(SectionBasic.UtcDateModification) = ""
        r(SectionBasic.Rev) = "0"
        r(SectionBasic.Note) = ""

        _ds.Tables(stmp).Rows.Add(r)

    End Sub

    Private Function CheckSection(ByVal s As Section) As Boolean
        Dim stmp = s.ToString()

        ' check sezione presente
        Try
            ' Tables returns Nothing for an absent name, so reading Columns throws and the section
            ' counts as missing.
            Dim int = _ds.Tables(stmp).Columns.Count

        Catch ex As Exception
            Return False

        End Try

        ' check sezione vuota
        If _ds.Tables(stmp).Rows.Count = 0 Then
            ' An empty table is dropped so that MakeDefaultSection can add it again; Tables.Add
            ' would reject a second table with the same name.
            _ds.Tables.Remove(_ds.Tables(stmp))
            Return False

        End If

        ' quick check enabled
        If _enable_quick_check Then Return True

        ' check presenza di tutti i campi
        Dim field_names As String() = _get_nomi(s)
        For i As Integer = 0 To field_names.Length - 1
            Dim famiglia As String = field_names(i)

            Try
                ' Reading a missing column throws, as does casting DBNull; either way the column
                ' is added if absent and row 0 gets an empty string. Other rows keep DBNull in a
                ' newly added column.
                Dim stemp As String = CType(_ds.Tables(stmp).Rows(0)(famiglia), String)

            Catch ex As Exception
                Try
                    _ds.Tables(stmp).Columns.Add(famiglia, GetType(String))

                Catch ex2 As Exception

                End Try

                _ds.Tables(stmp).Rows(0)(famiglia) = ""

            End Try

        Next

        Return True

    End Function

    ''' <summary>
    ''' Callers must ensure the table is absent first, since Tables.Add throws on a duplicate name.
    ''' </summary>
    Private Sub MakeDefaultSection(ByVal s As Section)

        Dim names As String() = _get_nomi(s)
        Dim stmp = s.ToString()
        _ds.Tables.Add(stmp)

        For i As Integer = 0 To names.Length - 1
            Dim nome As String = names(i)

            _ds.Tables(stmp).Columns.Add(nome, GetType(String))

        Next

    End Sub

    ''' <summary>
    ''' Member names are the column names and their order is the cell order in ImportDataGridRows;
    ''' renaming or reordering changes how existing files and grids map.
    ''' </summary>
    Enum SectionFirmware

        Nome
        Hardware

        ResetDiagOffset
        NomeCalibOffset
        NomeCalibLen

        Data
        Crc32
        Binario

    End Enum

    ''' <summary>
    ''' Group is the second member, which GetCalibrationGroups relies on when it reads the column by
    ''' ordinal.
    ''' </summary>
    Enum SectionCalibration

        Nome
        [Group]

        Rev
        Firmware
        Hardware

        Data
        Crc32
        Binario

    End Enum


    ''' <summary>
    ''' contiene : 
    ''' - hardware
    ''' - firmware
    ''' - calibration
    ''' </summary>
    Class BoardInfo
        Public Hardware As String
        Public Firmware As String
        Public Calibration As String

    End Class


    ''' <summary>
    ''' Classe concatenazione delle infos su 2 tabelle 
    ''' </summary>
    Class Results
        ''' <summary>
        ''' Costruisce Results con valori di default
        ''' </summary>
        Sub New()
            fInfo = New FirmwareInfo
            cInfo = New CalibrationInfo

        End Sub

        ''' <summary>
        ''' Costruttore con valori custom
        ''' </summary>
        ''' <param name="f">firmware info</param>
        ''' <param name="c">calibration info</param>
        Sub New(ByVal f As FirmwareInfo, ByVal c As CalibrationInfo)
            fInfo = f
            cInfo = c

        End Sub


        Public fInfo As FirmwareInfo
        Public cInfo As CalibrationInfo

        Class CalibrationInfo
            Implements ICloneable

            Public Sub New()
            End Sub

            Public Sub New(r As DataRow)
                Me.Importa(r)
            End Sub

            Public Nome As String
            Public [Group] As String
            ''' <summary>
            ''' -1 lets FindUpdate treat a fresh instance as older than any stored revision of 0 or
            ''' more.
            ''' </summary>
            Public Rev As Integer = -1
            Public Firmware As String
            Public Hardware As String
            Public Data As String
            Public Crc32 As UInt32

            Public Binario As Byte()

            Public Ready As Boolean = False
            Public DoUpload As Boolean = False

            ''' <summary>
            ''' Copies one CALIBRATION row into typed fields. A non-numeric Rev or Crc32 throws
            ''' before Ready is set, so Ready marks a complete import.
            ''' </summary>
            Public Sub Importa(r As DataRow)
                Me.Nome = r(EcuUpdater.SectionCalibration.Nome.ToString()).ToString()

                ' Strips the extension case-insensitively, .BIN before .DAT. Example: "CAL01.bin"
                ' becomes "CAL01", and "X.DAT.BIN" becomes "X".
                If Me.Nome.ToUpper.EndsWith(".BIN") Then
                    Me.Nome = Me.Nome.Remove(Me.Nome.Length - ".BIN".Length, ".BIN".Length)
                End If
                If Me.Nome.ToUpper.EndsWith(".DAT") Then
                    Me.Nome = Me.Nome.Remove(Me.Nome.Length - ".DAT".Length, ".DAT".Length)
                End If

                Me.Group = CStr(r(EcuUpdater.SectionCalibration.Group.ToString()))
                Me.Rev = CInt(r(EcuUpdater.SectionCalibration.Rev.ToString()))
                Me.Firmware = CStr(r(EcuUpdater.SectionCalibration.Firmware.ToString()))
                Me.Hardware = CStr(r(EcuUpdater.SectionCalibration.Hardware.ToString()))
                Me.Data = CStr(r(EcuUpdater.SectionCalibration.Data.ToString()))
                Me.Crc32 = CUInt(r(EcuUpdater.SectionCalibration.Crc32.ToString()))

                Me.Binario = Base64.DecodeToBytes(CStr(r(EcuUpdater.SectionCalibration.Binario.ToString())))
                Me.Ready = True

            End Sub

            Public Function Clone() As Object Implements ICloneable.Clone
                Dim retv As New CalibrationInfo()
                retv.Nome = Me.Nome
                retv.Group = Me.Group
                retv.Rev = Me.Rev
                retv.Firmware = Me.Firmware
                retv.Hardware = Me.Hardware

                retv.Data = Me.Data
                retv.Crc32 = Me.Crc32

                ' The byte array is copied so that the clone and the original do not share the
                ' binary; the other fields are strings or values.
                If Me.Binario IsNot Nothing Then
                    retv.Binario = New Byte(Me.Binario.Length - 1) {}
                    Me.Binario.CopyTo(retv.Binario, 0)
                End If

                retv.Ready = Me.Ready
                retv.DoUpload = Me.DoUpload

                Return retv

            End Function

        End Class
        Class FirmwareInfo
            Implements ICloneable

            Public Sub New()

            End Sub

            Public Sub New(r As DataRow)
                Me.Importa(r)

            End Sub

            Public Nome As String
            Public Hardware As String
            Public ResetDiagOffset As Integer
            Public NomeCalibOffset As Integer
            Public NomeCalibLen As Integer
            Public Data As String
            Public Crc32 As UInt32

            Public Binario As Byte()

            Public Ready As Boolean = False
            Public DoUpload As Boolean = False

            ''' <summary>
            ''' Copies one FIRMWARE row; the offsets and length are stored as text and converted
            ''' with CInt, which throws on non-numeric text.
            ''' </summary>
            Public Sub Importa(r As DataRow)
                Me.Nome = r(EcuUpdater.SectionFirmware.Nome.ToString()).ToString()
                Me.Hardware = r(EcuUpdater.SectionFirmware.Hardware.ToString()).ToString()
                Me.ResetDiagOffset = CInt(r(EcuUpdater.SectionFirmware.ResetDiagOffset.ToString()))
                Me.NomeCalibOffset = CInt(r(EcuUpdater.SectionFirmware.NomeCalibOffset.ToString()))
                Me.NomeCalibLen = CInt(r(EcuUpdater.SectionFirmware.NomeCalibLen.ToString()))
                Me.Data = CStr(r(EcuUpdater.SectionFirmware.Data.ToString()))
                Me.Crc32 = CUInt(r(EcuUpdater.SectionFirmware.Crc32.ToString()))

                Me.Binario = Base64.DecodeToBytes(CStr(r(EcuUpdater.SectionFirmware.Binario.ToString())))

                Ready = True

            End Sub

            Public Function Clone() As Object Implements ICloneable.Clone
                Dim retv As New FirmwareInfo()
                retv.Nome = Me.Nome
                retv.Hardware = Me.Hardware
                retv.ResetDiagOffset = Me.ResetDiagOffset
                retv.NomeCalibOffset = Me.NomeCalibOffset
                retv.NomeCalibLen = Me.NomeCalibLen

                retv.Data = Me.Data
                retv.Crc32 = Me.Crc32

                ' Gives the clone its own copy of the binary, as in CalibrationInfo.Clone.
                If Me.Binario IsNot Nothing Then
                    retv.Binario = New Byte(Me.Binario.Length - 1) {}
                    Me.Binario.CopyTo(retv.Binario, 0)
                End If

                retv.Ready = Me.Ready
                retv.DoUpload = Me.DoUpload

                Return retv

            End Function

        End Class

    End Class


End Class
