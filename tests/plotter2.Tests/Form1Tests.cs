/*
 * Drives a real Form1 through its controls, found by walking the control tree. One test checks the
 * graph built at start, one sends JSON messages over TCP to the form's listener and reads them
 * back from the curves and the legend grid, and one checks that closing stops a running recorder.
 * The tests pump the message loop by hand while they wait, because the form's updates only show
 * after it runs.
 */
using System.Collections.Generic;
using System.Linq;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using CommonLibVB;
using plotterREClib;
using Xunit;
using ZedGraph;

namespace plotter2.Tests
{
    public class Form1Tests
    {
        /// <summary>
        /// Depth-first list of every control below c, each child followed by its own descendants.
        /// </summary>
        static IEnumerable<Control> Descendants(Control c) =>
            c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(Descendants(x)));

        static ZedGraphParams Graph(Form1 form) => Descendants(form).OfType<ZedGraphParams>().Single();

        static GraphPane Pane(Form1 form) => Descendants(form).OfType<ZedGraphControl>().Single().GraphPane;

        /// <summary>
        /// A channel's position in GraphVars, which is also used as its index in CurveList, so the
        /// tests rely on curves being added in GraphVars order.
        /// </summary>
        static int Index(ZedGraphParams graph, int id) => graph.GraphVars.ToList().FindIndex(v => v.GroupId == id);

        [Fact]
        public void Start_PlotsEveryChannelWithTheEnabledOnesOnTheirSharedAxes()
        {
            using (var form = new Form1())
            {
                Assert.Equal("plotter2 " + typeof(Form1).Assembly.GetName().Version, form.Text);
                Assert.Equal(DockStyle.Fill, form.Controls.OfType<GraphicForm>().Single().Dock);
                var graph = Graph(form);
                var pane = Pane(form);
                var zgc = Descendants(form).OfType<ZedGraphControl>().Single();
                // The pane is sized to the control, not left at a new pane's default size.
                Assert.Equal(zgc.ClientSize.Width, pane.Rect.Width, 0);

                // One curve per channel, disabled channels included.
                Assert.Equal(20, pane.CurveList.Count);
                var hidden = graph.GraphVars.Where((v, i) => !((LineItem)pane.CurveList[i]).Line.IsVisible).Select(v => v.GroupId);
                Assert.Equal(new[] { 1004, 1005, 1012, 1013, 1015, 1016, 1017 }, hidden);
                // rpm, i_time, p_gas, temp, f_trim, lambda, p_pump, v_batt, s_bool
                Assert.Equal(9, pane.YAxisList.Count(a => a.IsVisible));
                // Channel 1003 shares an axis string with 1002, so it plots on the axis of 1002,
                // whose axis index equals the position of 1002.
                Assert.Equal(Index(graph, 1002), pane.CurveList[Index(graph, 1003)].YAxisIndex);
                Assert.Equal("GasTemp", graph.GraphVars[Index(graph, 1008)].TranslationText);
            }
        }

        /// <summary>
        /// Runs the message loop every 20 ms until done is true or 10 s pass, then fails the test
        /// if done never became true.
        /// </summary>
        static void PumpUntil(System.Func<bool> done)
        {
            var end = System.DateTime.Now.AddSeconds(10);
            bool ok;
            while (!(ok = done()) && System.DateTime.Now < end) { Application.DoEvents(); Thread.Sleep(20); }
            Assert.True(ok);
        }

