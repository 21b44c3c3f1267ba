' Shared helpers with no state of their own: directory upkeep, bit tests, text splitting and
' padding, culture-fixed number formatting and parsing, tolerant double comparison, point and RGB
' distances, random colors, keeping a form on screen, and finding controls by name. Each method
' stands alone; the ZedGraph classes call the directory, parsing and color helpers.
Imports System
Imports System.IO
Imports System.Globalization
Imports System.Windows.Forms
Imports System.Drawing


Public Class Utils
	''' <summary>
	''' Deletes each file directly in p_path, or only those whose name starts with p_start_with when
	''' it is non-empty; subfolders are left alone. Any exception, such as a missing folder or a
	''' locked file, ends the loop and returns False, and files already deleted stay deleted.
	''' </summary>
	Public Shared Function DeleteDirectoryFiles(p_path As String, Optional p_start_with As String = "") As Boolean
		Try
			If (p_path.EndsWith("\") = False) Then
				p_path &= "\"
			End If
			For Each f As String In Directory.GetFiles(p_path)
				Dim file_name As String = Path.GetFileName(f)
				If (p_start_with = "") Or file_name.StartsWith(p_start_with) Then
					File.Delete(f)
				End If
			Next
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' True when the folder already existed, or was created and then found to exist; a creation
	''' error returns False instead of throwing.
	''' </summary>
	Public Shared Function CreateAndCheckDirectory(nome As String) As Boolean
		If (Not Directory.Exists(nome)) Then
			Try
				Directory.CreateDirectory(nome)
			Catch ex As Exception
				Return False
			End Try
			Return Directory.Exists(nome)
		End If
		Return True
	End Function
	''' <summary>
	''' True when any bit of mask is set in flag_byte: 6 And 4 gives 4, which is above 0, so True.
	''' </summary>
	Public Shared Function GetFlagStatus(flag_byte As Byte, mask As Byte) As Boolean
		If ((flag_byte And mask) > 0) Then Return True
		Return False
	End Function

	''' <summary>
	''' Runs of tabs and spaces count as one separator because empty pieces are dropped.
	''' </summary>
	Public Shared Function XmlSplit(s As String) As String()
		Dim separator As Char() = {ControlChars.Tab, " "c}
		Return s.Split(separator, StringSplitOptions.RemoveEmptyEntries)
	End Function
	''' <summary>
	''' Counts the characters after the first "0.", or after "0," when there is no "0.": "#,##0.000"
	''' has "0." at index 4 and length 9, giving 9-4-2 = 3. Strings shorter than three characters,
	''' or with neither marker, give 0.
	''' </summary>
	Public Shared Function Format2DecPlaces(f As String) As Integer
		If (f.Length < 3) Then
			Return 0
		End If
		Dim n As Integer = f.IndexOf("0.")
		Dim m As Integer = f.IndexOf("0,")
		If (n >= 0) Then
			Return f.Length - n - 2
		ElseIf (m >= 0) Then
			Return f.Length - m - 2
		Else
			Return 0
		End If
	End Function

	''' <summary>
	''' The Double from Math.Sqrt is converted to Integer on return, so the fraction is rounded:
	''' (0,0) to (1,1) gives 1.
	''' </summary>
	Public Shared Function Distanza(p1 As Point, p2 As Point) As Integer
		Dim dx As Double = Math.Pow(p1.X - p2.X, 2)
		Dim dy As Double = Math.Pow(p1.Y - p2.Y, 2)
		Return Math.Sqrt(dx + dy)
	End Function

	''' <summary>
	''' A non-negative count builds a fixed-point format such as "{0:f2}"; the default -1 uses plain
	''' ToString.
	''' </summary>
	Public Shared Function Double2String(d As Double, Optional numero_decimali As Integer = -1) As String
		If (numero_decimali >= 0) Then
			Return String.Format("{0:f" & numero_decimali & "}", d)
		End If
		Return d.ToString
	End Function
	''' <summary>
	''' The invariant culture makes the dot the decimal separator; empty or unparsable text returns
	''' Nothing, which is 0 for a Double, so 0 and bad input look the same.
	''' </summary>
	Public Shared Function String2Double(s As String) As Double
		If (s = "") Then Return Nothing
		Dim res As Double
		Try
			res = Double.Parse(s, CultureInfo.InvariantCulture)
		Catch ex As Exception
			res = Nothing
		End Try
		Return res
	End Function

	''' <summary>
	''' Values that print the same with twelve decimals are equal, which absorbs rounding noise:
	''' 0.1+0.2 and 0.3 both give "0.300000000000" and return 0. Otherwise the sign comes from the
	''' raw comparison.
	''' </summary>
	Public Shared Function DoubleCompare(ByRef d1 As Double, ByRef d2 As Double) As Integer
		Dim p_format As String = "0.000000000000"
		Dim v1, v2 As String
		v1 = d1.ToString(p_format)
		v2 = d2.ToString(p_format)
		If (v1 = v2) Then
			Return 0
		ElseIf (d1 < d2) Then
			Return -1
		Else
			Return 1
		End If
	End Function

	''' <summary>
	''' A string already at or past LenToReach comes back unchanged, because the loop range is
	''' empty.
	''' </summary>
	Public Shared Function AddTrailingChar(s As String, c As Char, LenToReach As Integer) As String
		Dim res As String = s
		For i As Integer = 0 To LenToReach - s.Length - 1
			res &= c
		Next
		Return res
	End Function
	''' <summary>
	''' Left padding done the same way: "7", "0"c and 3 give "007".
	''' </summary>
	Public Shared Function AddStartingChar(s As String, c As Char, LenToReach As Integer) As String
		Dim res As String = ""
		For i As Integer = 0 To LenToReach - s.Length - 1
			res &= c
		Next
		res &= s
		Return res
	End Function

	''' <summary>
	''' Shifts the form left or up just enough that its right and bottom edges fit within the
	''' primary screen's working-area width and height; left and top edges are not checked.
	''' </summary>
	Public Shared Sub CorrectFormLocationToEnsureFullVisibility(ByRef f As Form)
		Dim ss As Integer = Screen.PrimaryScreen.WorkingArea.Width
		If (f.Left + f.Width > ss) Then
			f.Left = ss - f.Width
		End If
		ss = Screen.PrimaryScreen.WorkingArea.Height
		If (f.Top + f.Height > ss) Then
			f.Top = ss - f.Height
		End If
	End Sub

	''' <summary>
	''' Distance in RGB space with alpha ignored; it runs from 0 to about 441.7, which is black
	''' against white.
	''' </summary>
	Public Shared Function ColorDistance(c1 As Color, c2 As Color) As Double
		Dim pow_r As Double = (System.Math.Pow((Convert.ToDouble(c1.R) - Convert.ToDouble(c2.R)), 2))
		Dim pow_g As Double = (System.Math.Pow((Convert.ToDouble(c1.G) - Convert.ToDouble(c2.G)), 2))
		Dim pow_b As Double = (System.Math.Pow((Convert.ToDouble(c1.B) - Convert.ToDouble(c2.B)), 2))
		Return System.Math.Sqrt(pow_r + pow_g + pow_b)
	End Function

	Public Shared Function GetRandomColor() As Color
		Dim rand As Random = New Random()
		Return Color.FromArgb(rand.Next(0, 256), rand.Next(0, 256), rand.Next(0, 256))
	End Function

	''' <summary>
	''' container is late-bound, so any object with a Controls collection works; the search goes
	''' depth-first into nested children and stops at the first exact name match.
	''' </summary>
	Public Shared Function ControlExists(ByRef container As Object, name As String) As Boolean
		Dim c As Control
		For i As Integer = 0 To container.Controls.Count - 1
			c = container.Controls(i)
			If (c.Name = name) Then
				Return True
			End If
			If (c.Controls.Count > 0 And ControlExists(c, name)) Then
				Return True
			End If
		Next
		Return False
	End Function
	''' <summary>
	''' searchAllChildren True finds matches at any depth; the first is returned through
	''' control_found, which is left untouched when nothing matches.
	''' </summary>
	Public Shared Function FindControlByName(ByRef container As Object, name As String, ByRef control_found As Control) As Boolean
		Dim c As Object = container.Controls.Find(name, True)
		If c.Length = 0 Then
			Return False
		End If
		control_found = c(0)
		Return True
	End Function

	''' <summary>
	''' Like FindControlByName but only among the container's direct children.
	''' </summary>
	Public Shared Function FindControlByName1level(ByRef container As Control, name As String, ByRef control_found As Control) As Boolean
		Dim c As Control() = container.Controls.Find(name, False)
		If c.Length = 0 Then
			Return False
		End If
		control_found = c(0)
		Return True
	End Function


End Class
