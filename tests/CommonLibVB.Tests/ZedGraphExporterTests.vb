Imports System.IO
Imports ZedGraph

Public Class ZedGraphExporterTests

    ' A recorder on a graph with two curves, "Inj" sharing the axis of "Giri", in a new temp folder.
    Private Function _recorder(ByRef z As ZedGraphControl, ByRef temp As String) As ZedGraphRecorder
        ' Each call gets its own GUID-named folder under the temp path, passed as both folder
        ' arguments of the recorder; the tests delete it at the end.
        temp = Path.Combine(Path.GetTempPath(), "rec_" & Guid.NewGuid().ToString("N"))
        ' Giri's Y range is 0 to 8000, followed by colour Red and line width 2; Inj's is 0 to 10,
        ' with Blue and 1.5.
        Dim giri As New ZedGraphVar(1, "1__Giri", "rpm", 0, 0, 0, 8000, Color.Red, 2)
        ' ReferTo puts Inj on Giri's axis; the ascii export below writes this as refer_to 1 and
        ' leaves Inj's y_min and y_max empty.
        Dim inj As New ZedGraphVar(2, "2__Inj", "ms", 0, 0, 0, 10, Color.Blue, 1.5) With {.ReferTo = giri}
        Dim vars As New ZedGraphVarCollection() From {giri, inj}
        z = New ZedGraphControl()
        ' The curves are added in the same order as the variables, so curve 0 is Giri and curve 1
        ' is Inj in every assert.
        z.GraphPane.AddCurve("Giri", New PointPairList(), Color.Red)
        z.GraphPane.AddCurve("Inj", New PointPairList(), Color.Blue)
        Return New ZedGraphRecorder(vars, z, temp, temp, "")
    End Function

    ' The viewer shows both curves with what the recorder knew of them.
    Private Sub _assert_viewer_shows_run(file As String)
        Using v As New ZedGraphViewer(file)
            ' LoadResult True means the file was read; the failing case is checked through
            ' _viewer_rejects.
            Assert.True(v.LoadResult)
            Dim g As ZedGraphParams = v.Controls.OfType(Of ZedGraphParams)().Single()
            ' Legend text is the name without its numeric prefix, followed by the unit in
            ' brackets: 1__Giri with rpm gives Giri [rpm].
            Assert.Equal({"Giri [rpm]", "Inj [ms]"}, g.GraphVars.Select(Function(x) x.LegendText))
            ' Colours are compared through ToArgb, because Color equality also compares names, and
            ' a read-back colour need not carry the name Red.
            Assert.Equal(Color.Red.ToArgb(), g.GraphVars(0).PlotColor.ToArgb())
            Assert.Equal(1.5F, g.GraphVars(1).PlotWidth)
            Assert.Equal(8000D, g.GraphVars(0).PlotYaxisMax)
            ' The reference comes back as the very same variable object, not a copy.
            Assert.Same(g.GraphVars(0), g.GraphVars(1).ReferTo)
            Dim curves As CurveList = g.Controls.OfType(Of ZedGraphControl)().Single().GraphPane.CurveList
            ' Giri has eight points, seven from the first chunk and one from the second, and Inj
            ' has one.
            Assert.Equal({8, 1}, curves.Select(Function(c) c.Points.Count))
            Assert.Equal(1600.25, curves(0).Points(7).Y)
            Assert.Equal(4.6, curves(1).Points(0).Y)
            v.CloseExt()
        End Using
    End Sub

    <Fact>
    Public Sub RecordedRun_ExportedFiles_OpenInViewer()
        Dim z As ZedGraphControl = Nothing
        Dim temp As String = Nothing
        Dim rec As ZedGraphRecorder = _recorder(z, temp)
        ' RecorderStart comes before any point, and each RecorderUpdate(True) that follows writes
        ' a chunk.
        rec.RecorderStart()
        For x As Integer = 1 To 7
            z.GraphPane.CurveList(0).AddPoint(x, 1500)
        Next
        z.GraphPane.CurveList(1).AddPoint(1, 4.6)
        rec.RecorderUpdate(True)
        ' The second chunk holds only the points after the first.
        z.GraphPane.CurveList(0).AddPoint(8, 1600.25)
        rec.RecorderUpdate(True)
        ' HasPoints is given only the folder, so it judges from what the two chunks put on disk.
        Assert.True(ZedGraphExporter.HasPoints(temp))

        Dim file As String = Path.Combine(temp, "out")
        ' Each export reads the folder and writes one file; the xlsx and xml files are checked by
        ' opening them in the viewer.
        ZedGraphExporter.ExportExcelXlsx(file & ".xlsx", temp)
        _assert_viewer_shows_run(file & ".xlsx")
        ZedGraphExporter.ExportExcelXml(file & ".xml", temp)
        _assert_viewer_shows_run(file & ".xml")
        ' ExportAscii adds the .ascii extension itself, so it is given the name without one.
        ZedGraphExporter.ExportAscii(file, temp)
        Dim lines() As String = System.IO.File.ReadAllLines(file & ".ascii")
        ' Eighteen lines: version and nine property lines make ten header lines, then one row for
        ' each X from 1 to 8.
        Assert.Equal(18, lines.Length)
        ' Each variable takes two tab-separated columns, a label and a value; Inj, which refers to
        ' Giri, has empty y_min and y_max cells.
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
            "1" & vbTab & "1500" & vbTab & "1" & vbTab & "4.6"}, lines.Take(11))
        ' Row x = 8 has Giri's 1600.25 and then two empty cells for Inj, which has no point at
        ' that X.
        Assert.Equal("8" & vbTab & "1600.25" & vbTab & vbTab, lines(17))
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
        ' Chunk files are numbered from plot_000000.json, and the first update writes one even
        ' when no curve has points.
        Assert.True(File.Exists(Path.Combine(temp, "plot_000000.json")))
        Assert.False(ZedGraphExporter.HasPoints(temp))
        ' A new start clears the files of the last run.
        z.GraphPane.CurveList(0).AddPoint(1, 1)
        rec.RecorderUpdate(True)
        Assert.True(ZedGraphExporter.HasPoints(temp))
        ' A second RecorderStart on the same folder removes the earlier run's files, so HasPoints
        ' turns False.
        rec.RecorderStart()
        Assert.False(ZedGraphExporter.HasPoints(temp))
        Directory.Delete(temp, True)
    End Sub

    <Fact>
    Public Sub Viewer_SignalWithoutLimits_GetsAnAxisRangeOutsideItsNegativeSamples()
        Dim z As ZedGraphControl = Nothing
        Dim temp As String = Nothing
        Dim rec As ZedGraphRecorder = _recorder(z, temp)
        rec.RecorderStart()
        z.GraphPane.CurveList(0).AddPoint(1, 1500)
        ' Both of Inj's samples, -4.6 and -2, are negative.
        z.GraphPane.CurveList(1).AddPoint(1, -4.6)
        z.GraphPane.CurveList(1).AddPoint(2, -2)
        rec.RecorderUpdate(True)
        Dim file As String = Path.Combine(temp, "out.xlsx")
        ZedGraphExporter.ExportExcelXlsx(file, temp)
        Using v As New ZedGraphViewer(file)
            ' Inj shares the axis of Giri, so the file holds no limits for it.
            Dim inj As ZedGraphVar = v.Controls.OfType(Of ZedGraphParams)().Single().GraphVars(1)
            ' The expected limits lie outside the samples, below -4.6 and above -2, and not at the
            ' 0 to 10 given to Inj, which the file does not hold.
            Assert.Equal({-5.16D, -1.7D}, {inj.PlotYaxisMin, inj.PlotYaxisMax})
            v.CloseExt()
        End Using
        Directory.Delete(temp, True)
    End Sub

    ' What the viewer's message box says when it rejects the file; a timer closes the box.
    Private Function _viewer_rejects(file As String) As String
        Dim said As String = Nothing
        ' Tick makes this the WinForms timer, whose ticks run on the UI thread inside the message
        ' box's modal loop.
        Using t As New Timer() With {.Interval = 100}
            AddHandler t.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        ' Mono's message box keeps its text in msgbox_text.
                        Dim text As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        ' Forms without that field are skipped, so only message boxes are read and
                        ' closed.
                        If text IsNot Nothing Then
                            said = text.GetValue(f)
                            f.Close()
                        End If
                    Next
                End Sub
            t.Start()
            ' The box appears while the viewer is being built, and the constructor returns once
            ' the timer has closed it.
            Using v As New ZedGraphViewer(file)
                Assert.False(v.LoadResult)
                v.CloseExt()
            End Using
        End Using
        ' Stays Nothing if no box appeared.
        Return said
    End Function

    <Fact>
    Public Sub FileNotARecording_ViewerSaysWhy()
        ' GetTempFileName creates an empty .tmp file, which the viewer must reject; the .xml file
        ' beside it holds XML without a Table.
        Dim file As String = Path.GetTempFileName()
        System.IO.File.WriteAllText(file & ".xml", "<notes/>")
        Assert.Equal("Invalid file format: no Table found!", _viewer_rejects(file & ".xml"))
        Assert.StartsWith("Unsupported file format.", _viewer_rejects(file))
        System.IO.File.Delete(file & ".xml")
        System.IO.File.Delete(file)
    End Sub

End Class
