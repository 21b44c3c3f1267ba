''' <summary>
''' Holds one name and reports whether another equals it under VB's = comparison.
''' </summary>
Public Class StringSearcher
    Dim _nome As String

    Public Sub New(ByVal nome As String)
        _nome = nome
    End Sub

    Public Function Find(ByVal nome As String) As Boolean
        Return (nome = _nome)
    End Function
End Class
