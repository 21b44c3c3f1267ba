Imports System.IO
Imports ZedGraph

Public Class ZedGraphExporterTests

    ' A recorder on a graph with two curves, "Inj" sharing the axis of "Giri", in a new temp folder.
    Private Function _recorder(ByRef z As ZedGraphControl, ByRef temp As String) As ZedGraphRecorder
        temp = Path.Combine(Path.GetTempPath(), "rec_" & Guid.NewGuid().ToString("N"))
        Dim giri As New ZedGraphVar(1, "1__Giri", "rpm", 0, 0, 0, 8000, Color.Red, 2)
        Dim inj As New ZedGraphVar(2, "2__Inj", "ms", 0, 0, 0, 10, Color.Blue, 1.5) With {.ReferTo = giri}
        Dim vars As New ZedGraphVarCollection() From {giri, inj}
        z = New ZedGraphControl()
        z.GraphPane.AddCurve("Giri", New PointPairList(), Color.Red)
        z.GraphPane.AddCurve("Inj", New PointPairList(), Color.Blue)
        Return New ZedGraphRecorder(vars, z, temp, temp, "")
    End Function

    <Fact>
    Public Sub RecordedRun_ExportsEveryPointOfEveryChannel()
        Dim z As ZedGraphControl = Nothing
        Dim temp As String = Nothing
        Dim rec As ZedGraphRecorder = _recorder(z, temp)
        rec.RecorderStart()
        z.GraphPane.CurveList(0).AddPoint(1, 1500)
        z.GraphPane.CurveList(1).AddPoint(1, 4.6)
        rec.RecorderUpdate(True)
        ' The second chunk holds only the points after the first.
        z.GraphPane.CurveList(0).AddPoint(2, 1600.25)
        rec.RecorderUpdate(True)
        Assert.True(ZedGraphExporter.HasPoints(temp))

        Dim file As String = Path.Combine(temp, "out")
        ZedGraphExporter.ExportAscii(file, temp)
        Assert.Equal({
            "version" & vbTab & "1",
            "id" & vbTab & "1" & vbTab & "id" & vbTab & "2",
            "name" & vbTab & "Giri" & vbTab & "name" & vbTab & "Inj",
            "unit" & vbTab & "rpm" & vbTab & "unit" & vbTab & "ms",
            "refer_to" & vbTab & vbTab & "refer_to" & vbTab & "1",
            "color" & vbTab & "Red" & vbTab & "color" & vbTab & "Blue",
            "width" & vbTab & "2" & vbTab & "width" & vbTab & "1.5",
            "y_min" & vbTab & "0" & vbTab & "y_min" & vbTab,
            "y_max" & vbTab & "8000" & vbTab & "y_max" & vbTab,
            "type" & vbTab & "line" & vbTab & "type" & vbTab & "line",
            "1" & vbTab & "1500" & vbTab & "1" & vbTab & "4.6",
            "2" & vbTab & "1600.25" & vbTab & vbTab},
            System.IO.File.ReadAllLines(file & ".ascii"))
        Directory.Delete(temp, True)
    End Sub

    <Fact>
    Public Sub RecorderWithoutPoints_HasNothingToSave()
        Dim z As ZedGraphControl = Nothing
        Dim temp As String = Nothing
        Dim rec As ZedGraphRecorder = _recorder(z, temp)
        rec.RecorderStart()
        ' Curves without points still leave plot_meta.json and a chunk with empty values.
        rec.RecorderUpdate(True)
        Assert.True(File.Exists(Path.Combine(temp, "plot_000000.json")))
        Assert.False(ZedGraphExporter.HasPoints(temp))
        ' A new start clears the files of the last run.
        z.GraphPane.CurveList(0).AddPoint(1, 1)
        rec.RecorderUpdate(True)
        Assert.True(ZedGraphExporter.HasPoints(temp))
        rec.RecorderStart()
        Assert.False(ZedGraphExporter.HasPoints(temp))
        Directory.Delete(temp, True)
    End Sub

End Class
