' Keeps an archive of firmware images and their metadata in a DataSet that is loaded from and
' saved to a file, and lets a DataGridView edit it and query it for updates. The DataSet holds two
' tables: an archive table whose single row carries creation and modification dates, a revision
' counter and a note, and a software table with one row per image. Every load runs the section
' checks, which rebuild missing tables and add missing columns, so later code can index both
' tables without testing. GridHelper shows the software rows in the grid, and
' ImportGridSoftwareRows copies the edited grid back into the table and saves it. The Find methods
' pick the newest revision for a software's group and hardware.
Imports CommonLib


''' <summary>
''' Wraps one archive. _ds is created by each constructor path, and every public member reads or
''' writes it.
''' </summary>
Public Class EcuUpdateManager
    Private Const _TABLE_ARCHIVE As String = "TABLE_ARCHIVE"
    Private Const _TABLE_SOFTWARE As String = "TABLE_SOFTWARE"
    Private _file_name As String = ""
    ''' <summary>
    ''' Holds both tables. After construction it always contains the archive table with at least one
    ''' row and a software table with every SoftwareSectionColumns column.
    ''' </summary>
    Private _ds As DataSet


#Region "SECTION ARCHIVE"


    ''' <summary>
    ''' The declaration order must match the archive table's column order, because _archive indexes
    ''' row 0 by the enum's ordinal value.
    ''' </summary>
    Public Enum ArchiveSectionColumns
        UtcDateCreation
        UtcDateModification
        Rev
        Note
    End Enum
    Public ReadOnly Property ArchiveUtcDateCreation As String
        Get
            Return Me._archive(ArchiveSectionColumns.UtcDateCreation)
        End Get
    End Property
    Public ReadOnly Property ArchiveUtcDateModification As String
        Get
            Return Me._archive(ArchiveSectionColumns.UtcDateModification)
        End Get
    End Property
    ''' <summary>
    ''' Rev is stored as text, so the getter parses it with CInt. A note or a hand-edited file with
    ''' non-numeric text there makes the getter throw.
    ''' </summary>
    Public Property ArchiveRev As Integer
        Get
            Return CInt(Me._archive(ArchiveSectionColumns.Rev))
        End Get
        Set(value As Integer)
            Me._archive(ArchiveSectionColumns.Rev) = CStr(value)
        End Set
    End Property
    Public Property ArchiveNote As String
        Get
            Return Me._archive(ArchiveSectionColumns.Note)
        End Get
        Set(value As String)
            Me._archive(ArchiveSectionColumns.Note) = value
        End Set
    End Property
    ''' <summary>
    ''' Called by _save just before writing, so the file on disk always carries the time of its last
    ''' save in UTC. The "yyyy-MM-dd HH:mm:ss" text sorts in the same order as the times.
    ''' </summary>
    Private Sub UpdateArchiveUtcDateModification()
        Me._archive(ArchiveSectionColumns.UtcDateModification) = DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm:ss")
    End Sub
    ''' <summary>
    ''' Reads and writes through ArchiveRev, so a stored "4" becomes "5". Nothing here saves it; the
    ''' change reaches the file only at the next _save.
    ''' </summary>
    Public Sub UpdateArchiveRev()
        ArchiveRev += 1
    End Sub
    ''' <summary>
    ''' The enum is converted to an Integer, so it selects the column by position, not by name. Row
    ''' 0 always exists because _check_sections rebuilds an archive table that has no rows.
    ''' </summary>
    Private Property _archive(col As ArchiveSectionColumns) As String
        Get
            Return CStr(_ds.Tables(_TABLE_ARCHIVE).Rows(0)(col))
        End Get
        Set(value As String)
            _ds.Tables(_TABLE_ARCHIVE).Rows(0)(col) = value
        End Set
    End Property


