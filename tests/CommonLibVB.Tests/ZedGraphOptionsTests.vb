''' <summary>
''' Checks that ZedGraphOptions keeps its variable list through a Save and Load round trip, with
''' doubles dropped on the way back, and that Load refuses a binary file holding another type. The
''' second test relies on NotAnOption's shared flag to record whether deserialization ever completed
''' an object, which separates refusal before construction from failure after it.
''' </summary>
Public Class ZedGraphOptionsTests

    <Fact>
    Public Sub SaveThenLoad_KeepsTheVariables_WithoutDoubles()
        Dim file As String = IO.Path.GetTempFileName()
        Dim o As New ZedGraphOptions()
        Dim giri As New ZedGraphVar(1, "1__Giri", "rpm", 0, 0, 0, 8000, Color.Red, 2)
        o.GraphVars.Add(New ZedGraphVar(1, "1__Giri", "rpm", 0, 0, 0, 10, Color.Blue, 1))
        o.GraphVars.Add(New ZedGraphVar(2, "2__Inj", "ms", 0, 0, 0, 10, Color.Blue, 1) With {.ReferTo = giri})
        ' Add replaces a variable of the same GroupId and Name in place; Insert may make a double.
        o.GraphVars.Add(giri)
        o.GraphVars.Insert(2, New ZedGraphVar(1, "1__Giri", "rpm", 0, 0, 0, 20, Color.Blue, 1))
        ZedGraphOptions.Save(file, o)

        Dim back As ZedGraphOptions = ZedGraphOptions.Load(file)
        IO.File.Delete(file)
        ' RemoveDouble keeps the last of each GroupId and Name pair.
        Assert.Equal(New String() {"2__Inj", "1__Giri"}, back.GraphVars.Select(Function(v) v.Name).ToArray())
        ' The 1__Giri that is kept is the inserted one, with a maximum of 20, and it comes after
        ' Inj.
        Assert.Equal(20D, back.GraphVars(1).PlotYaxisMax)
        Assert.Equal("1__Giri", back.GraphVars(0).ReferTo.Name)
        Assert.True(back.HasGraphVars)
        back.ClearGraphVars()
        Assert.False(back.HasGraphVars)
    End Sub

    <Serializable()>
    Public Class NotAnOption
        ''' <summary>
        ''' The flag is Shared because the object being deserialized is never handed back to the
        ''' test.
        ''' </summary>
        Public Shared Built As Boolean = False

        <Runtime.Serialization.OnDeserialized()>
        Private Sub _built(c As Runtime.Serialization.StreamingContext)
            Built = True
        End Sub
    End Class

    <Fact>
    Public Sub Load_FileOfAnotherType_IsRefusedBeforeItsObjectsAreBuilt()
        Dim file As String = IO.Path.GetTempFileName()
        Using fs As IO.Stream = IO.File.Create(file)
            Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(fs, New NotAnOption())
        End Using
        ' Load must throw SerializationException, and the flag checked below shows that
        ' OnDeserialized never ran.
        Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() ZedGraphOptions.Load(file))
        IO.File.Delete(file)
        Assert.False(NotAnOption.Built)
    End Sub

End Class