        [Fact]
        public void Messages_SentToTheListener_LandOnTheirCurvesAndInTheLegendWithTheChannelsDecimals()
        {
            using (var form = new Form1())
            {
                // Load starts the listener on 127.0.0.1:8888.
                form.Show();
                var graph = Graph(form);
                var pane = Pane(form);
                graph.ShowLegend();
                var legend = Application.OpenForms.OfType<ZedGraphFormLegend>().Last();
                var grid = Descendants(legend).OfType<DataGridView>().Single();

                double[] Ys(int id) { var c = pane.CurveList[Index(graph, id)]; return Enumerable.Range(0, c.NPts).Select(i => c.Points[i].Y).ToArray(); }
                string Shown(int id) => ((string)grid.Rows.Cast<DataGridViewRow>()
                    .Single(r => (string)r.Tag == graph.GraphVars[Index(graph, id)].LegendText).Cells["Value"].Value).Replace(',', '.');

                // Retries the connection until the listener accepts it, because it may not be
                // listening yet.
                TcpClient Connect() { TcpClient c = null; PumpUntil(() => { try { c = new TcpClient("127.0.0.1", 8888) { NoDelay = true }; return true; } catch (SocketException) { return false; } }); return c; }
                // Waits 300 ms while still pumping messages, so the bytes sent so far reach the
                // server before the next step.
                void Pause() { var until = System.DateTime.Now.AddMilliseconds(300); PumpUntil(() => System.DateTime.Now > until); }
                using (var client = Connect())
                {
                    var stream = client.GetStream();
                    void Send(string message) { var b = Encoding.ASCII.GetBytes(message); stream.Write(b, 0, b.Length); }

                    // A bad message is skipped and the connection stays open.
                    Send("not json");
                    Pause();
                    // TCP may split a message over two reads, or join two messages in one read.
                    Send("{\"Time\":1,\"Giri\":1500,\"Inj\":4.6,");
                    Pause();
                    Send("\"TempGas\":35.2,\"FlagStatus1\":16}");
                    // The first message is only complete after its second half arrives, so the
                    // test waits for its rpm to show in the legend.
                    PumpUntil(() => Shown(1001) == "1500");
                    // Inj shows two decimals and TempGas one, following each channel's precision;
                    // FlagStatus1 16 has bit 4 set, so the flag channel shows 1.
                    Assert.Equal(new[] { "4.60", "35.2", "1" }, new[] { Shown(1002), Shown(1008), Shown(1020) });

                    Send("{\"Time\":2,\"Giri\":1600,\"Inj2\":3.5,\"FlagStatus1\":15}{\"Time\":3,\"Giri\":1700}");
                    // Two messages in one write must add two more points, making three in all.
                    PumpUntil(() => Ys(1001).Length == 3);
                }
                // A sender that resets its connection ends only that connection.
                var reset = Connect();
                // The half message leaves the connection mid-message when it is reset.
                reset.GetStream().Write(new byte[] { (byte)'{' }, 0, 1);
                Pause();
                // A zero linger time makes Close reset the connection instead of closing it
                // normally.
                reset.Client.LingerState = new LingerOption(true, 0);
                reset.Client.Close();
                using (var client = Connect())
                {
                    var b = Encoding.ASCII.GetBytes("{\"Time\":4,\"Giri\":1800}");
                    client.GetStream().Write(b, 0, b.Length);
                    PumpUntil(() => Ys(1001).Length == 4);
                }
                Assert.Equal(new[] { 1500.0, 1600.0, 1700.0, 1800.0 }, Ys(1001));
                // Doubles that come from float values are compared to five decimals.
                Assert.Equal(4.6, Ys(1002)[0], 5);
                // A disabled channel is hidden but still receives its values.
                Assert.Equal(3.5, Ys(1004)[1], 5);
                // Gas Mode is bit 4 of FlagStatus1.
                Assert.Equal(new[] { 1.0, 0.0, 0.0, 0.0 }, Ys(1020));
                legend.ForceClose();
                form.Close();
                // Closing stops the listener on purpose, which is no error to report.
                Pause();
                // Stopping the listener must not have opened a message box.
                Assert.DoesNotContain(Application.OpenForms.Cast<Form>(), f => f.GetType().Name == "MessageBoxForm");
            }
        }

        [Fact]
        public void Closing_WhileRecording_StopsTheRecorderFirst()
        {
            using (var form = new Form1())
            {
                var gf = form.Controls.OfType<GraphicForm>().Single();
                // Recording starts while no values have been added.
                gf.StartRecording();
                // What closing the window runs; nothing was recorded, so no save is offered.
                typeof(Form1).GetMethod("Form1_FormClosing", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                    .Invoke(form, new object[] { form, new FormClosingEventArgs(CloseReason.UserClosing, false) });
                Assert.False(gf.IsRecording);
            }
        }
    }
}
