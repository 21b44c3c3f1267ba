/*
 * Parses JSON messages into signal metadata (CommInfos) and live readings (CommValues), then
 * passes each change to the Windows Forms side through BeginInvoke so the work runs on the form's
 * UI thread. UpdateFromJson picks a branch from the message's "type" and either replaces one of
 * the two collections or runs a recording or window command. Forms must be registered with
 * SetGraphicForm and SetMainForm first; until then, those updates are silently skipped.
 * GetValueByName links the two collections: it turns a signal name into an id through CommInfos,
 * then reads that id's value from CommValues.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Reflection;
using Newtonsoft.Json.Linq;
namespace plotterREClib
{
    [Serializable]
    public class SensorData
    {
        /// <summary>
        /// UpdateFromJson replaces these collections as whole objects and never edits them in
        /// place, so anyone holding an earlier reference keeps the earlier data.
        /// </summary>
        public CommValueCollection CommValues = new CommValueCollection();
        public CommInfoCollection CommInfos = new CommInfoCollection();
        
        // Control forms
        private GraphicForm _graphicForm;
        private Form _mainForm;
        
        /// <summary>
        /// These setters are the only way the forms get attached; every Invoke_ helper returns at
        /// once while its form is null.
        /// </summary>
        public void SetGraphicForm(GraphicForm f) { _graphicForm = f; }
        public void SetMainForm(Form f) { _mainForm = f; }

        //====================================================================================================================================
        public void UpdateFromJson(string json_string)
        {

            // JObject.Parse throws when the text is not a JSON object. A missing "type" gives
            // null, which matches no case, so the message has no effect.
            JObject json_obj = JObject.Parse(json_string);

            string header_type = json_obj["type"]?.ToString();  // Handle null
            switch (header_type)
            {
                case "framework_d2u":
                    // Update CommInfos if available
                    CommInfos = json_obj["payload"].ToObject<CommInfoCollection>();
                    Invoke_UpdateGraph();
                    // CommInfos is declared as CommInfoCollection, so this call binds to its
                    // hiding ToString and prints the fixed-width table, not List's type name.
                    Console.WriteLine(CommInfos.ToString());
                    break;
                
                case "framework_d2u_data":
                    // Update values if available
                    CommValues = json_obj["payload"].ToObject<CommValueCollection>();
                    Invoke_UpdateSignals();
                    break;
                
                case "framework_u2d":
                    // Handle command
                    string command = json_obj["payload"].ToObject<string>();
                    // Commands other than the three listed below are ignored.
                    switch (command)
                    {
                        case "app_bring_to_top":
                            Invoke_BringAppToTop();
                            break;
                        case "app_start_recording":
                            Invoke_StartRecording();
                            break;
                        case "app_stop_recording":
                            Invoke_StopRecording();
                            break;
                    }
                    break;
            }
        }

        // Invoke methods for cross-thread updates
        private void Invoke_UpdateGraph()
        {
            if (_graphicForm == null) return;
            try
            {
                // BeginInvoke needs a live window handle, hence this check. If the form is
                // disposed between the check and the call, the exception is swallowed. The lambda
                // reads the CommInfos field when it runs, not when it is queued, so a newer
                // message can replace the collection in between. Exceptions from CreateGraph
                // itself occur later on the UI thread and are not caught here.
                if (!_graphicForm.IsDisposed && _graphicForm.IsHandleCreated)
                {
                    _graphicForm.BeginInvoke(new MethodInvoker(() =>
                    {
                        _graphicForm.CreateGraph(CommInfos);
                    }));
                }
            }
            catch (Exception) { /* ignore */ }
        }
        private void Invoke_UpdateSignals()
        {
            if (_graphicForm == null) return;
            try
            {
                // Follows the same pattern as Invoke_UpdateGraph; UpdateSignals gets whatever
                // CommValues holds when the queued call runs.
                if (!_graphicForm.IsDisposed && _graphicForm.IsHandleCreated)
                {
                    _graphicForm.BeginInvoke(new MethodInvoker(() =>
                    {
                        _graphicForm.UpdateSignals(CommValues);
                    }));
                }
            }
            catch (Exception) { /* ignore */ }
        }

        private void Invoke_BringAppToTop()
        {
            if (_mainForm == null) return;
            try
            {
                if (!_mainForm.IsDisposed && _mainForm.IsHandleCreated)
                {
                    _mainForm.BeginInvoke(new MethodInvoker(() =>
                    {
                        // A minimized window must be restored first, or BringToFront and Activate
                        // have nothing visible to raise.
                        if (_mainForm.WindowState == FormWindowState.Minimized)
                            _mainForm.WindowState = FormWindowState.Normal;
                        _mainForm.BringToFront();
                        _mainForm.Activate();
                        _mainForm.Focus();
                        // Setting TopMost and clearing it at once lifts the window above other
                        // applications without leaving it pinned. The step is skipped when the
                        // form is already topmost, so that setting is kept.
                        if (!_mainForm.TopMost)
                        {
                            _mainForm.TopMost = true;
                            _mainForm.TopMost = false;
                        }
                    }));
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine("Error bringing apps to top: " + ex.Message);
            }
        }

        /// <summary>
        /// StartRecording and StopRecording run on the graphic form's UI thread, and their errors
        /// are reported to the console rather than ignored.
        /// </summary>
        private void Invoke_StartRecording()
        {
            if (_graphicForm == null) return;
            try
            {
                if (!_graphicForm.IsDisposed && _graphicForm.IsHandleCreated)
                {
                    _graphicForm.BeginInvoke(new MethodInvoker(() =>
                    {
                        _graphicForm.StartRecording();
                    }));
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine("Error starting recording: " + ex.Message);
            }
        }

        private void Invoke_StopRecording()
        {
            if (_graphicForm == null) return;
            try
            {
                if (!_graphicForm.IsDisposed && _graphicForm.IsHandleCreated)
                {
                    _graphicForm.BeginInvoke(new MethodInvoker(() =>
                    {
                        _graphicForm.StopRecording();
                    }));
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine("Error stopping recording: " + ex.Message);
            }
        }

        public float GetValueByName(string name)
        {
            // Zero is returned for null collections, an empty name, an unknown name or an id with
            // no value, so a real reading of 0 looks the same. Example: CommInfos {id 5, "Temp"}
            // and CommValues {id 5, 21.5}; "temp" gives id 5 and then 21.5.
            if (CommInfos == null || CommValues == null)
                return 0.0f;
            if (string.IsNullOrEmpty(name))
                return 0.0f;
            int id = CommInfos.GetIdByName(name);
            if (id == -1)
                return 0.0f;
            return CommValues.GetValueById(id);
        }

        // 1 write SensorData.CommValue to a string
        [Serializable]
        public class CommValueCollection : List<CommValue>
        {
            public float GetValueById(int id)
            {
                // If ids repeat, the first entry wins; an unmatched id yields 0.
                var cv = this?.FirstOrDefault(x => x.id == id);
                return cv?.value ?? 0.0f;
            }

            public override string ToString()
            {
                // Writes one "name,id,value" line per non-null entry, using the invariant culture
                // so the decimal mark is always '.'. Example: {"Temp", 5, 21.5} gives
                // "Temp,5,21.5" plus a newline.
                if (this == null || this.Count == 0)
                    return string.Empty;
                var sb = new StringBuilder();
                for (int i = 0; i < this.Count; i++)
                {
                    var c = this[i];
                    if (c == null) continue;
                    string name = c.name ?? "<null>";
                    sb.Append(name);
                    sb.Append(",");
                    sb.Append(c.id);
                    sb.Append(",");
                    sb.Append(c.value.ToString(System.Globalization.CultureInfo.InvariantCulture));
                    sb.AppendLine();
                }
                return sb.ToString();
            }
        }
        [Serializable]
        public class CommValue
        {
            public int id { get; set; }
            public string name { get; set; }
            public float value { get; set; }  // Keep as float
        }

        // 2 write SensorData.CommInfo to a string
        [Serializable]
        public class CommInfoCollection : List<CommInfo>
        {
            /// <summary>
            /// Builds a table of "id;name;precision;legend" lines with semicolon separators,
            /// fixed-width id, name and precision columns and a free-length legend. Since this
            /// method hides rather than overrides, a caller typed as object or List gets the base
            /// ToString instead.
            /// </summary>
            public new string ToString()  // Explicit 'new' to hide base List<T>.ToString()
            {
                if (this == null || this.Count == 0)
                    return string.Empty;

                // Determina a largura máxima do campo name (mínimo 1)
                int maxNameLength;
                try
                {
                    // Max throws when no entry has a non-empty name, so the catch falls back to a
                    // width of 1.
                    maxNameLength = this.Where(ci => ci != null && !string.IsNullOrEmpty(ci.name))
                                        .Max(ci => ci.name.Length);
                }
                catch
                {
                    maxNameLength = 1;
                }
                // The name column is 1 to 30 characters wide; longer names are cut below.
                maxNameLength = Math.Max(1, Math.Min(maxNameLength, 30));

                var sb = new StringBuilder();
                for (int i = 0; i < this.Count; i++)
                {
                    var c = this[i];
                    if (c == null) continue;
                    string idStr = c.id.ToString(System.Globalization.CultureInfo.InvariantCulture);
                    // Only the last three characters of the id are kept, padded on the left: 7
                    // gives "  7", -5 gives " -5", 1234 gives "234".
                    if (idStr.Length > 3) idStr = idStr.Substring(idStr.Length - 3);
                    sb.Append(idStr.PadLeft(3));
                    sb.Append(";");
                    string displayName = c.name ?? string.Empty;
                    if (displayName.Length > maxNameLength) displayName = displayName.Substring(0, maxNameLength);
                    sb.Append(displayName.PadRight(maxNameLength));
                    sb.Append(";");
                    // "0.###" rounds to at most three decimals, so 0.01 shows as "0.01" and 0.0001
                    // shows as "0". The column is right-aligned at 12 characters: 0.1 becomes nine
                    // spaces followed by "0.1".
                    string precisionStr = c.precision.ToString("0.###", System.Globalization.CultureInfo.InvariantCulture);
                    if (precisionStr.Length > 12) precisionStr = precisionStr.Substring(0, 12);
                    sb.Append(precisionStr.PadLeft(12));
                    sb.Append(";");
                    string legendStr = c.legend ?? string.Empty;
                    sb.Append(legendStr);
                    sb.AppendLine();
                }
                return sb.ToString();
            }

            public int GetIdByName(string name)
            {
                if (string.IsNullOrEmpty(name))
                    return -1;
                // The match ignores case and uses ordinal rules; when names repeat, the first
                // entry's id is returned. -1 is the not-found value that GetValueByName checks
                // for.
                var ci = this?.FirstOrDefault(x => string.Equals(x.name, name, StringComparison.OrdinalIgnoreCase));
                return ci?.id ?? -1;
            }
        }
        [Serializable]
        public class CommInfo
        {
            public override string ToString()
            {
                // Gives a short one-line form with name, id and enabled; the collection's table
                // formats entries itself and does not use this.
                return $"SensorData.CommInfo({this.name}, {this.id}, {this.enabled})";
            }
            
            public int id { get; set; }
            public string name { get; set; }
            
            public string legend { get; set; }
            
            public string unit { get; set; }
            
            public string axis { get; set; }
            
            public float precision { get; set; }  // Keep as float
            
            public bool enabled { get; set; }

            // Retorna a faixa padrão para o eixo correspondente
            public Range GetStandardRangeForAxis()
            {
                if (string.IsNullOrEmpty(axis))
                    return new Range(-1.0, 1.0); // default
                
                // The axis name ignores case, so "Y" gives 0 to 1000 and "Y2" gives 0 to 100.
                // Unlisted axes share the -1 to 1 default with an empty axis.
                switch (axis.ToLower())
                {
                    case "y":
                        return new Range(0.0, 1000.0);
                    case "y1":
                    case "y2":
                    case "y3":
                        return new Range(0.0, 100.0);
                    default:
                        return new Range(-1.0, 1.0);
                }
            }
            
            /// <summary>
            /// Stores the bounds as given; the constructor does not check that Min is at most Max.
            /// </summary>
            public struct Range
            {
                public double Min { get; set; }
                public double Max { get; set; }

                public Range(double min, double max)
                {
                    Min = min;
                    Max = max;
                }
            }


            // Converte precision para número de casas decimais (Excel e UI)
            public int GetDecimalPlacesFromPrecision()
            {
                // A precision between two steps takes the coarser one: 0.05 gives 2 and 0.5 gives
                // 1. Zero and negative precisions also reach the final branch and give 2.
                if (this.precision >= 1.0f)
                    return 0;      // 1.0 → 0 decimais
                else if (this.precision >= 0.1f)
                    return 1;       // 0.1 → 1 decimal
                else if (this.precision >= 0.01f)
                    return 2;      // 0.01 → 2 decimais
                else if (this.precision >= 0.001f)
                    return 3;     // 0.001 → 3 decimais
                else if (this.precision >= 0.0001f)
                    return 4;    // 0.0001 → 4 decimais
                else
                    return 2;      // < 0.0001 → 2 decimais
            }

        }


    }
} // end of plotterREClib namespace
