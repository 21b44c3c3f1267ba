' Wraps the Windows Forms open and save file dialogs. The module-level functions each build a
' dialog with a fixed or given title and a single-type filter, show it modally and return the
' chosen path, or an empty string when the user does not confirm. DialogExt instead takes a bit
' combination of file types and turns it into a filter string and a starting filter index. It
' keeps the last dialog it showed, and afterwards maps the chosen filter or extension back to one
' type. Its query methods are only meaningful after OpenFile or SaveFile has run.
Imports System.Windows.Forms

Public Module Dialog
    ''' <summary>
    ''' Returns the full path for an OK result and an empty string for any other result, so callers
    ''' test for "" rather than Nothing.
    ''' </summary>
    Public Function OpenHexFile(Optional title As String = "Select hex file") As String
        Dim d As New OpenFileDialog
        d.Title = title
        d.FileName = ""
        d.Filter = "Hex files (*.hex)|*.hex|All files (*.*)|*.*"
        d.FilterIndex = 0
        d.RestoreDirectory = False

        If d.ShowDialog() = DialogResult.OK Then
            Return d.FileName
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Same contract as OpenHexFile but with a text filter; the title parameter lets the wrappers
    ''' below reuse it with their own prompts.
    ''' </summary>
    Public Function OpenTxtFile(Optional title As String = "Select text file") As String
        Dim d As New OpenFileDialog
        d.Title = title
        d.FileName = ""
        d.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
        d.FilterIndex = 0
        d.RestoreDirectory = False

        If d.ShowDialog() = DialogResult.OK Then
            Return d.FileName
        End If
        Return ""
    End Function

    Public Function OpenTxtST10FlasherDump() As String
        Return OpenTxtFile("Select ST10 Flasher dump file")
    End Function

    Public Function OpenTxtEEpromDescriptor() As String
        Return OpenTxtFile("Select EEprom descriptor file")
    End Function

    ''' <summary>
    ''' Unlike the open functions, the title is fixed and no initial file name is cleared or set; an
    ''' empty string again means the save was not confirmed.
    ''' </summary>
    Public Function SaveHexFile() As String
        Dim d As New SaveFileDialog
        d.Title = "Output file name"
        d.Filter = "Hex files (*.hex)|*.hex|All files (*.*)|*.*"
        d.FilterIndex = 0
        d.RestoreDirectory = False

        If d.ShowDialog() = DialogResult.OK Then
            Return d.FileName
        End If
        Return ""
    End Function

    Public Function SaveS19File() As String
        Dim d As New SaveFileDialog
        d.Title = "Output file name"
        d.Filter = "S19 files (*.s19)|*.s19|All files (*.*)|*.*"
        d.FilterIndex = 0
        d.RestoreDirectory = False

        If d.ShowDialog() = DialogResult.OK Then
            Return d.FileName
        End If
        Return ""
    End Function


    Public Function SaveBinFile() As String
        Dim d As New SaveFileDialog
        d.Title = "Output file name"
        d.Filter = "bin files (*.bin)|*.bin|All files (*.*)|*.*"
        d.FilterIndex = 0
        d.RestoreDirectory = False

        If d.ShowDialog() = DialogResult.OK Then
            Return d.FileName
        End If
        Return ""
    End Function

    Public Function SaveTxtFile(Optional title As String = "Select text file") As String
        Dim d As New SaveFileDialog
        d.Title = title
        d.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
        d.FilterIndex = 0
        d.RestoreDirectory = False

        If d.ShowDialog() = DialogResult.OK Then
            Return d.FileName
        End If
        Return ""
    End Function

    Public Class DialogExt
        ''' <summary>
        ''' Flag values are distinct powers of two, so several types can be combined with Or; ERRORE
        ''' sets all low 16 bits and serves only as a failure result. The loops below rely on
        ''' Enum.GetValues and GetNames being sorted by value, so index 0 is ALL, indices 1 to 14
        ''' are TXT through CALIBRATION, and the last index is ERRORE.
        ''' </summary>
        Public Enum TipoFile
            ALL = 0
            TXT = 1
            BIN = 2
            HEX = 4
            S19 = 8
            A2L = 16
            LOG = 32
            ZIP = 64
            XML = 128
            UCF = 256
            UCF2 = 512
            DA2 = 1024
            DAT = 2048
            WORKSPACE = 4096
            CALIBRATION = 8192
            ERRORE = 65535
        End Enum

        ''' <summary>
        ''' Dialog from the most recent OpenFile or SaveFile; Nothing until one of them runs, which
        ''' GetFileName and GetTipoFile check for.
        ''' </summary>
        Private _d As FileDialog
        Private _tipo_file As TipoFile = TipoFile.ALL
        Private _titolo As String = ""
        Private _default_file As String = ""
        ''' <summary>
        ''' Descriptions in the same order as the flag members TXT to CALIBRATION: entry i - 1
        ''' belongs to enum index i, so a new type needs its text inserted at the matching position.
        ''' </summary>
        Private _tipi_desc() As String = {"Text files (*.txt)|*.txt",    'TXT
                                        "Binary files (*.bin)|*.bin",    'BIN
                                        "hex files (*.hex)|*.hex",       'HEX
                                        "s19 files (*.s19)|*.s19",       'S19
                                        "A2L files (*.a2l)|*.a2l",       'A2L
                                        "log files (*.log)|*.log",       'LOG
                                        "Zip files (*.zip)|*.zip",       'ZIP
                                        "Xml files (*.xml)|*.xml",       'XML
                                        "Ucf files (*.ucf)|*.ucf",       'UCF
                                        "Ucf_v2 files (*.ucf2)|*.ucf2",  'UCF2
                                        "Calibration files (*.da2)|*.da2", 'DA2
                                        "Dat files (*.dat)|*.dat",       'DAT
                                          "Workspace files (*.workspace)|*.workspace",  'WORKSPACE
                                          "Calibration files (*.calibration)|*.calibration"} 'CALIBRATION



        ''' <summary>
        ''' The overloads differ only in how many of type, title and default file they set; omitted
        ''' values become ALL and empty strings, and OpenFile and SaveFile later substitute a
        ''' default title for an empty one.
        ''' </summary>
        Public Sub New()
            _tipo_file = TipoFile.ALL
            _titolo = ""
            _default_file = ""
        End Sub
        Public Sub New(ByVal p_tipo_file As TipoFile)
            _tipo_file = p_tipo_file
            _titolo = ""
            _default_file = ""
        End Sub
        Public Sub New(ByVal p_tipo_file As TipoFile, ByVal p_titolo As String)
            _tipo_file = p_tipo_file
            _titolo = p_titolo
            _default_file = ""
        End Sub
        Public Sub New(ByVal p_tipo_file As TipoFile, ByVal p_titolo As String, ByVal p_default_file As String)
            _tipo_file = p_tipo_file
            _titolo = p_titolo
            _default_file = p_default_file
        End Sub

        ''' <summary>
        ''' Puts All files first, then one description per selected flag in enum order. For TXT Or
        ''' HEX (value 5) it yields All files, then the text pair, then the hex pair, which gives
        ''' filter indices 1, 2 and 3.
        ''' </summary>
        Private Function _set_filter() As String
            Dim f As String

            f = "All files (*.*)|*.*"
            Dim tipi = [Enum].GetValues(GetType(TipoFile))
            For i = 1 To tipi.Length - 2                  ' Non considero TipoFile.ALL e TipoFile.ERRORE
                If (_tipo_file And tipi(i)) <> 0 Then     ' SE il tipo di file presente nella sua rappresentazione binaria
                    f = f & "|" & _tipi_desc(i - 1)
                End If
            Next

            Return f
        End Function
        ''' <summary>
        ''' Counts the selected flags: with exactly one, index 2 preselects that type's own filter
        ''' right after All files; with none or several, index 1 keeps All files selected.
        ''' </summary>
        Private Function _set_filter_index() As Integer
            Dim f As Integer = 0
            Dim tipi = [Enum].GetValues(GetType(TipoFile))
            For i = 1 To tipi.Length - 2                  ' Non considero TipoFile.ALL e TipoFile.ERRORE
                If (_tipo_file And tipi(i)) <> 0 Then     ' SE il tipo di file presente nella sua rappresentazione binaria
                    ' Ho trovato almeno UNA corrispondenza
                    f += 1
                End If
            Next
            If f = 1 Then
                Return 2
            Else
                Return 1
            End If


        End Function

        ''' <summary>
        ''' Each call creates a new dialog and replaces _d, so later queries describe this dialog;
        ''' callers should check for DialogResult.OK before reading GetFileName.
        ''' </summary>
        Public Function OpenFile() As DialogResult
            _d = New OpenFileDialog

            _d.Title = _titolo
            If _d.Title = "" Then _d.Title = "Open file"

            _d.Filter = _set_filter()
            _d.FilterIndex = _set_filter_index()

            _d.RestoreDirectory = False

            ' The default name is applied only when one was given.
            If _default_file.Length > 0 Then _d.FileName = _default_file

            Return _d.ShowDialog
        End Function

        ''' <summary>
        ''' Mirrors OpenFile with a save dialog; both must build filters the same way because
        ''' GetTipoFile decodes the index against that layout.
        ''' </summary>
        Public Function SaveFile() As DialogResult
            _d = New SaveFileDialog

            _d.Title = _titolo
            If _d.Title = "" Then _d.Title = "Save file"

            _d.Filter = _set_filter()
            _d.FilterIndex = _set_filter_index()

            _d.RestoreDirectory = False

            If _default_file.Length > 0 Then _d.FileName = _default_file

            Return _d.ShowDialog
        End Function

        ''' <summary>
        ''' Empty string before any dialog has been shown; afterwards it returns whatever path the
        ''' last dialog holds.
        ''' </summary>
        Public Function GetFileName() As String
            If _d Is Nothing Then Return ""
            Return _d.FileName
        End Function

        Public Function GetTipoFile() As TipoFile
            If _d Is Nothing Then Return TipoFile.ERRORE
            Dim tipi_names = [Enum].GetNames(GetType(TipoFile))
            Dim tipi = [Enum].GetValues(GetType(TipoFile))

            ' FilterIndex is 1-based and position 1 is always All files, as built by _set_filter.
            Select Case _d.FilterIndex
                Case 1                                                              ' Significa che è stato scelto "All files (*.*)"
                    For i = 1 To tipi.Length - 2                                    ' Non considero TipoFile.ALL e TipoFile.ERRORE
                        If (_tipo_file And tipi(i)) <> 0 Then                       ' SE il tipo di file presente nella sua rappresentazione binaria
                            ' With All files chosen, the type comes from the extension, compared
                            ' in upper case against the member name and checked only for selected
                            ' types; for example "c:\Data.hex" ends with ".HEX" and gives HEX.
                            If _d.FileName.ToUpper.EndsWith("." & tipi_names(i)) Then                       ' ha estensione tra quelle richieste
                                Return tipi(i)
                            End If
                        End If
                    Next
                Case Else
                    ' idx starts at 1 for All files and advances once per selected type, replaying
                    ' the order used in _set_filter. For TXT Or HEX with FilterIndex 3, TXT takes
                    ' 2 and HEX takes 3, so HEX is returned.
                    Dim idx As Integer = 1
                    For i = 1 To tipi.Length - 2                  ' Non considero TipoFile.ALL e TipoFile.ERRORE
                        If (_tipo_file And tipi(i)) <> 0 Then     ' SE il tipo di file presente nella sua rappresentazione binaria
                            idx += 1
                            If idx = _d.FilterIndex Then
                                Return tipi(i)
                            End If
                        End If
                    Next
            End Select

            ' Reached when no selected type matches the extension or the chosen index.
            Return TipoFile.ERRORE
        End Function

        ''' <summary>
        ''' Lists member names rather than descriptions, in enum order; ALL expands to every type
        ''' from TXT to CALIBRATION, while a combination such as HEX Or S19 gives "HEX" and "S19".
        ''' </summary>
        Public Shared Function GetTipoFileSupported(ByVal tipo_file As TipoFile) As List(Of String)
            Dim tipi_names = [Enum].GetNames(GetType(TipoFile))
            Dim tipi = [Enum].GetValues(GetType(TipoFile))
            Dim toRet As New List(Of String)

            If tipo_file = TipoFile.ALL Then
                For i = 1 To tipi.Length - 2                                    ' Non considero TipoFile.ALL e TipoFile.ERRORE
                    toRet.Add(tipi_names(i))
                Next
            Else
                For i = 1 To tipi.Length - 2                  ' Non considero TipoFile.ALL e TipoFile.ERRORE
                    If (tipo_file And tipi(i)) <> 0 Then      ' SE il tipo di file presente nella sua rappresentazione binaria
                        toRet.Add(tipi_names(i))
                    End If
                Next
            End If

            Return toRet
        End Function
    End Class

End Module