#End Region
#Region "CONSTRUCTOR DISTRUCTOR"


    ''' <summary>
    ''' A path that does not exist yet gives a fresh default archive, and the name is still kept, so
    ''' the first save creates the file. Read errors and load errors are wrapped in new exceptions.
    ''' </summary>
    Public Sub New(file_name As String)
        If Not (IO.File.Exists(file_name)) Then
            Me._new()
        Else
            Dim b As Byte()

            ' load file
            Try
                b = IO.File.ReadAllBytes(file_name)
            Catch ex As Exception
                Throw New Exception("errore durante la lettura del file")
            End Try

            ' load content
            Try
                Me._load(b)
            Catch ex As Exception
                Throw New Exception("load error", ex)
            End Try

        End If

        ' set file nmae
        Me._file_name = file_name
    End Sub
    ''' <summary>
    ''' Builds the archive from bytes already in memory. No file name is set, so
    ''' ImportGridSoftwareRows, which saves, throws on an instance made this way until a name
    ''' exists.
    ''' </summary>
    Public Sub New(b As Byte())
        Try
            Me._load(b)
        Catch ex As Exception
            Throw New Exception("load error", ex)
        End Try
    End Sub
    Public Sub New()
        Me._new()
    End Sub
    ''' <summary>
    ''' Starts from an empty DataSet, so _check_sections creates both tables from their defaults.
    ''' </summary>
    Private Sub _new()
        Me._ds = New DataSet

        ' check sections
        Try
            Me._check_sections()
        Catch ex As Exception
            Throw New Exception("errore durante il caricamento delle sezioni")
        End Try
    End Sub
    ''' <summary>
    ''' A fresh DataSet is filled by DataSetManager.Read and then normalised by _check_sections, so
    ''' any table or column the stored data lacks is added before use.
    ''' </summary>
    Private Sub _load(b As Byte())
        Me._ds = New DataSet

        ' load dataset
        Try
            DataSetManager.Read(Me._ds, b)
        Catch ex As Exception
            Throw New Exception("errore durante la lettura del database")
        End Try

        ' check sections
        Try
            Me._check_sections()
        Catch ex As Exception
            Throw New Exception("errore durante il caricamento delle sezioni")
        End Try
    End Sub
    ''' <summary>
    ''' The archive table must have a row (one_row_required True) because the archive properties
    ''' read row 0. The software table may be empty.
    ''' </summary>
    Private Sub _check_sections()
        Dim cols As String()

        ' archive
        cols = [Enum].GetNames(GetType(ArchiveSectionColumns))
        If Not (Me._check_section(_TABLE_ARCHIVE, cols, True)) Then
            Me._create_default_section_archive()
        End If

        ' software
        cols = [Enum].GetNames(GetType(SoftwareSectionColumns))
        If Not (Me._check_section(_TABLE_SOFTWARE, cols, False)) Then
            Me._create_default_section_software()
        End If
    End Sub
    ''' <summary>
    ''' Returns False when the table is missing, so the caller builds a default one. Otherwise any
    ''' column that can't be read from row 0 is added as a String column and, when row 0 exists,
    ''' set to "" there. Existing rows and values are kept.
    ''' </summary>
    Private Function _check_section(table_name As String, cols As String(), one_row_required As Boolean) As Boolean
        If Not (Me._ds.Tables.Contains(table_name)) Then
            Return False
        End If

        ' Any failure while reading the column count is treated like a missing table, and the
        ' caller then builds a default one.
        Try
            Dim nc = Me._ds.Tables(table_name).Columns.Count
        Catch ex As Exception
            Return False
        End Try

        ' The empty table is removed first so that _create_default_section_archive can add one
        ' with the same name, holding a fresh row with both dates set to now and Rev "0".
        If one_row_required AndAlso Me._ds.Tables(table_name).Rows.Count = 0 Then
            Me._ds.Tables.Remove(Me._ds.Tables(table_name))
            Return False
        End If

        For i = 0 To cols.Length - 1
            Dim col = cols(i)
            ' This read is only a probe. On an empty software table Rows(0) throws for every name,
            ' so each enum column is added unless it is already there.
            Try
                Dim s = CStr(Me._ds.Tables(table_name).Rows(0)(col))
            Catch ex As Exception
                ' Adding fails harmlessly when the column already exists but its value could not
                ' be read; the next line still resets that cell to "" in a table with rows.
                Try : Me._ds.Tables(table_name).Columns.Add(col, GetType(String)) : Catch ex2 As Exception : End Try
                If Me._ds.Tables(table_name).Rows.Count > 0 Then Me._ds.Tables(table_name).Rows(0)(col) = ""
            End Try
        Next

        Return True
    End Function
    ''' <summary>
    ''' Columns are added in enum order, which keeps the ordinal indexing in _archive and in the row
    ''' constructor below in line with the names.
    ''' </summary>
    Private Sub _create_default_section_archive()
        ' add table
        Me._ds.Tables.Add(_TABLE_ARCHIVE)

        ' add columns
        Dim cols As String() = [Enum].GetNames(GetType(ArchiveSectionColumns))
        For i = 0 To cols.Length - 1
            Dim col = cols(i)
            Me._ds.Tables(_TABLE_ARCHIVE).Columns.Add(col, GetType(String))
        Next

        ' add default values
        Dim dr As DataRow = Me._ds.Tables(_TABLE_ARCHIVE).NewRow()
        ' Creation and modification times start equal. Later only the modification time changes,
        ' on each save.
        dr(ArchiveSectionColumns.UtcDateCreation) = DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm:ss")
        dr(ArchiveSectionColumns.UtcDateModification) = DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm:ss")
        dr(ArchiveSectionColumns.Rev) = "0"
        dr(ArchiveSectionColumns.Note) = ""
        Me._ds.Tables(_TABLE_ARCHIVE).Rows.Add(dr)
    End Sub
    ''' <summary>
    ''' Builds only the columns. A new archive therefore starts with no software rows, and
    ''' GetGroupNames and the Find methods return empty results.
    ''' </summary>
    Private Sub _create_default_section_software()
        ' add table
        Me._ds.Tables.Add(_TABLE_SOFTWARE)

        ' add columns
        Dim cols As String() = [Enum].GetNames(GetType(SoftwareSectionColumns))
        For i = 0 To cols.Length - 1
            Dim col = cols(i)
            Me._ds.Tables(_TABLE_SOFTWARE).Columns.Add(col, GetType(String))
        Next
    End Sub
    ''' <summary>
    ''' Needs a file name, which only the path constructor sets, and throws otherwise. The
    ''' modification stamp is written into the DataSet before the write, so a failed write still
    ''' leaves the new stamp in memory.
    ''' </summary>
    Private Sub _save()
        If Me._file_name = "" Then
            Throw New Exception("nome file non specificato")
        End If

        Me.UpdateArchiveUtcDateModification()

        Try
            DataSetManager.Write(Me._ds, Me._file_name, False)
        Catch ex As Exception
            Throw New Exception("errore durante il salvataggio del file")
        End Try
    End Sub
    Private Sub _save(file_name As String)
        Me._file_name = file_name

        Me.UpdateArchiveUtcDateModification()

        Try
            DataSetManager.Write(Me._ds, Me._file_name, False)
        Catch ex As Exception
            Throw New Exception("errore durante il salvataggio del file")
        End Try
    End Sub


