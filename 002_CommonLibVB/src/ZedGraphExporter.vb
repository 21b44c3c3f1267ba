Imports System.IO
Imports System.Globalization
Imports System.Xml
Imports Newtonsoft.Json.Linq
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

''' <summary>
''' Turns the files that ZedGraphRecorder leaves in its temp folder (plot_meta.json and
''' plot_NNNNNN.json) into the table that ZedGraphViewer loads: rows version, id, name, unit,
''' refer_to, color, width, y_min, y_max and type, with a label and value pair for each curve, then
''' one row per point with the x and value pair of each curve.
''' </summary>
Public Class ZedGraphExporter
	Private Const _VERSION As String = "1"
	Private Shared ReadOnly _META_FIELDS() As String = {"id", "name", "unit", "refer_to", "color", "width", "y_min", "y_max"}

	''' <summary>
	''' The meta of each curve and its points, chunk after chunk in save order. Without
	''' plot_meta.json there are no curves.
	''' </summary>
	Private Shared Function _read_curves(temp_folder As String, ByRef meta As JArray) As List(Of List(Of JToken))
		Dim curves As New List(Of List(Of JToken))
		meta = New JArray()
		Dim filename_meta As String = Path.Combine(temp_folder, "plot_meta.json")
		If (Not File.Exists(filename_meta)) Then Return curves
		meta = JArray.Parse(File.ReadAllText(filename_meta))
		For Each m As JToken In meta
			curves.Add(New List(Of JToken))
		Next
		Dim files As List(Of String) = Directory.GetFiles(temp_folder, "plot_*.json").Where(Function(f) Path.GetFileName(f) <> "plot_meta.json").ToList()
		files.Sort(StringComparer.Ordinal)
		For Each f As String In files
			For Each chunk As JToken In JArray.Parse(File.ReadAllText(f))
				' Each chunk entry goes to the curve with the same id.
				Dim id As String = chunk("id").ToString()
				For i As Integer = 0 To meta.Count - 1
					If (meta(i)("id").ToString() = id) Then
						curves(i).AddRange(chunk("values"))
						Exit For
					End If
				Next
			Next
		Next
		Return curves
	End Function

	''' <summary>
	''' The table's cells are Strings, numbers or Nothing for an empty cell.
	''' </summary>
	Private Shared Function _build_table(temp_folder As String) As List(Of Object())
		Dim meta As JArray = Nothing
		Dim curves As List(Of List(Of JToken)) = _read_curves(temp_folder, meta)
		Dim n As Integer = meta.Count
		Dim rows As New List(Of Object())
		rows.Add(New Object() {"version", _VERSION})
		For Each field As String In _META_FIELDS
			Dim row(2 * n - 1) As Object
			For i As Integer = 0 To n - 1
				row(2 * i) = field
				Dim v As JToken = meta(i)(field)
				If (v IsNot Nothing AndAlso v.Type <> JTokenType.Null) Then row(2 * i + 1) = DirectCast(v, JValue).Value
			Next
			rows.Add(row)
		Next
		Dim type_row(2 * n - 1) As Object
		For i As Integer = 0 To n - 1
			type_row(2 * i) = "type"
			type_row(2 * i + 1) = "line"
		Next
		rows.Add(type_row)
		Dim max_points As Integer = 0
		For Each c As List(Of JToken) In curves
			max_points = Math.Max(max_points, c.Count)
		Next
		For j As Integer = 0 To max_points - 1
			Dim row(2 * n - 1) As Object
			For i As Integer = 0 To n - 1
				If (j < curves(i).Count) Then
					row(2 * i) = curves(i)(j).Value(Of Double)("x")
					row(2 * i + 1) = curves(i)(j).Value(Of Double)("y")
				End If
			Next
			rows.Add(row)
		Next
		Return rows
	End Function

	Private Shared Function _text(v As Object) As String
		If (TypeOf v Is Double) Then Return DirectCast(v, Double).ToString("R", CultureInfo.InvariantCulture)
		Return Convert.ToString(v, CultureInfo.InvariantCulture)
	End Function

	''' <summary>
	''' True when at least one curve has a recorded point.
	''' </summary>
	Public Shared Function HasPoints(temp_folder As String) As Boolean
		Return _read_curves(temp_folder, Nothing).Any(Function(c) c.Count > 0)
	End Function

	''' <summary>
	''' The table as text, one row a line and its cells separated by tabs, in
	''' file_name_without_extension followed by ".ascii".
	''' </summary>
	Public Shared Sub ExportAscii(file_name_without_extension As String, temp_folder As String)
		Dim lines As IEnumerable(Of String) = _build_table(temp_folder).Select(Function(r) String.Join(ControlChars.Tab, r.Select(Function(v) _text(v))))
		File.WriteAllLines(file_name_without_extension & ".ascii", lines)
	End Sub

	Public Shared Sub ExportExcelXlsx(file_name As String, temp_folder As String)
		Dim rows As List(Of Object()) = _build_table(temp_folder)
		Using doc As SpreadsheetDocument = SpreadsheetDocument.Create(file_name, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook)
			Dim wb_part As WorkbookPart = doc.AddWorkbookPart()
			wb_part.Workbook = New Workbook()
			Dim ws_part As WorksheetPart = wb_part.AddNewPart(Of WorksheetPart)()
			Dim sheet_data As New SheetData()
			For Each r As Object() In rows
				Dim row As New Row()
				For Each v As Object In r
					Dim c As New Cell()
					If (v IsNot Nothing) Then
						c.CellValue = New CellValue(_text(v))
						If (TypeOf v Is String) Then c.DataType = CellValues.String
					End If
					row.Append(c)
				Next
				sheet_data.Append(row)
			Next
			ws_part.Worksheet = New Worksheet(sheet_data)
			wb_part.Workbook.AppendChild(New Sheets()).Append(New Sheet() With {.Id = wb_part.GetIdOfPart(ws_part), .SheetId = 1UI, .Name = "Graph"})
		End Using
	End Sub

	''' <summary>
	''' The table as a SpreadsheetML 2003 workbook; an empty cell has no Data.
	''' </summary>
	Public Shared Sub ExportExcelXml(file_name As String, temp_folder As String)
		Const ss As String = "urn:schemas-microsoft-com:office:spreadsheet"
		Dim rows As List(Of Object()) = _build_table(temp_folder)
		Using w As XmlWriter = XmlWriter.Create(file_name, New XmlWriterSettings() With {.Indent = True})
			w.WriteStartDocument()
			w.WriteProcessingInstruction("mso-application", "progid=""Excel.Sheet""")
			w.WriteStartElement("", "Workbook", ss)
			w.WriteAttributeString("xmlns", "ss", Nothing, ss)
			w.WriteStartElement("", "Worksheet", ss)
			w.WriteAttributeString("ss", "Name", ss, "Graph")
			w.WriteStartElement("", "Table", ss)
			For Each r As Object() In rows
				w.WriteStartElement("", "Row", ss)
				For Each v As Object In r
					w.WriteStartElement("", "Cell", ss)
					If (v IsNot Nothing) Then
						w.WriteStartElement("", "Data", ss)
						w.WriteAttributeString("ss", "Type", ss, IIf(TypeOf v Is String, "String", "Number"))
						w.WriteString(_text(v))
						w.WriteEndElement()
					End If
					w.WriteEndElement()
				Next
				w.WriteEndElement()
			Next
			w.WriteEndDocument()
		End Using
	End Sub
End Class
