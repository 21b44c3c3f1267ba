Imports System.IO

<Serializable()>
Public Class ZedGraphOptions

    '** Contiene la data in cui le option sono state salvate
    Public Property DataSalvataggio As DateTime
    Public Property GraphVars As ZedGraphVarCollection

    Public ReadOnly Property HasGraphVars As Boolean
        Get
            If GraphVars Is Nothing Then
                Return False
            Else
                Return GraphVars.Count > 0
            End If
        End Get
    End Property

    Public Sub ClearGraphVars()
        GraphVars.Clear()
    End Sub

    Public Sub New()
        GraphVars = New ZedGraphVarCollection()
    End Sub

    Public Shared Function Load(p_nome_file As String) As ZedGraphOptions

        Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter() With {.Binder = New OptionsBinder()}
        Dim op As Object

        ' Open the file containing the data that you want to deserialize.
        Using fs As Stream = File.Open(p_nome_file, FileMode.Open)
            op = formatter.Deserialize(fs)
        End Using
        op.GraphVars.RemoveDouble()

        Return DirectCast(op, ZedGraphOptions)

    End Function

    Public Shared Sub Save(p_nome_file As String, o As ZedGraphOptions)
        o.DataSalvataggio = Date.Now
        o.GraphVars.RemoveDouble()
        Using fs As Stream = File.Open(p_nome_file, FileMode.Create)
            Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            formatter.Serialize(fs, o)
        End Using
    End Sub

    ''' <summary>
    ''' An options file may hold only the types an options object is made of; any other type is
    ''' refused before it is built.
    ''' </summary>
    Private NotInheritable Class OptionsBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        Private Shared ReadOnly _allowed As Type() = {GetType(ZedGraphOptions), GetType(ZedGraphVarCollection), GetType(ZedGraphVar), GetType(List(Of ZedGraphVar)), GetType(Color)}

        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            Dim t As Type = Type.GetType(String.Format("{0}, {1}", typeName, assemblyName))
            If t Is Nothing OrElse Array.IndexOf(_allowed, t) < 0 Then
                Throw New System.Runtime.Serialization.SerializationException(String.Format("Type not allowed in an options file: {0}", typeName))
            End If
            Return t
        End Function
    End Class

End Class
