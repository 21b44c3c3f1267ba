using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using CommonLibVB;

namespace plotterREClib
{
    /// <summary>
    /// Plots the channels of a SensorData.CommInfoCollection on a ZedGraphParams graph held in
    /// panelBase: one curve per channel, one axis per axis string.
    /// </summary>
    public class GraphicForm : BaseForm
    {
        private ZedGraphParams _graph;
        private readonly Dictionary<int, SensorData.CommInfo> _infos = new Dictionary<int, SensorData.CommInfo>();

        public bool IsRecording
        {
            get { return _graph != null && _graph.IsRecorderStarted(); }
        }

        /// <summary>
        /// The recorder splits a variable name of the form "id__name" back into id and name.
        /// </summary>
        private static string VarName(SensorData.CommInfo info)
        {
            return $"{info.id}__{info.name}";
        }

        /// <summary>
        /// Replaces the graph with one that plots the given channels. The first channel of each
        /// axis string owns the axis and the others share it; disabled channels are hidden.
        /// </summary>
        public void CreateGraph(SensorData.CommInfoCollection infos)
        {
            if (_graph != null)
            {
                panelBase.Controls.Remove(_graph);
                _graph.Dispose();
            }
            _infos.Clear();

            _graph = new ZedGraphParams { ValuesInLegend = true };
            // A channel removed from the graph by the user gets no more values.
            _graph.GraphVarRemoved += (s, e) => _infos.Remove(e.GroupId);
            panelBase.Controls.Add(_graph);

            var axisOwners = new Dictionary<string, ZedGraphVar>();
            foreach (var info in infos)
            {
                var range = info.GetStandardRangeForAxis();
                var v = new ZedGraphVar(info.id, VarName(info), info.unit ?? "", 0, 0, (decimal)range.Min, (decimal)range.Max,
                                        Utils.GetRandomVisibleColor(), 2)
                {
                    TranslationText = info.legend ?? info.name,
                    Visible = info.enabled
                };
                string axis = info.axis ?? "";
                if (axisOwners.TryGetValue(axis, out var owner))
                    v.ReferTo = owner;
                else
                    axisOwners[axis] = v;
                _graph.GraphVars.Add(v, false);
                _infos[info.id] = info;
            }

            // SetupObjects sizes the new graph by copying the panel's size, so it is docked after.
            _graph.SetupObjects(Path.Combine(Path.GetTempPath(), "plotterREClib"), "", "");
            _graph.Dock = DockStyle.Fill;
        }

        /// <summary>
        /// Adds each value to the curve of its id, hidden curves included, and shows it in the
        /// legend with the channel's decimals. The graph is redrawn by RefreshData.
        /// </summary>
        public void UpdateSignals(SensorData.CommValueCollection values)
        {
            if (_graph == null) return;
            DateTime now = DateTime.Now;
            foreach (var cv in values)
            {
                if (!_infos.TryGetValue(cv.id, out var info)) continue;
                _graph.UpdateObject(info.id, VarName(info), cv.value.ToString(), false, now);
                _graph.UpdateLegendValue(info.id, VarName(info), cv.value.ToString("F" + info.GetDecimalPlacesFromPrecision()));
            }
        }

        public void RefreshData()
        {
            _graph?.Redraw();
        }

        public void StartRecording()
        {
            _graph?.RecorderStart();
        }

        public void StopRecording()
        {
            _graph?.RecorderStop();
        }
    }
}
