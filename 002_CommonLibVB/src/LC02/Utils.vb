' Finds a firmware name in raw image bytes, either from an Intel HEX image's binary data or from
' each Motorola S19 block in turn, and reads a fixed-width calibration name from the first S19
' block. Every firmware overload funnels into the byte-array scan. That scan returns the first
' eleven-byte run of two letters, six digits and a matching three-byte marker, or an empty string
' when there is none.
Imports CommonLib

Namespace LC02
Public Class Utils
    Public Shared Function SearchFirmwareName(hex As FileFormatIntelHex) As String
        Return SearchFirmwareName(hex.BinaryData)
    End Function

    ''' <summary>
    ''' Each block is scanned on its own, so a name that straddles two blocks is not found; the
    ''' first block that yields a match wins.
    ''' </summary>
    Public Shared Function SearchFirmwareName(s19 As CommonLib.FileFormatMotorolaS19Blocks) As String
        For Each b In s19.Blocks
            Dim str = SearchFirmwareName(b.Data.ToArray())
            If str <> "" Then
                Return str
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Any failure, such as an empty block list or offset plus len running past the data, is
    ''' swallowed and yields an empty string; surrounding whitespace and trailing NUL padding are
    ''' trimmed.
    ''' </summary>
    Public Shared Function GetCalibrationName(s19 As CommonLib.FileFormatMotorolaS19Blocks, offset As Integer, len As Integer) As String
        Try
            Dim b = s19.Blocks(0)
            Dim d = b.Data.ToArray()
            Dim b2(len - 1) As Byte
            Array.Copy(d, offset, b2, 0, len)
            Return System.Text.Encoding.UTF8.GetString(b2, 0, b2.Length).Trim().Trim(ChrW(0))
        Catch ex As Exception
        End Try
        Return ""

    End Function

    Public Shared Function SearchFirmwareName(b As Byte()) As String
        ' The loop stops at Length - 3 so the marker bytes at i, i+1 and i+2 stay in range.
        For i As Integer = 0 To b.Length - 3
            If ((b(i + 0) = &H67) Or (b(i + 0) = &H47) Or (b(i + 0) = &H6D) Or (b(i + 0) = &H4D) Or (b(i + 0) = &H78) Or (b(i + 0) = &H58) Or (b(i + 0) = &H4C)) And _
               ((b(i + 1) = &H32) Or (b(i + 1) = &H33) Or (b(i + 1) = &H35)) And _
               ((b(i + 2) = &H33) Or (b(i + 2) = &H34) Or (b(i + 2) = &H36) Or (b(i + 2) = &H37) Or (b(i + 2) = &H38) Or (b(i + 2) = &H41) Or (b(i + 2) = &H58)) Then

                Dim fnlen = 8
                ' The name starts eight bytes before the marker, so a marker found before index 8
                ' is skipped because j would be negative.
                Dim j = i - fnlen
                If j >= 0 Then
                    Dim isErr As Boolean
                    'strip 2 + 6
                    isErr = False
                    For k = 0 To 2 - 1
                        If Not ((&H41 <= b(j + k) And b(j + k) <= &H5A) Or (&H61 <= b(j + k) And b(j + k) <= &H7A)) Then
                            isErr = True
                        End If
                    Next
                    If Not isErr Then
                        'There is a non-numeric character in the numeric part
                        isErr = False
                        For k = 2 To fnlen - 1
                            If Not (&H30 <= b(j + k) And b(j + k) <= &H39) Then
                                isErr = True
                            End If
                        Next
                        If Not isErr Then
                            Dim str As String = ""
                            ' Copies eleven bytes from j, the eight prefix bytes plus the three
                            ' marker bytes; for example, a marker at i = 20 gives bytes 12 to 22.
                            For k = 0 To fnlen + 2
                                str += Chr(b(j + k))
                            Next
                            Return str
                        End If

                    End If

                End If

            End If
        Next
        Return ""
    End Function

End Class
End Namespace
