/*
 * Tests GraphicForm on its own. A second CreateGraph must dispose the old graph and drop its
 * channels, and UpdateSignals must skip channels that were removed from the graph.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using CommonLibVB;
using Xunit;

namespace plotterREClib.Tests
{
    public class GraphicFormTests
    {
        static IEnumerable<Control> Descendants(Control c) =>
            c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(Descendants(x)));

        /// <summary>
        /// An enabled channel whose legend is its name in upper case, with unit u and precision
        /// 0.1.
        /// </summary>
        static SensorData.CommInfo Info(int id, string name, string axis) =>
            new SensorData.CommInfo { id = id, name = name, legend = name.ToUpper(), unit = "u", axis = axis, precision = 0.1f, enabled = true };

        static SensorData.CommValueCollection Values(params (int id, float value)[] values)
        {
            var c = new SensorData.CommValueCollection();
            c.AddRange(values.Select(v => new SensorData.CommValue { id = v.id, value = v.value }));
            return c;
        }

        [Fact]
        public void CreateGraph_Again_ReplacesTheGraphAndItsChannels()
        {
            using (var gf = new GraphicForm())
            {
                gf.CreateGraph(new SensorData.CommInfoCollection { Info(1, "a", "y"), Info(2, "b", "y") });
                var first = Descendants(gf).OfType<ZedGraphParams>().Single();
                gf.CreateGraph(new SensorData.CommInfoCollection { Info(3, "c", "y1") });

                var graph = Descendants(gf).OfType<ZedGraphParams>().Single();
                // The old graph was disposed, not only taken out of the panel.
                Assert.True(first.IsDisposed);
                var v = graph.GraphVars.Single();
                // Only the new channel remains, and axis string y1 gives it the range 0 to 100.
                Assert.Equal((3, "C", "u", 0m, 100m), (v.GroupId, v.TranslationText, v.Unit, v.PlotYaxisMin, v.PlotYaxisMax));
                // Values of channels that are no longer plotted are ignored.
                gf.UpdateSignals(Values((1, 5f), (3, 7f)));
                // The first curve got only the value for id 3, because id 1 belonged to the
                // replaced graph.
                Assert.Equal(7, Descendants(gf).OfType<ZedGraph.ZedGraphControl>().Single().GraphPane.CurveList[0].Points[0].Y);
            }
        }

        [Fact]
        public void ChannelsRemovedFromTheGraph_GetNoMoreValues()
        {
            using (var form = new Form())
            {
                var gf = new GraphicForm { Dock = DockStyle.Fill };
                form.Controls.Add(gf);
                gf.CreateGraph(new SensorData.CommInfoCollection { Info(1, "a", "y") });
                var graph = Descendants(gf).OfType<ZedGraphParams>().Single();
                // The legend's value column makes every update look its variable up.
                graph.ShowLegend();
                // Clearing the plots removes the channel, and GraphVarRemoved takes its id out of
                // the form's table.
                graph.ClearPlots();

                // The value for id 1 is then skipped, so no lookup of the removed variable throws.
                Assert.Null(Record.Exception(() => gf.UpdateSignals(Values((1, 5f)))));
                // Legend windows are separate forms, so they are closed here; otherwise they would
                // outlive the test.
                Application.OpenForms.OfType<ZedGraphFormLegend>().ToList().ForEach(l => l.ForceClose());
            }
        }
    }
}