#End Region
#Region "METODI PUBBLICI SECTION SOFTWARE"


    ''' <summary>
    ''' Each grid column index is this ordinal: 0 FileName, 1 SoftwareName, 2 CalibName, 3 Hardware,
    ''' 7 Group, 8 Rev, 11 DateTime, 12 Crc32, 13 Binary. GridHelper, ImportGridSoftwareRows and
    ''' AddRows all rely on this order.
    ''' </summary>
    Public Enum SoftwareSectionColumns
        FileName
        SoftwareName
        CalibName
        Hardware
        ResetDiagOffset
        NameCalibOffset
        NameCalibLength
        Group
        Rev
        ResetEEflag
        UpdateCond
        DateTime
        Crc32
        Binary
    End Enum
    ''' <summary>
    ''' Returns the live collection, so changes to its rows change the archive and are written at
    ''' the next save.
    ''' </summary>
    Public Function GetTableSoftwareRows() As DataRowCollection
        Return Me._ds.Tables(_TABLE_SOFTWARE).Rows
    End Function
    ''' <summary>
    ''' Replaces the whole software table with the grid's contents and saves at once. If Clear fails
    ''' because the table is missing, the table is rebuilt first.
    ''' </summary>
    Public Sub ImportGridSoftwareRows(ByRef rows As DataGridViewRowCollection)
        Try : Me._ds.Tables(_TABLE_SOFTWARE).Rows.Clear() : Catch ex As Exception : Me._create_default_section_software() : End Try
        Dim hs As String() = [Enum].GetNames(GetType(SoftwareSectionColumns))
        For Each r As DataGridViewRow In rows
            Dim nr = Me._ds.Tables(_TABLE_SOFTWARE).NewRow()

            ' Grid cell i is copied into the column named by enum entry i, so the grid columns
            ' must be in enum order, as GridHelper.InitColumns builds them. A cell that cannot be
            ' read is stored as "".
            For i = 0 To hs.Length - 1
                Dim v As String
                Try
                    v = CStr(r.Cells(i).Value)
                Catch ex As Exception
                    v = ""
                End Try
                nr(hs(i)) = v
            Next

            Me._ds.Tables(_TABLE_SOFTWARE).Rows.Add(nr)
        Next

        Me._save()
    End Sub
    ''' <summary>
    ''' Returns each distinct Group value once, sorted. Rows whose group is "" appear as an empty
    ''' entry, which sorts first.
    ''' </summary>
    Public Function GetGroupNames() As List(Of String)
        Dim l As New List(Of String)

        ' elenco gruppi
        For Each r As DataRow In Me.GetTableSoftwareRows
            ' Column by ordinal, the same position that the name Group has in a table built in
            ' enum order.
            Dim s = CStr(r(SoftwareSectionColumns.Group))
            If Not (l.Contains(s)) Then l.Add(s)
        Next

        ' sort
        l.Sort()

        Return l
    End Function
    ''' <summary>
    ''' Returns every row with that software name, whatever its calibration. They are ordered by
    ''' Group and then by Rev ascending, so the oldest revision of each group comes first.
    ''' </summary>
    Public Function FindSoftwareByName(p_software_name As String) As SoftwareInfoCollection
        Dim result As New SoftwareInfoCollection
        For Each r As DataRow In Me.GetTableSoftwareRows
            If r(SoftwareSectionColumns.SoftwareName) = p_software_name Then
                Dim si As New SoftwareInfo(r)
                result.Add(si)
            End If
        Next

        ' sort by rev asc
        result.Sort(AddressOf SoftwareInfoCollection.CompareSoftwareInfoByRev)

        Return result
    End Function
    ''' <summary>
    ''' Hardware may hold one value or a comma-separated list. For example, "HW1, HW2" splits into
    ''' "HW1" and " HW2", and the trimmed "HW2" matches a request for HW2. An exact match of the
    ''' whole text is tried first.
    ''' </summary>
    Public Function FindSoftwareByGroupAndHardware(p_group As String, p_hardware As String) As SoftwareInfoCollection
        Dim result As New SoftwareInfoCollection
        For Each r As DataRow In Me.GetTableSoftwareRows
            If r(SoftwareSectionColumns.Group) = p_group Then
                Dim hshs = r(SoftwareSectionColumns.Hardware).ToString()
                If hshs = p_hardware Then
                    ' hardware found (exact match)
                    Dim si As New SoftwareInfo(r)
                    result.Add(si)
                Else
                    ' search if is in []
                    Dim hhs = hshs.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
                    If hhs.Length <> 0 Then
                        If hhs.Length = 1 Then
                            If r(SoftwareSectionColumns.Hardware) = p_hardware Then
                                ' hardware found (singolo hardware)
                                Dim sit As New SoftwareInfo(r)
                                result.Add(sit)
                            End If
                        Else
                            Dim rf = False
                            For Each s In hhs
                                If s.Trim = p_hardware Then rf = True
                            Next
                            If rf Then
                                ' hardware found
                                Dim sit As New SoftwareInfo(r)
                                result.Add(sit)
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' sort by rev asc
        result.Sort(AddressOf SoftwareInfoCollection.CompareSoftwareInfoByRev)

        ' reverse for most recent
        result.Reverse()

        Return result
    End Function
    ''' <summary>
    ''' Returns the first row whose software name and calibration both match, or Nothing. Later
    ''' duplicates are ignored.
    ''' </summary>
    Public Function FindSoftwareByNameAndCalib(p_software_name As String, p_calibration_name As String) As SoftwareInfo
        For Each r As DataRow In Me.GetTableSoftwareRows
            If r(SoftwareSectionColumns.SoftwareName) = p_software_name AndAlso r(SoftwareSectionColumns.CalibName) = p_calibration_name Then
                Return New SoftwareInfo(r)
            End If
        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' Relies on FindSoftwareByGroupAndHardware returning the highest Rev first. For rows with Rev
    ''' 2, 5 and 3 it returns the row with Rev 5.
    ''' </summary>
    Public Function FindLastSoftwareRev(p_group As String, p_hardware As String) As SoftwareInfo
        Dim l = Me.FindSoftwareByGroupAndHardware(p_group, p_hardware)
        If l.Count = 0 Then Return Nothing

        Return l(0)
    End Function
    ''' <summary>
    ''' Finds the installed image's row, then the newest row sharing its group and its hardware
    ''' text. That row is returned only when its Rev differs: installed Rev 3 with newest 5 gives
    ''' the Rev 5 record, and equal revisions give Nothing. Nothing is also returned when the
    ''' installed pair is not in the archive.
    ''' </summary>
    Public Function FindNewVersion(p_software_name As String, p_calibration_name As String) As SoftwareInfo
        Dim si = Me.FindSoftwareByNameAndCalib(p_software_name, p_calibration_name)
        If si Is Nothing Then Return Nothing

        ' si.Hardware is the full stored text, so a row carrying a list such as "HW1, HW2" still
        ' matches itself through the exact-text test.
        Dim lsi = Me.FindLastSoftwareRev(si.Group, si.Hardware)
        If lsi Is Nothing Then Return Nothing

        If si.Rev = lsi.Rev Then Return Nothing

        Return lsi
    End Function


