using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using CommonLibVB;
using plotterREClib;
using Xunit;
using ZedGraph;

namespace plotter2.Tests
{
    public class Form1Tests
    {
        static IEnumerable<Control> Descendants(Control c) =>
            c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(Descendants(x)));

        static ZedGraphParams Graph(Form1 form) => Descendants(form).OfType<ZedGraphParams>().Single();

        static GraphPane Pane(Form1 form) => Descendants(form).OfType<ZedGraphControl>().Single().GraphPane;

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

                Assert.Equal(20, pane.CurveList.Count);
                var hidden = graph.GraphVars.Where((v, i) => !((LineItem)pane.CurveList[i]).Line.IsVisible).Select(v => v.GroupId);
                Assert.Equal(new[] { 1004, 1005, 1012, 1013, 1015, 1016, 1017 }, hidden);
                // rpm, i_time, p_gas, temp, f_trim, lambda, p_pump, v_batt, s_bool
                Assert.Equal(9, pane.YAxisList.Count(a => a.IsVisible));
                Assert.Equal(Index(graph, 1002), pane.CurveList[Index(graph, 1003)].YAxisIndex);
                Assert.Equal("GasTemp", graph.GraphVars[Index(graph, 1008)].TranslationText);
            }
        }

        [Fact]
        public void Message_LandsOnItsCurvesAndInTheLegendWithTheChannelsDecimals()
        {
            using (var form = new Form1())
            {
                var graph = Graph(form);
                var pane = Pane(form);
                graph.ShowLegend();
                var legend = Application.OpenForms.OfType<ZedGraphFormLegend>().Last();
                var grid = Descendants(legend).OfType<DataGridView>().Single();
                var gf = form.Controls.OfType<GraphicForm>().Single();

                gf.UpdateSignals(Form1.SensorData.FromJson("{\"Time\":1,\"Giri\":1500,\"Inj\":4.6,\"TempGas\":35.2,\"FlagStatus1\":16}").ToCommValueCollection());

                double[] Ys(int id) { var c = pane.CurveList[Index(graph, id)]; return Enumerable.Range(0, c.NPts).Select(i => c.Points[i].Y).ToArray(); }
                string Shown(int id) => (string)grid.Rows.Cast<DataGridViewRow>()
                    .Single(r => (string)r.Tag == graph.GraphVars[Index(graph, id)].LegendText).Cells["Value"].Value;

                Assert.Equal(new[] { "1500", "4.60", "35.2", "1" }, new[] { Shown(1001), Shown(1002), Shown(1008), Shown(1020) }
                    .Select(s => s.Replace(',', '.')));

                gf.UpdateSignals(Form1.SensorData.FromJson("{\"Time\":2,\"Giri\":1600,\"Inj2\":3.5,\"FlagStatus1\":15}").ToCommValueCollection());
                Assert.Equal(new[] { 1500.0, 1600.0 }, Ys(1001));
                Assert.Equal(4.6, Ys(1002)[0], 5);
                // A disabled channel is hidden but still receives its values.
                Assert.Equal(3.5, Ys(1004)[1], 5);
                // Gas Mode is bit 4 of FlagStatus1.
                Assert.Equal(new[] { 1.0, 0.0 }, Ys(1020));
                legend.ForceClose();
            }
        }

        [Fact]
        public void Closing_WhileRecording_StopsTheRecorderFirst()
        {
            using (var form = new Form1())
            {
                var gf = form.Controls.OfType<GraphicForm>().Single();
                gf.StartRecording();
                // What closing the window runs; nothing was recorded, so no save is offered.
                typeof(Form1).GetMethod("Form1_FormClosing", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                    .Invoke(form, new object[] { form, new FormClosingEventArgs(CloseReason.UserClosing, false) });
                Assert.False(gf.IsRecording);
            }
        }
    }
}
