/*
 * Exercises SensorData inside a real WinForms window. Each test builds a Caller, which places a
 * GraphicForm in a shown Form and joins SensorData to both. The test then feeds JSON messages and
 * pumps the message loop before it asserts. A framework_d2u message carries a channel list that
 * rebuilds the graph variables. A framework_d2u_data message carries values, and a framework_u2d
 * message carries a command string. The tests cover building the graph, curve values, recording
 * and its save dialog, restoring the window, ignoring unknown input and restarting through a probe
 * executable.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using CommonLibVB;
using Xunit;

namespace plotterREClib.Tests
{
    public class SensorDataTests
    {
        /// <summary>
        /// The third channel is disabled and shares axis y1 with the second, which the first test
        /// expects to make it refer to the second.
        /// </summary>
        const string Channels = @"{""type"":""framework_d2u"",""payload"":[
            {""id"":1,""name"":""Giri"",""legend"":""RPM"",""unit"":""rpm"",""axis"":""y"",""precision"":1,""enabled"":true},
            {""id"":2,""name"":""Inj"",""legend"":""GInjTime"",""unit"":""ms"",""axis"":""y1"",""precision"":0.01,""enabled"":true},
            {""id"":3,""name"":""InjBenz"",""legend"":""PInjTime"",""unit"":""ms"",""axis"":""y1"",""precision"":0.01,""enabled"":false}]}";
        /// <summary>
        /// There are values only for channels 1 and 3, so channel 2's curve must stay empty.
        /// </summary>
        const string Values = @"{""type"":""framework_d2u_data"",""payload"":[
            {""id"":1,""name"":""Giri"",""value"":1500},{""id"":3,""name"":""InjBenz"",""value"":2.5}]}";

        /// <summary>
        /// The command is concatenated unescaped, so it must hold no quotes or backslashes.
        /// </summary>
        static string Command(string command) => @"{""type"":""framework_u2d"",""payload"":""" + command + @"""}";

        /// <summary>
        /// This walks depth-first, yielding each parent before its children, so controls nested at
        /// any level are found.
        /// </summary>
        static IEnumerable<Control> Descendants(Control c) =>
            c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(Descendants(x)));

        /// <summary>A caller's window: a form holding a GraphicForm, with SensorData joined to both.</summary>
        sealed class Caller : IDisposable
        {
            public readonly Form Form = new Form();
            public readonly GraphicForm Graph = new GraphicForm { Dock = DockStyle.Fill };
            public readonly SensorData Data = new SensorData();

            public Caller()
            {
                Form.Controls.Add(Graph);
                Data.SetGraphicForm(Graph);
                Data.SetMainForm(Form);
                // The form is shown before any message arrives, so the window exists for whatever
                // SensorData posts to it.
                Form.Show();
            }

            /// <summary>Passes a message in, then lets the form run what SensorData posted to it.</summary>
            public void Receive(string json)
            {
                Data.UpdateFromJson(json);
                // DoEvents runs the queued window messages, so work posted by UpdateFromJson has
                // finished before the caller asserts.
                Application.DoEvents();
            }

            /// <summary>
            /// Single throws unless exactly one such control exists in the graph.
            /// </summary>
            public ZedGraphParams Params => Descendants(Graph).OfType<ZedGraphParams>().Single();

            public ZedGraph.CurveList Curves => Descendants(Graph).OfType<ZedGraph.ZedGraphControl>().Single().GraphPane.CurveList;

            public void Dispose() => Form.Dispose();
        }

        [Fact]
        public void ChannelList_BuildsTheGraph_AndValueMessagesMoveItsCurves()
        {
            using (var c = new Caller())
            {
                c.Receive(Channels);
                var vars = c.Params.GraphVars;
                Assert.Equal(new[] { "RPM", "GInjTime", "PInjTime" }, vars.Select(v => v.TranslationText));
                // The second channel on y1 refers to the first on that axis, while the first
                // channel on y refers to nothing.
                Assert.Same(vars[1], vars[2].ReferTo);
                Assert.Null(vars[0].ReferTo);
                Assert.False(vars[2].Visible);

                c.Receive(Values);
                Assert.Equal(1500, c.Curves[0].Points[c.Curves[0].Points.Count - 1].Y);
                // The disabled channel still gets its value.
                Assert.Equal(2.5, c.Curves[2].Points[c.Curves[2].Points.Count - 1].Y);
                Assert.Equal(0, c.Curves[1].Points.Count);
                // Lookup by name ignores case, as "gIRI" finds Giri; a channel with no value yet
                // and an unknown name both read 0.
                Assert.Equal(1500f, c.Data.GetValueByName("gIRI"));
                Assert.Equal(0f, c.Data.GetValueByName("Inj"));
                Assert.Equal(0f, c.Data.GetValueByName("unknown"));

                // A new channel list replaces the old one entirely: only Lambda remains, and
                // Giri's stored value reads 0.
                c.Receive(@"{""type"":""framework_d2u"",""payload"":[{""id"":9,""name"":""Lambda"",""legend"":""Lambda"",""axis"":""lambda"",""precision"":0.01,""enabled"":true}]}");
                Assert.Equal("Lambda", c.Params.GraphVars.Single().TranslationText);
                Assert.Equal(0f, c.Data.GetValueByName("Giri"));
            }
        }

        [Fact]
        public void RecordingCommands_RecordAndOfferTheSave()
        {
            using (var c = new Caller())
            using (var t = new Timer { Interval = 200 })
            {
                c.Receive(Channels);
                c.Receive(Command("app_start_recording"));
                Assert.True(c.Graph.IsRecording);
                c.Receive(Values);

                string offered = null;
                // Stopping the recording blocks inside a modal dialog, so this 200 ms timer polls
                // for it, records its title and clicks Cancel so that Receive can return.
                t.Tick += (s, e) =>
                {
                    var dlg = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal);
                    if (dlg == null) return;
                    t.Stop();
                    offered = dlg.Text;
                    Descendants(dlg).OfType<Button>().First(b => b.Text == "Cancel").PerformClick();
                };
                t.Start();
                c.Receive(Command("app_stop_recording"));
                Assert.Equal("Save file", offered);
                // Cancelling the save still ends the recording.
                Assert.False(c.Graph.IsRecording);
            }
        }

        [Fact]
        public void BringToTop_RestoresAMinimizedWindow()
        {
            using (var c = new Caller())
            {
                c.Form.WindowState = FormWindowState.Minimized;
                c.Receive(Command("app_bring_to_top"));
                Assert.Equal(FormWindowState.Normal, c.Form.WindowState);
                // The window comes back to normal state and is not left topmost.
                Assert.False(c.Form.TopMost);
            }
        }

        [Fact]
        public void UnknownMessagesAreIgnored_AndMalformedJsonThrows()
        {
            using (var c = new Caller())
            {
                c.Receive(Channels);
                c.Receive(@"{""type"":""something_else"",""payload"":[]}");
                // A message without a type is ignored like an unknown type.
                c.Receive(@"{""payload"":[]}");
                c.Receive(Command("app_unknown"));
                Assert.Equal(3, c.Params.GraphVars.Count);
                Assert.False(c.Graph.IsRecording);
                // Malformed JSON surfaces as a Newtonsoft JsonException from UpdateFromJson
                // itself.
                Assert.ThrowsAny<Newtonsoft.Json.JsonException>(() => c.Data.UpdateFromJson("{not json"));
            }
            // Without a graph joined, a channel list is kept but nothing is drawn.
            var alone = new SensorData();
            alone.UpdateFromJson(Channels);
            Assert.Equal(3, alone.CommInfos.Count);
        }

        [Fact]
        public void RestartApplication_StartsTheProgramAgainWithTheSameArguments()
        {
            string log = Path.GetTempFileName();
            // The file is deleted so that the wait below can tell when the probe creates it.
            File.Delete(log);
            string probe = Path.Combine(Path.GetDirectoryName(typeof(SensorDataTests).Assembly.Location), "RestartProbe.exe");
            // Only the first run is awaited; the restarted one keeps running, hence the polling.
            Process.Start(probe, "\"" + log + "\" plain \"with space\"").WaitForExit();
            // This waits up to 100 × 100 ms = 10 s for two lines.
            for (int i = 0; i < 100 && (!File.Exists(log) || File.ReadAllLines(log).Length < 2); i++)
                System.Threading.Thread.Sleep(100);
            string[] lines = File.ReadAllLines(log);
            Assert.Equal(2, lines.Length);
            Assert.Equal(log + "|plain|with space", lines[1]);
            // The restarted run must log the same line, so the quoted argument with a space
            // survives as one argument.
            Assert.Equal(lines[0], lines[1]);
            File.Delete(log);
        }
    }
}