#End Region


    ''' <summary>
    ''' A typed copy of one software row, detached from the DataSet. Ready shows whether
    ''' ImportDataRow finished parsing every field.
    ''' </summary>
    Public Class SoftwareInfo
        Implements ICloneable
        Public FileName As String
        Public SoftwareName As String
        Public CalibName As String
        Public Hardware As String
        Public ResetDiagOffset As Integer
        Public NameCalibOffset As Integer
        Public NameCalibLength As Integer
        Public Group As String
        ''' <summary>
        ''' -1 marks a record that has not been filled from a row.
        ''' </summary>
        Public Rev As Integer = -1
        Public ResetEEflag As Integer = 0
        Public UpdateCond As String
        Public DateTime As String
        Public Crc32 As UInt32
        Public Binary As Byte()
        Public Ready As Boolean = False
        Public DoUpload As Boolean = False
        Public Sub New()
            Me.Ready = False
            Me.DoUpload = False
        End Sub
        Public Sub New(r As DataRow)
            Me.Ready = False
            Me.DoUpload = False
            Me.ImportDataRow(r)
        End Sub
        ''' <summary>
        ''' Columns are looked up by name here, unlike the ordinal lookups above. CInt and CUInt
        ''' throw on empty or non-numeric text, for example a blank Rev, and in that case Ready
        ''' stays False.
        ''' </summary>
        Public Sub ImportDataRow(r As DataRow)
            Me.FileName = r(SoftwareSectionColumns.FileName.ToString).ToString
            Me.SoftwareName = r(SoftwareSectionColumns.SoftwareName.ToString).ToString
            Me.CalibName = r(SoftwareSectionColumns.CalibName.ToString).ToString
            Me.Hardware = r(SoftwareSectionColumns.Hardware.ToString).ToString
            Me.ResetDiagOffset = CInt(r(SoftwareSectionColumns.ResetDiagOffset.ToString).ToString)
            Me.NameCalibOffset = CInt(r(SoftwareSectionColumns.NameCalibOffset.ToString).ToString)
            Me.NameCalibLength = CInt(r(SoftwareSectionColumns.NameCalibLength.ToString).ToString)
            Me.Group = r(SoftwareSectionColumns.Group.ToString).ToString
            Me.Rev = CInt(r(SoftwareSectionColumns.Rev.ToString).ToString)
            Me.ResetEEflag = CInt(r(SoftwareSectionColumns.ResetEEflag.ToString).ToString)
            Me.UpdateCond = r(SoftwareSectionColumns.UpdateCond.ToString).ToString
            Me.DateTime = r(SoftwareSectionColumns.DateTime.ToString).ToString
            Me.Crc32 = CUInt(r(SoftwareSectionColumns.Crc32.ToString).ToString)
            ' Binary holds the whole image file as Base64 text, as GridHelper.AddRow stores it.
            Me.Binary = Base64.DecodeToBytes(CStr(r(SoftwareSectionColumns.Binary.ToString)))
            Me.Ready = True
        End Sub
        ''' <summary>
        ''' Binary is copied into a new array, so changing the clone's bytes leaves the original
        ''' untouched. The other fields are strings and values.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim si As New SoftwareInfo
            si.FileName = Me.FileName
            si.SoftwareName = Me.SoftwareName
            si.CalibName = Me.CalibName
            si.Hardware = Me.Hardware
            si.ResetDiagOffset = Me.ResetDiagOffset
            si.NameCalibOffset = Me.NameCalibOffset
            si.NameCalibLength = Me.NameCalibLength
            si.Group = Me.Group
            si.Rev = Me.Rev
            si.ResetEEflag = Me.ResetEEflag
            si.UpdateCond = Me.UpdateCond
            si.DateTime = Me.DateTime
            si.Crc32 = Me.Crc32
            If Me.Binary IsNot Nothing Then
                si.Binary = New Byte(Me.Binary.Length - 1) {}
                Me.Binary.CopyTo(si.Binary, 0)
            End If
            si.Ready = Me.Ready
            si.DoUpload = Me.DoUpload
            Return si
        End Function
    End Class
    Public Class SoftwareInfoCollection
        Inherits List(Of SoftwareInfo)
        ''' <summary>
        ''' Orders by Group and then by Rev. For example ("A",3) comes before ("A",5), and both come
        ''' before ("B",1). A Nothing Group throws.
        ''' </summary>
        Public Shared Function CompareSoftwareInfoByRev(x As SoftwareInfo, y As SoftwareInfo) As Integer
            Dim z = x.Group.CompareTo(y.Group)
            If z = 0 Then z = x.Rev.CompareTo(y.Rev)
            Return z
        End Function
    End Class


#Region "GRID HELPER"


    ''' <summary>
    ''' Binds the software table to a DataGridView whose columns follow SoftwareSectionColumns. It
    ''' also sorts on header clicks and colours rows that share Group and Hardware.
    ''' </summary>
    Public Class GridHelper
        ''' <summary>
        ''' Display settings for one column. By default it is left-aligned, sorts automatically, can
        ''' be edited and is visible.
        ''' </summary>
        Public Class ColumnProp
            Public Text As String
            Public SortMode As DataGridViewColumnSortMode
            Public Alignment As DataGridViewContentAlignment
            Public IsReadOnly As Boolean = False
            Public IsVisible As Boolean = True
            Public Sub New(p_text As String)
                Me.Text = p_text
                Me.Alignment = DataGridViewContentAlignment.MiddleLeft
                Me.SortMode = DataGridViewColumnSortMode.Automatic
            End Sub
        End Class
        Public Class ColumnPropCollection
            Inherits List(Of ColumnProp)
        End Class


        Private _props As ColumnPropCollection
        Private WithEvents _g As DataGridView
        ''' <summary>
        ''' The _props indexes follow the enum: numeric columns 4, 5, 6, 8 and 12 are right-aligned,
        ''' 9 is centred, FileName, DateTime, Crc32 and Binary are read-only, and Binary is hidden.
        ''' </summary>
        Public Sub New(ByRef g As DataGridView)
            Me._props = New ColumnPropCollection
            Me._g = g

            Dim hs As String() = [Enum].GetNames(GetType(SoftwareSectionColumns))
            For i = 0 To hs.Length - 1
                Me._props.Add(New ColumnProp(hs(i)))
            Next

            Me._props(4).Alignment = DataGridViewContentAlignment.MiddleRight
            Me._props(5).Alignment = DataGridViewContentAlignment.MiddleRight
            Me._props(6).Alignment = DataGridViewContentAlignment.MiddleRight
            Me._props(8).Alignment = DataGridViewContentAlignment.MiddleRight
            Me._props(9).Alignment = DataGridViewContentAlignment.MiddleCenter
            Me._props(10).Alignment = DataGridViewContentAlignment.MiddleLeft
            Me._props(12).Alignment = DataGridViewContentAlignment.MiddleRight

            Me._props(4).SortMode = DataGridViewColumnSortMode.NotSortable
            Me._props(5).SortMode = DataGridViewColumnSortMode.NotSortable
            Me._props(6).SortMode = DataGridViewColumnSortMode.NotSortable
            Me._props(9).SortMode = DataGridViewColumnSortMode.NotSortable
            Me._props(10).SortMode = DataGridViewColumnSortMode.NotSortable
            Me._props(12).SortMode = DataGridViewColumnSortMode.NotSortable
            Me._props(13).SortMode = DataGridViewColumnSortMode.NotSortable

            Me._props(0).IsReadOnly = True
            Me._props(11).IsReadOnly = True
            Me._props(12).IsReadOnly = True
            Me._props(13).IsReadOnly = True

            Me._props(13).IsVisible = False
        End Sub
        Private Sub _g_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles _g.ColumnHeaderMouseClick
            Me._sort_rows(e.ColumnIndex)
        End Sub
        ''' <summary>
        ''' dir and s are Static, so they persist between clicks on this instance. Clicking the same
        ''' column again flips the direction, and a different column starts ascending. init_dir
        ''' forces ascending whatever the toggle chose.
        ''' </summary>
        Private Sub _sort_rows(column_index As Integer, Optional init_dir As Boolean = False)
            Dim c = Me._g.Columns(column_index)
            If c.SortMode = DataGridViewColumnSortMode.NotSortable Then Return
            Static dir As SortOrder = SortOrder.None
            Static s As String = ""

            ' inverti ordinamento
            If dir = SortOrder.None Then
                dir = SortOrder.Ascending
            Else
                If s = c.Name Then
                    If dir = SortOrder.Ascending Then
                        dir = SortOrder.Descending
                    Else
                        dir = SortOrder.Ascending
                    End If
                Else
                    dir = SortOrder.Ascending
                End If
            End If


            s = c.Name
            If init_dir Then dir = SortOrder.Ascending
            Select Case c.Index
                ' Any grouping column sorts by Group, Hardware, Rev, SoftwareName and then
                ' CalibName, so each group and hardware pair forms a block ordered by revision,
                ' and the blocks are coloured.
                Case 3, 7, 8, 9, 10

                    Dim cols = New Integer() {7, 3, 8, 1, 2}
                    Me._g.Sort(New _g_RowComparer(dir, cols))

                    colora_righe(True)

                Case 1
                    Dim cols = New Integer() {1, 2, 3}
                    Me._g.Sort(New _g_RowComparer(dir, cols))
                    colora_righe(False)

                Case 2
                    Dim cols = New Integer() {2, 1, 3}
                    Me._g.Sort(New _g_RowComparer(dir, cols))
                    colora_righe(False)

                Case Else
                    Dim cols = New Integer() {c.Index}
                    Me._g.Sort(New _g_RowComparer(dir, cols))
                    colora_righe(False)

            End Select
        End Sub
        ''' <summary>
        ''' Alternates LightYellow and Azure each time the Hardware plus Group key changes. For keys
        ''' A, A, B the colours are yellow, yellow, azure. The key always contains a space, so it
        ''' never equals the initial "", and the first row always starts a band. Other sorts reset
        ''' the three cells to white.
        ''' </summary>
        Private Sub colora_righe(bygroup As Boolean)
            If bygroup Then
                Dim last As String = ""
                Dim c As Color
                Dim h As Integer = 0
                For Each r As DataGridViewRow In Me._g.Rows
                    Dim s As String = r.Cells(3).Value & " " & r.Cells(7).Value
                    If last <> s Then
                        last = s
                        If h = 0 Then
                            h = 1
                            c = Color.LightYellow
                        Else
                            h = 0
                            c = Color.Azure
                        End If
                    End If
                    r.Cells(3).Style.BackColor = c
                    r.Cells(7).Style.BackColor = c
                    r.Cells(8).Style.BackColor = c
                Next
            Else
                For Each r As DataGridViewRow In Me._g.Rows
                    r.Cells(3).Style.BackColor = Color.White
                    r.Cells(7).Style.BackColor = Color.White
                    r.Cells(8).Style.BackColor = Color.White
                Next
            End If
        End Sub
        ''' <summary>
        ''' Compares grid rows over a list of column indexes, moving on to the next column only
        ''' while the values are equal. SortOrder.None leaves the multiplier at 1, which sorts
        ''' ascending.
        ''' </summary>
        Private Class _g_RowComparer
            Implements IComparer
            Private _sort_order_modifier As Integer = 1
            Private _cols As Integer()
            Public Sub New(ByVal sort_order As SortOrder, ByVal cols As Integer())
                If sort_order = SortOrder.Descending Then
                    _sort_order_modifier = -1
                ElseIf sort_order = SortOrder.Ascending Then
                    _sort_order_modifier = 1
                End If

                Me._cols = cols
            End Sub
            Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
                Try
                    Dim row_x = DirectCast(x, DataGridViewRow)
                    Dim row_y = DirectCast(y, DataGridViewRow)
                    Dim result As Integer = 0

                    For Each c In Me._cols
                        ' If either value is Nothing, that column counts as equal and the next
                        ' column decides.
                        If row_x.Cells(c).Value IsNot Nothing And row_y.Cells(c).Value IsNot Nothing Then
                            Dim n = row_x.Cells(c).ValueType.Name
                            Select Case n
                                Case "Int32"
                                    ' Int32 cells are subtracted. Any other type is compared as
                                    ' text, so "10" sorts before "9".
                                    result = row_x.Cells(c).Value - row_y.Cells(c).Value
                                Case Else
                                    result = String.Compare(row_x.Cells(c).Value.ToString, row_y.Cells(c).Value.ToString)
                            End Select
                        Else
                            result = 0
                        End If

                        If result <> 0 Then Exit For
                    Next

                    Return result * _sort_order_modifier

                Catch ex As Exception
                    ' Any failure, such as a bad cast or an index out of range, makes the two rows
                    ' count as equal rather than stopping the sort.
                    Return 0
                End Try
            End Function
        End Class

        ''' <summary>
        ''' The enum name is used as both header and Name, and _sort_rows compares that Name to tell
        ''' a repeat click on the same column from a click on another. Read-only columns get a grey
        ''' background.
        ''' </summary>
        Private Function _build_column(ByRef prop As ColumnProp) As DataGridViewTextBoxColumn
            Dim c As New DataGridViewTextBoxColumn
            c.HeaderText = prop.Text
            c.Name = prop.Text
            c.SortMode = prop.SortMode
            c.DefaultCellStyle.Alignment = prop.Alignment
            If prop.IsReadOnly Then
                c.DefaultCellStyle.BackColor = Color.LightGray
                c.ReadOnly = True
            End If
            If Not (prop.IsVisible) Then c.Visible = False
            Return c
        End Function
        ''' <summary>
        ''' Rows are cleared before the columns are rebuilt, then columns are added in _props order,
        ''' which is enum order.
        ''' </summary>
        Public Sub InitColumns()
            Me.ClearRows()

            Me._g.Columns.Clear()
            For Each p In Me._props
                Me._g.Columns.Add(Me._build_column(p))
            Next

            Me.AutoSizeColumns()
        End Sub
        ''' <summary>
        ''' Stops at ColumnCount - 2, so the last column, the hidden Binary Base64 text, is never
        ''' measured.
        ''' </summary>
        Public Sub AutoSizeColumns()
            For i = 0 To Me._g.ColumnCount - 2
                Me._g.AutoResizeColumn(i, DataGridViewAutoSizeColumnMode.AllCells)
            Next
        End Sub
        Public Sub ClearRows()
            Me._g.Rows.Clear()
        End Sub
        ''' <summary>
        ''' Reads the whole file and takes its CRC32. A name ending in .S19 (any letter case) is
        ''' parsed as Motorola S19, which also yields a calibration name from offset 794 and length
        ''' 16. Any other file is read as Intel HEX, and its calibration stays "".
        ''' </summary>
        Public Sub AddRow(nome_file As String)
            Dim data As Byte() = IO.File.ReadAllBytes(nome_file)
            Dim crc32 = (New Checksum.CRC_32).Compute(data, CUInt(data.Length))
            Dim sw_name As String
            Dim calib_name As String = ""
            If nome_file.ToUpper.EndsWith(".S19") Then
                sw_name = LC02.Utils.SearchFirmwareName(New FileFormatMotorolaS19Blocks(data))
                calib_name = LC02.Utils.GetCalibrationName(New FileFormatMotorolaS19Blocks(data), 794, 16)
            Else
                sw_name = LC02.Utils.SearchFirmwareName(New FileFormatIntelHex(data))
            End If

            Dim hs As String() = [Enum].GetNames(GetType(SoftwareSectionColumns))
            Dim r As New DataGridViewRow
            r.CreateCells(Me._g)
            ' Every cell starts as "" and read-only columns are locked per cell. Then the known
            ' fields are filled in, leaving Hardware, Group and UpdateCond empty for the user.
            For i = 0 To hs.Length - 1
                r.Cells(i).Value = ""
                If Me._props(i).IsReadOnly Then
                    r.Cells(i).ReadOnly = True
                End If
            Next

            r.Cells(0).Value = IO.Path.GetFileName(nome_file)
            r.Cells(1).Value = sw_name
            r.Cells(2).Value = calib_name
            r.Cells(4).Value = 0
            ' The same offset and length that were used to read the calibration name are shown in
            ' the NameCalibOffset and NameCalibLength columns.
            r.Cells(5).Value = 794
            r.Cells(6).Value = 16
            r.Cells(7).Value = ""
            r.Cells(8).Value = 0
            r.Cells(9).Value = 0
            r.Cells(10).Value = ""
            r.Cells(11).Value = DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm:ss")
            r.Cells(12).Value = crc32
            ' The whole file is stored as Base64 so that ExportSelectedRow can write it back byte
            ' for byte.
            r.Cells(13).Value = Base64.EncodeFromBytes(data)

            Me._g.Rows.Add(r)

            Me.AutoSizeColumns()
        End Sub
        ''' <summary>
        ''' DataRow columns are read by name and written to grid cells by the same index, which
        ''' requires the grid columns from InitColumns. It ends sorted ascending by the Group block
        ''' order.
        ''' </summary>
        Public Sub AddRows(ByRef rows As DataRowCollection)
            Dim hs As String() = [Enum].GetNames(GetType(SoftwareSectionColumns))
            For Each dr As DataRow In rows
                Dim r As New DataGridViewRow
                r.CreateCells(Me._g)
                For i = 0 To hs.Length - 1
                    r.Cells(i).Value = dr(hs(i))
                    If Me._props(i).IsReadOnly Then
                        r.Cells(i).ReadOnly = True
                    End If
                Next

                Me._g.Rows.Add(r)
            Next

            If Me._g.Rows.Count > 0 Then
                Me.AutoSizeColumns()
            End If

            Me._sort_rows(7, True)
        End Sub
        ''' <summary>
        ''' Uses the first selected row, or else the row of the first selected cell. With nothing
        ''' selected it does nothing. The Binary cell is decoded and written to the path chosen in
        ''' the save dialog.
        ''' </summary>
        Public Sub ExportSelectedRow()
            Dim ri As Integer = -1

            Dim key_rows = Me._g.SelectedRows
            If key_rows.Count > 0 Then
                ri = key_rows(0).Index
            Else
                Dim key_cells = Me._g.SelectedCells
                If key_cells.Count > 0 Then
                    ri = key_cells(0).RowIndex
                End If
            End If

            If ri >= 0 Then
                Dim r = Me._g.Rows(ri)
                Dim v_binary = r.Cells(13).Value
                Dim v_name = r.Cells(0).Value

                Dim d As New Dialog.DialogExt(Dialog.DialogExt.TipoFile.HEX, "Esporta file", CStr(v_name))
                Dim dr As DialogResult = d.SaveFile

                If dr = DialogResult.OK Then
                    Dim data As Byte() = Base64.DecodeToBytes(CStr(v_binary))
                    IO.File.WriteAllBytes(d.GetFileName, data)
                End If
            End If
        End Sub
    End Class


#End Region
#Region "STATIC UTILS"


    Public Class Utils

        ''' <summary>
        ''' Accepts exactly 11 characters: two uppercase letters A–Z, six digits, then 'G' or 'M',
        ''' then two digits. For example "AB123456G01" passes, and "AB123456X01" fails at position
        ''' 8.
        ''' </summary>
        Public Shared Function CheckSoftwareName(nome As String) As Boolean
            If nome.Length <> 11 Then Return False

            Dim code As Integer

            For i = 0 To 1
                code = Asc(nome(i))
                If code < 65 Or code > 90 Then Return False
            Next

            For i = 2 To 7
                code = Asc(nome(i))
                If code < 48 Or code > 57 Then Return False
            Next

            code = Asc(nome(8))
            If code <> 71 And code <> 77 Then Return False

            For i = 9 To 10
                code = Asc(nome(i))
                If code < 48 Or code > 57 Then Return False
            Next

            Return True
        End Function
    End Class


#End Region
End Class
