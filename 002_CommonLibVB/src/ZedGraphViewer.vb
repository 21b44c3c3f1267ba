' Loads a set of recorded signals from either an Excel 2003 XML spreadsheet or an .xlsx workbook
' and plots them in the _my_graph control. The constructor picks a loader by file extension. Each
' loader checks the header block (a version row, an id row and metadata rows 2 to 8), fills
' _grafici with one Grafico per signal plus a parallel list of metadata dictionaries, and then
' reads x/value pairs from row index 10 onward. Both lists go to _setup_graph_from_metadata, which
' creates the graph variables, links references between them and pushes the points. LoadResult
' holds the outcome, and a user close only hides the form; CloseExt is what actually closes it.
Imports ZedGraph
Imports System.IO
Imports System.Xml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Public Class ZedGraphViewer
    ''' <summary>
    ''' Holds one signal. Every accepted data row adds to x and y together, so index k in one list
    ''' always pairs with index k in the other.
    ''' </summary>
    Private Class Grafico
        Public Nome As String                       ' nome del grafico
        Public Unita As String                      ' unita' di misura
        Public Scala As Double                      ' scala di visualizzazione
        Public x As New List(Of Double)             ' raccolta punti asse x
        Public y As New List(Of Double)             ' raccolta punti sull'asse y

        ''' <summary>
        ''' Scans for the smallest y and then pads it downward by 10% of its magnitude plus 0.1, so
        ''' the lowest point does not sit on the axis edge. For example, a minimum of 20 gives 20 -
        ''' (2 + 0.1) = 17.9, and a minimum of -5 gives -5 - 0.6 = -5.6.
        ''' </summary>
        Public Function yMin() As Double
            Dim min As Double = Double.MaxValue

            ' With no points there is nothing to scan, so a fixed -0.5 is returned; together with
            ' yMax's 100.5 this still gives an empty signal a usable range.
            If y.Count = 0 Then
                Return -0.5
            End If
            For Each test As Double In y
                If test < min Then
                    min = test
                End If
            Next
            min -= (Math.Abs(min) * 0.1) + 0.1
            Return min
        End Function

        ''' <summary>
        ''' Mirrors yMin and pads the largest y upward. For example, a maximum of 20 gives 20 + 2.1
        ''' = 22.1, and a maximum of -5 gives -5 + 0.6 = -4.4.
        ''' </summary>
        Public Function yMax() As Double
            Dim max As Double = Double.MinValue

            If y.Count = 0 Then
                Return 100.5
            End If
            For Each test As Double In y
                If test > max Then
                    max = test
                End If
            Next
            max += (Math.Abs(max) * 0.1) + 0.1
            Return max
        End Function
    End Class

    ''' <summary>
    ''' Read only by _get_temp_folder, where it chooses between a subfolder of the system temp path
    ''' and the fixed C:\temp.
    ''' </summary>
    Private _use_system_temp As Boolean = False

    ''' <summary>
    ''' Reports whether the system temp path can be written to by writing a one-character file named
    ''' 1.txt there, overwriting any existing file of that name. Any exception is turned into False.
    ''' </summary>
    Private Function _test_temp_folder() As Boolean
        Try
            File.WriteAllText(IO.Path.GetTempPath() & "1.txt", "1")
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Private Function _get_temp_folder() As String
        If _use_system_temp = True Then
            ' GetTempPath returns a path that ends with a separator, so plain concatenation gives
            ' a subfolder of it.
            Return System.IO.Path.GetTempPath() & "plus_max_pak"
        End If
        Return "C:\temp"
    End Function

    ''' <summary>
    ''' The toolbar and column hiding on _my_graph happens before loading and runs whatever the
    ''' outcome. Any exception thrown while picking or running a loader is caught here and turned
    ''' into LoadResult = False.
    ''' </summary>
    Public Sub New(ByVal file_name As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _my_graph.HideDeleteButtons()
        _my_graph.HideRecorderButtons()
        _my_graph.HideEnColumn()

        ' Add any initialization after the InitializeComponent() call.
        Try


            ' Determina il tipo di file in base all'estensione
            Dim extension As String = System.IO.Path.GetExtension(file_name).ToLowerInvariant()

            ' The extension is lower-cased first, so ".XLSX" and ".Xml" take the same paths as
            ' their lower-case forms.
            If extension = ".xlsx" Then
                LoadResult = _load_xlsx_file(file_name)
            ElseIf extension = ".xml" Then
                LoadResult = _load_xml_file(file_name)
            Else
                MsgBox("Unsupported file format. Only .xml and .xlsx files are supported.", vbCritical)
                LoadResult = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbCritical)
            LoadResult = False
        End Try

        ' On failure only the graph control is hidden and the form object still exists, so callers
        ' must check LoadResult before showing it.
        If LoadResult = False Then
            _my_graph.Hide()
            Return
        End If

    End Sub

    ''' <summary>
    ''' Written only by the constructor; it is True only when one of the loaders returned True.
    ''' </summary>
    Public Property LoadResult As Boolean = False

    ''' <summary>
    ''' Index i here matches index i in the metadata list and the order in which the graph variables
    ''' are added in _setup_graph_from_metadata. Each loader clears and rebuilds it.
    ''' </summary>
    Private _grafici As New List(Of Grafico)
    ''' <summary>
    ''' Opens the workbook read-only and reads only the first worksheet part. Rows and cells are
    ''' taken by their position in the stored element lists, not by their row or column references,
    ''' so the file must store every header row and cell. The Using block disposes the document on
    ''' every return path, and any exception is reported and gives False.
    ''' </summary>
    Private Function _load_xlsx_file(ByVal xlsx_file As String) As Boolean
        _grafici.Clear()

        Try
            Using doc As SpreadsheetDocument = SpreadsheetDocument.Open(xlsx_file, False)
                Dim wbPart As WorkbookPart = doc.WorkbookPart
                If wbPart Is Nothing Then
                    MsgBox("Invalid XLSX file: no workbook found!", vbCritical)
                    Return False
                End If

                Dim wsPart As WorksheetPart = wbPart.WorksheetParts.FirstOrDefault()
                If wsPart Is Nothing Then
                    MsgBox("Invalid XLSX file: no worksheet found!", vbCritical)
                    Return False
                End If

                Dim sheetData As SheetData = wsPart.Worksheet.GetFirstChild(Of SheetData)()
                If sheetData Is Nothing Then
                    MsgBox("Invalid XLSX file: no sheet data found!", vbCritical)
                    Return False
                End If

                Dim rows As List(Of Row) = sheetData.Elements(Of Row)().ToList()
                ' The row count is the number of stored Row elements. Rows 1 to 8 are indexed
                ' below without further checks, so this minimum must not drop below 9.
                If rows.Count < 11 Then
                    MsgBox("No data rows found in XLSX file!", vbCritical)
                    Return False
                End If

                ' Imposta il titolo della form
                Me.Text = "Viewer - " & IO.Path.GetFileName(xlsx_file)

                ' Leggi la versione (prima riga)
                Dim versionRow As List(Of Cell) = rows(0).Elements(Of Cell)().ToList()
                Dim version As String = ""
                If versionRow.Count >= 2 Then
                    Dim cell1 As String = GetCellValue(versionRow(0), wbPart)
                    Dim cell2 As String = GetCellValue(versionRow(1), wbPart)
                    If cell1 = "version" Then version = cell2
                End If

                ' The version must be exactly "1". When the first row lacks the "version" label,
                ' the message shows an empty version.
                If version <> "1" Then
                    MsgBox($"Incompatible file version: {version}. Expected 1.", vbCritical)
                    Return False
                End If

                ' Leggi gli id dalla seconda riga per determinare il numero di segnali
                Dim idRow As List(Of Cell) = rows(1).Elements(Of Cell)().ToList()
                Dim numSignals As Integer = 0
                ' Counts signals by checking every second cell of row 1 for the label "id" and
                ' stops at the first cell that does not match. The upper bound Count - 2
                ' guarantees that a value cell follows each label: with 5 cells i takes 0 and 2,
                ' and with 6 cells it takes 0, 2 and 4.
                For i As Integer = 0 To idRow.Count - 2 Step 2
                    Dim colIdLabel As String = GetCellValue(idRow(i), wbPart)
                    If colIdLabel = "id" Then
                        numSignals += 1
                    Else
                        Exit For
                    End If
                Next

                If numSignals = 0 Then
                    MsgBox("No signals found in XLSX file!", vbCritical)
                    Return False
                End If

                ' Leggi i metadata per ogni segnale
                ' Struttura: riga 0 = versione, riga 1 = id, riga 2 = name, riga 3 = unit,
                ' riga 4 = reference, riga 5 = color, riga 6 = width, riga 7 = y_min, riga 8 = y_max
                Dim signalMeta As New List(Of Dictionary(Of String, String))
                ' For signal i, each metadata row holds a label in column 2i and a value in column
                ' 2i+1. The dictionary key is the label text from the file, so setup finds
                ' "y_min", "color", "refer_to" and so on only if the labels read exactly that. A
                ' repeated label overwrites the earlier value, and rows too short for this signal
                ' are skipped.
                For i As Integer = 0 To numSignals - 1
                    Dim baseCol As Integer = i * 2
                    Dim meta As New Dictionary(Of String, String)

                    ' Leggi ogni riga di metadata (indici 1-8)
                    For rowIdx As Integer = 1 To 8
                        Dim metaRow As List(Of Cell) = rows(rowIdx).Elements(Of Cell)().ToList()
                        If baseCol + 1 < metaRow.Count Then
                            Dim dataCell As Cell = metaRow(baseCol + 1)
                            Dim labelCell As Cell = metaRow(baseCol)

                            Dim fieldName As String = GetCellValue(labelCell, wbPart)
                            Dim fieldValue As String = GetCellValue(dataCell, wbPart)
                            meta(fieldName) = fieldValue
                        End If
                    Next

                    signalMeta.Add(meta)
                Next

                ' Crea i grafici in base ai metadata
                _grafici.Clear()
                For i As Integer = 0 To numSignals - 1
                    Dim g As New Grafico()
                    ' Estrai i dati dalla lista signalMeta, non dal Dictionary
                    Dim meta As Dictionary(Of String, String) = signalMeta(i)
                    ' A missing name falls back to "Signal" plus the 1-based index, e.g. "Signal3"
                    ' for i = 2.
                    g.Nome = If(meta.ContainsKey("name"), meta("name"), "Signal" & (i + 1))
                    g.Unita = If(meta.ContainsKey("unit"), meta("unit"), "")
                    g.Scala = 1.0
                    _grafici.Add(g)
                Next

                ' Leggi i dati
                Dim xMax As Double = 0.0
                ' Data starts at index 10, so row 9 is never read. A pair is used only when both
                ' cells exist and are non-empty, and a skip affects only that signal in that row,
                ' so signals can end up with different point counts.
                For rowIdx As Integer = 10 To rows.Count - 1
                    Dim currentRow As List(Of Cell) = rows(rowIdx).Elements(Of Cell)().ToList()

                    For i As Integer = 0 To numSignals - 1
                        Dim colX As Integer = i * 2
                        Dim colValue As Integer = i * 2 + 1

                        If colX < currentRow.Count AndAlso colValue < currentRow.Count Then
                            Dim cellX As Cell = currentRow(colX)
                            Dim cellValue As Cell = currentRow(colValue)

                            Dim xText As String = GetCellValue(cellX, wbPart)
                            Dim valueText As String = GetCellValue(cellValue, wbPart)

                            If Not String.IsNullOrEmpty(xText) AndAlso Not String.IsNullOrEmpty(valueText) Then
                                Dim x As Double = Utils.String2Double(xText)
                                Dim value As Double = Utils.String2Double(valueText)

                                _grafici(i).x.Add(x)
                                _grafici(i).y.Add(value)

                                If xMax < x Then
                                    xMax = x
                                End If
                            End If
                        End If
                    Next
                Next

                ' Setup del grafico con i metadata personalizzati
                Return _setup_graph_from_metadata(signalMeta, numSignals)
            End Using
        Catch ex As Exception
            MsgBox("Error loading XLSX file: " & ex.Message, vbCritical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns "" for a missing cell or value. Otherwise it returns the stored text, which for
    ''' numeric cells is the raw stored value and not the displayed format. For shared-string cells
    ''' that text is an index into the shared string table, resolved by position to the item's
    ''' InnerText. A non-numeric index makes Integer.Parse throw, which is caught by the caller's
    ''' Try.
    ''' </summary>
    Private Function GetCellValue(cell As Cell, workbookPart As WorkbookPart) As String
        Dim value As String = ""
        If cell Is Nothing OrElse cell.CellValue Is Nothing Then
            Return value
        End If

        value = cell.CellValue.Text
        ' Se la cella contiene dati di tipo SharedString, risolviamo il riferimento
        If cell.DataType IsNot Nothing AndAlso cell.DataType.Value = CellValues.SharedString Then
            Dim ssPart = workbookPart.GetPartsOfType(Of SharedStringTablePart)().FirstOrDefault()
            If ssPart IsNot Nothing Then
                Dim ssid As Integer = Integer.Parse(value)
                Return ssPart.SharedStringTable.ElementAt(ssid).InnerText
            End If
        End If
        Return value
    End Function

    ''' <summary>
    ''' Parses SpreadsheetML 2003, where every element is in the
    ''' urn:schemas-microsoft-com:office:spreadsheet namespace bound to the prefix ss. Cells are
    ''' taken by position among the ss:Cell children, so any ss:Index attribute that skips columns
    ''' is not applied. Only doc.Load has its own Try here; later exceptions reach the constructor's
    ''' handler.
    ''' </summary>
    Private Function _load_xml_file(ByVal xml_file As String) As Boolean
        _grafici.Clear()

        Dim doc As New XmlDocument
        ' With no resolver, Load does not fetch external DTDs or entities referenced by the file.
        doc.XmlResolver = Nothing

        Try
            doc.Load(xml_file)
        Catch ex As Exception
            MsgBox("Error loading file: " & ex.Message, vbCritical)
            Return False
        End Try

        ' Imposta il titolo della form
        Me.Text = "Viewer - " & IO.Path.GetFileName(xml_file)

        ' Namespace manager per le query XML
        Dim nsManager As New XmlNamespaceManager(doc.NameTable)
        nsManager.AddNamespace("ss", "urn:schemas-microsoft-com:office:spreadsheet")

        ' Trova la tabella Excel
        Dim tableNode As XmlNode = doc.SelectSingleNode("//ss:Table", nsManager)
        If tableNode Is Nothing Then
            MsgBox("Invalid file format: no Table found!", vbCritical)
            Return False
        End If

        ' Leggi tutte le righe
        Dim rows As XmlNodeList = tableNode.SelectNodes("ss:Row", nsManager)
        ' Fewer than 11 rows, the header plus one data row as for XLSX, is rejected before any
        ' header is read. Rows 0 to 9 are indexed below without checks, so this threshold must stay
        ' at least 10.
        If rows.Count < 11 Then
            MsgBox("No data rows found!", vbCritical)
            Return False
        End If

        ' Leggi la versione (prima riga)
        Dim versionRow As XmlNodeList = rows(0).SelectNodes("ss:Cell", nsManager)
        Dim version As String = ""
        If versionRow.Count >= 2 Then
            Dim cell1 As XmlNode = versionRow(0).SelectSingleNode("ss:Data", nsManager)
            Dim cell2 As XmlNode = versionRow(1).SelectSingleNode("ss:Data", nsManager)
            If cell1 IsNot Nothing AndAlso cell1.InnerText = "version" AndAlso cell2 IsNot Nothing Then
                version = cell2.InnerText
            End If
        End If

        If version <> "1" Then
            MsgBox($"Incompatible file version: {version}. Expected 1.", vbCritical)
            Return False
        End If

        ' Leggi gli id dalla seconda riga per determinare il numero di segnali
        Dim idRow As XmlNodeList = rows(1).SelectNodes("ss:Cell", nsManager)
        Dim numSignals As Integer = 0
        ' Matches the .xlsx rule: labels are checked at even positions, a label with no following
        ' cell ends the scan, and so does a label without an ss:Data child reading "id".
        For i As Integer = 0 To idRow.Count - 1 Step 2
            If i + 1 >= idRow.Count Then Exit For

            ' Salta alla prossima coppia
            Dim colIdNode As XmlNode = idRow(i)

            Dim colIdLabel As XmlNode = colIdNode.SelectSingleNode("ss:Data", nsManager)

            If colIdLabel IsNot Nothing AndAlso colIdLabel.InnerText = "id" Then
                numSignals += 1
            Else
                Exit For
            End If
        Next

        If numSignals = 0 Then
            MsgBox("No signals found!", vbCritical)
            Return False
        End If

        ' Leggi i metadata per ogni segnale
        ' Struttura: riga 0 = versione, riga 1 = id, riga 2 = name, riga 3 = unit,
        ' riga 4 = reference, riga 5 = color, riga 6 = width, riga 7 = y_min, riga 8 = y_max
        Dim signalMeta As New List(Of Dictionary(Of String, String))

        ' Unlike the .xlsx path, the keys are fixed here and the label cells in column 2i are not
        ' read. Id, name, unit, reference, color and width are stored even when empty, while y_min
        ' and y_max are stored only when non-empty.
        Dim idRow2 = rows(1)
        Dim nameRow = rows(2)
        Dim unitRow = rows(3)
        Dim referenceRow = rows(4)
        Dim colorRow = rows(5)
        Dim widthRow = rows(6)
        Dim yminRow = rows(7)
        Dim ymaxRow = rows(8)

        For i As Integer = 0 To numSignals - 1
            Dim baseCol As Integer = i * 2
            Dim meta As New Dictionary(Of String, String)

            ' Legge l'id (riga 1)
            Dim idCells = idRow2.SelectNodes("ss:Cell", nsManager)
            If baseCol + 1 < idCells.Count Then
                Dim dataCell = idCells(baseCol + 1).SelectSingleNode("ss:Data", nsManager)
                If dataCell IsNot Nothing Then meta("id") = dataCell.InnerText
            End If

            ' Legge il nome
            Dim nameCells = nameRow.SelectNodes("ss:Cell", nsManager)
            If baseCol + 1 < nameCells.Count Then
                Dim dataCell = nameCells(baseCol + 1).SelectSingleNode("ss:Data", nsManager)
                If dataCell IsNot Nothing Then meta("name") = dataCell.InnerText
            End If

            ' Legge l'unità
            Dim unitCells = unitRow.SelectNodes("ss:Cell", nsManager)
            If baseCol + 1 < unitCells.Count Then
                Dim dataCell = unitCells(baseCol + 1).SelectSingleNode("ss:Data", nsManager)
                If dataCell IsNot Nothing Then meta("unit") = dataCell.InnerText
            End If

            ' Legge il riferimento
            Dim refCells = referenceRow.SelectNodes("ss:Cell", nsManager)
            If baseCol + 1 < refCells.Count Then
                Dim dataCell = refCells(baseCol + 1).SelectSingleNode("ss:Data", nsManager)
                ' Stored under "refer_to" whatever the label says, because that is the key
                ' _setup_graph_from_metadata looks up.
                If dataCell IsNot Nothing Then meta("refer_to") = dataCell.InnerText
            End If

            ' Color (riga 5)
            Dim colorCells = colorRow.SelectNodes("ss:Cell", nsManager)
            If baseCol + 1 < colorCells.Count Then
                Dim dataCell = colorCells(baseCol + 1).SelectSingleNode("ss:Data", nsManager)
                If dataCell IsNot Nothing Then meta("color") = dataCell.InnerText
            End If

            ' Width (riga 6)
            Dim widthCells = widthRow.SelectNodes("ss:Cell", nsManager)
            If baseCol + 1 < widthCells.Count Then
                Dim dataCell = widthCells(baseCol + 1).SelectSingleNode("ss:Data", nsManager)
                If dataCell IsNot Nothing Then meta("width") = dataCell.InnerText
            End If

            ' y_min (riga 7)
            Dim yMinCells = yminRow.SelectNodes("ss:Cell", nsManager)
            If baseCol + 1 < yMinCells.Count Then
                Dim dataCell = yMinCells(baseCol + 1).SelectSingleNode("ss:Data", nsManager)
                If dataCell IsNot Nothing AndAlso Not String.IsNullOrEmpty(dataCell.InnerText) Then
                    meta("y_min") = dataCell.InnerText
                End If
            End If

            ' y_max (riga 8)
            Dim yMaxCells = ymaxRow.SelectNodes("ss:Cell", nsManager)
            If baseCol + 1 < yMaxCells.Count Then
                Dim dataCell = yMaxCells(baseCol + 1).SelectSingleNode("ss:Data", nsManager)
                If dataCell IsNot Nothing AndAlso Not String.IsNullOrEmpty(dataCell.InnerText) Then
                    meta("y_max") = dataCell.InnerText
                End If
            End If

            signalMeta.Add(meta)
        Next

        ' Crea i grafici in base ai metadata
        _grafici.Clear()
        For i As Integer = 0 To numSignals - 1
            Dim g As New Grafico()
            ' Estrai i dati dalla lista signalMeta, non dal Dictionary
            Dim meta As Dictionary(Of String, String) = signalMeta(i)
            g.Nome = If(meta.ContainsKey("name"), meta("name"), "Signal" & (i + 1))
            g.Unita = If(meta.ContainsKey("unit"), meta("unit"), "")
            g.Scala = 1.0 ' Nota: scala non viene più salvata nel file
            _grafici.Add(g)
        Next

        ' Leggi i dati (inizia dalla riga 11, indice 10)
        Dim xMax As Double = 0.0
        ' A pair needs an ss:Data child in both cells. Unlike the .xlsx path, their text is not
        ' checked for emptiness before conversion.
        For rowIdx As Integer = 10 To rows.Count - 1
            Dim dataRow As XmlNodeList = rows(rowIdx).SelectNodes("ss:Cell", nsManager)

            For i As Integer = 0 To numSignals - 1
                Dim colX As Integer = i * 2
                Dim colValue As Integer = i * 2 + 1

                If colX < dataRow.Count AndAlso colValue < dataRow.Count Then
                    Dim cellX As XmlNode = dataRow(colX)
                    Dim cellValue As XmlNode = dataRow(colValue)

                    Dim xData As XmlNode = cellX.SelectSingleNode("ss:Data", nsManager)
                    Dim valueData As XmlNode = cellValue.SelectSingleNode("ss:Data", nsManager)

                    If xData IsNot Nothing AndAlso valueData IsNot Nothing Then
                        Dim x As Double = Utils.String2Double(xData.InnerText)
                        Dim value As Double = Utils.String2Double(valueData.InnerText)

                        _grafici(i).x.Add(x)
                        _grafici(i).y.Add(value)

                        If xMax < x Then
                            xMax = x
                        End If
                    End If
                End If
            Next
        Next

        ' Setup del grafico con i metadata personalizzati
        Return _setup_graph_from_metadata(signalMeta, numSignals)
    End Function

    ''' <summary>
    ''' Works in three passes whose order matters. The first adds one graph variable per signal. The
    ''' second links references, assuming GraphVars positions match signal indexes as added in the
    ''' first pass. The last calls SetupObjects and then pushes each signal's points by name.
    ''' </summary>
    Private Function _setup_graph_from_metadata(ByVal signalMeta As List(Of Dictionary(Of String, String)), ByVal numSignals As Integer) As Boolean
        ' Crea i segnali nel grafico con i metadata
        For i As Integer = 0 To numSignals - 1
            Dim g As Grafico = _grafici(i)
            Dim meta As Dictionary(Of String, String) = signalMeta(i)

            ' Parametri di default
            Dim ymin As Decimal = g.yMin()
            Dim ymax As Decimal = g.yMax()

            ' Override se presente nei metadata
            If meta.ContainsKey("y_min") AndAlso Not String.IsNullOrEmpty(meta("y_min")) Then
                Dim test_ymin As Double = 0.0
                If Double.TryParse(meta("y_min"), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, test_ymin) Then
                    ymin = test_ymin
                End If
            End If

            If meta.ContainsKey("y_max") AndAlso Not String.IsNullOrEmpty(meta("y_max")) Then
                Dim test_ymax As Double = 0.0
                If Double.TryParse(meta("y_max"), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, test_ymax) Then
                    ymax = test_ymax
                End If
            End If

            ' Colore: usa quello dal metadata o default
            Dim signalColor As System.Drawing.Color = System.Drawing.Color.Blue
            ' Any string that ColorTranslator.FromHtml rejects leaves the default blue in place.
            If meta.ContainsKey("color") AndAlso Not String.IsNullOrEmpty(meta("color")) Then
                Try
                    ' Converti da formato hex (es: "#0000FF" o "0000FF" o "FF0000FF")
                    signalColor = System.Drawing.ColorTranslator.FromHtml(meta("color"))
                Catch ex As Exception
                    ' Se fallisce, usa il default
                End Try
            End If

            ' Spessore: usa quello dal metadata o default
            Dim signalWidth As Single = 2.0F
            If meta.ContainsKey("width") AndAlso Not String.IsNullOrEmpty(meta("width")) Then
                Try
                    Dim test_width As Single = 0
                    If Single.TryParse(meta("width"), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, test_width) Then
                        signalWidth = test_width
                    End If
                Catch ex As Exception
                    ' Se fallisce, usa il default
                End Try
            End If

            ' g.Nome is both the variable name and the key later passed to UpdateObject, so the
            ' two must stay in step.
            Dim refer As New ZedGraphVar(0, g.Nome, g.Unita, Decimal.MinValue, Decimal.MaxValue, ymin, ymax, signalColor, signalWidth)
            refer.TranslationText = g.Nome
            _my_graph.GraphVars.Add(refer, False)
        Next

        ' Imposta i riferimenti tra segnali
        For i As Integer = 0 To numSignals - 1
            Dim meta As Dictionary(Of String, String) = signalMeta(i)
            Dim myId As String = If(meta.ContainsKey("id"), meta("id"), i.ToString())
            Dim refTo As String = If(meta.ContainsKey("refer_to"), meta("refer_to"), "")

            If Not String.IsNullOrEmpty(refTo) AndAlso refTo <> myId Then
                ' Cerca il segnale a cui fare riferimento
                Dim refIdx As Integer = -1
                For j As Integer = 0 To signalMeta.Count - 1
                    Dim refMeta As Dictionary(Of String, String) = signalMeta(j)
                    Dim refId As String = If(refMeta.ContainsKey("id"), refMeta("id"), j.ToString())
                    If refId = refTo Then
                        refIdx = j
                        Exit For
                    End If
                Next

                ' Guards the index into GraphVars, which is shared with the graph control and not
                ' only filled by this method.
                If refIdx >= 0 AndAlso refIdx < _my_graph.GraphVars.Count Then
                    _my_graph.GraphVars(i).ReferTo = _my_graph.GraphVars(refIdx)
                End If
            End If
        Next

        ' Called only after every variable and reference exists and before any points are pushed.
        _my_graph.SetupObjects("", "", "")

        ' Builds each point list from the parallel x/y lists, so point k keeps its own x with its
        ' own value.
        For i As Integer = 0 To _grafici.Count - 1
            Dim g As Grafico = _grafici(i)
            Dim list As New PointPairList
            list.Add(g.x.ToArray(), g.y.ToArray())
            _my_graph.UpdateObject(0, g.Nome, list)
        Next

        Return True
    End Function


    ''' <summary>
    ''' While False, a user close is cancelled and the form is only hidden, so the same instance and
    ''' its loaded data can be shown again.
    ''' </summary>
    Private _close As Boolean = False
    Private Sub Form_Plot_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If _close = False Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Sets the flag before calling Close so that the FormClosing handler lets this close go
    ''' through.
    ''' </summary>
    Public Sub CloseExt()
        _close = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Pushes a single value to the named variable. CStr formats it with the current culture before
    ''' it reaches the graph control.
    ''' </summary>
    Public Sub UpdateGraphVar(ByVal name As String, ByVal v As Double)
        Me._my_graph.UpdateObject(0, name, CStr(v), True)
    End Sub


    Private Sub Form_Plot_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
End Class
