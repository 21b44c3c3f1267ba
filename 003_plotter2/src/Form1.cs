/*
 * Plots sensor values that arrive as JSON objects over a TCP connection on the loopback address,
 * port 8888. Once the form has loaded, a background thread listens and serves one client at a
 * time. It splits the incoming text into whole JSON objects with MessageLength, turns each into a
 * SensorData and hands its values to the GraphicForm on the UI thread through Invoke. The graph is
 * set up once in the constructor with one CommInfo per signal id, and each message is converted
 * into values carrying the same ids. A UI timer refreshes the graph; closing the form stops any
 * recording, then the listener and the thread, and the _closing flag tells the thread that its
 * failure is expected.
 */
using System;
using System.Net.Sockets;
using System.Net;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using plotterREClib;
using System.Text.Json;
using static plotter2.Form1;

namespace plotter2
{
  public partial class Form1 : Form
  {
    /// <summary>
    /// Created on the server thread in RunServer and stopped from the UI thread in
    /// Form1_FormClosing; null until RunServer has run.
    /// </summary>
    private TcpListener _server;
    private Thread _serverThread;
    /// <summary>
    /// Text of the message being handled, written only by the server thread.
    /// </summary>
    private string _receivedData;
    /// <summary>
    /// Written by the UI thread while closing and read by the server thread in its catch block, so
    /// volatile keeps that read current.
    /// </summary>
    private volatile bool _closing;
    private GraphicForm _graphicForm = null;
    public Form1()
    {

      InitializeComponent();
      // Imposta il titolo della finestra con la versione
      var version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version;
      this.Text = $"plotter2 {version}";

      _graphicForm = new GraphicForm();
      _graphicForm.Dock = DockStyle.Fill;
      this.Controls.Add(_graphicForm);
      // Docked to fill the form, the graph takes the whole window; label1 is hidden, though the
      // server thread still sets its text for every message.
      label1.Visible = false;

      _initializeGraph();
    }

    void _initializeGraph()
    {
      // Each id here pairs with the id given to a value in ToCommValueCollection, so a signal
      // added here needs a matching value there. Several entries share an axis string, for example
      // four use i_time and two use p_gas.
      var commInfoCollection = new plotterREClib.SensorData.CommInfoCollection(){
                new plotterREClib.SensorData.CommInfo() {id = 1001, name = "Giri", legend = "RPM", unit = "rpm", axis = "rpm", precision = 1, enabled = true },
                new plotterREClib.SensorData.CommInfo() {id = 1002, name = "Inj", legend = "GInjTime", unit = "ms", axis = "i_time", precision = 0.01f, enabled = true },
                new plotterREClib.SensorData.CommInfo() {id = 1003, name = "InjBenz", legend = "PInjTime", unit = "ms", axis = "i_time", precision = 0.01f, enabled = true },
                new plotterREClib.SensorData.CommInfo() {id = 1004, name = "Inj2", legend = "GInjTime2", unit = "ms", axis = "i_time", precision = 0.01f, enabled = false },
                new plotterREClib.SensorData.CommInfo() {id = 1005, name = "Inj2Benz", legend = "PInjTime2", unit = "ms", axis = "i_time", precision = 0.01f, enabled = false },
                new plotterREClib.SensorData.CommInfo() {id = 1006, name = "Pressione", legend = "RailPress", unit = "bar", axis = "p_gas", precision = 0.01f, enabled = true },
                new plotterREClib.SensorData.CommInfo() {id = 1007, name = "PressioneColl", legend = "CollPress", unit = "bar", axis = "p_gas", precision = 0.01f, enabled = true },
                new plotterREClib.SensorData.CommInfo() {id = 1008, name = "TempGas", legend = "GasTemp", unit = "°C", axis = "temp", precision = 0.1f, enabled = true },
                new plotterREClib.SensorData.CommInfo() {id = 1009, name = "TempRid", legend = "ReducerTemp", unit = "°C", axis = "temp", precision = 0.1f, enabled = true },
                new plotterREClib.SensorData.CommInfo() {id = 1010, name = "CorrSlow", legend = "CorrSlow", unit = ""   , axis = "f_trim", precision = 0.1f, enabled = true },
                new plotterREClib.SensorData.CommInfo() {id = 1011, name = "CorrFast", legend = "CorrFast", unit = ""   , axis = "f_trim", precision = 0.1f, enabled = true },
                new plotterREClib.SensorData.CommInfo() {id = 1012, name = "CorrSlow2", legend = "CorrSlow2", unit = "" , axis = "f_trim", precision = 0.1f, enabled = false },
                new plotterREClib.SensorData.CommInfo() {id = 1013, name = "CorrFast2", legend = "CorrFast2", unit = "" , axis = "f_trim", precision = 0.1f, enabled = false },
                new plotterREClib.SensorData.CommInfo() {id = 1014, name = "Lambda", legend = "Lambda", unit = ""       , axis = "lambda", precision = 0.01f, enabled = true },
                new plotterREClib.SensorData.CommInfo() {id = 1015, name = "Lambda2", legend = "Lambda2", unit = ""     , axis = "lambda", precision = 0.01f, enabled = false },
                new plotterREClib.SensorData.CommInfo() {id = 1016, name = "OxSens", legend = "OxSens", unit = ""       , axis = "lambda", precision = 0.01f, enabled = false },
                new plotterREClib.SensorData.CommInfo() {id = 1017, name = "OxSens2", legend = "OxSens2", unit = ""     , axis = "lambda", precision = 0.01f, enabled = false },
                new plotterREClib.SensorData.CommInfo() {id = 1018, name = "Livello", legend = "Level", unit = "%"      , axis = "p_pump", precision = 1.0f, enabled = true },
                new plotterREClib.SensorData.CommInfo() {id = 1019, name = "BatteryVoltage", legend = "BatteryVoltage", unit = "V"      , axis = "v_batt", precision = 0.1f, enabled = true },
                new plotterREClib.SensorData.CommInfo() {id = 1020, name = "IsGasMode", legend = "Gas Mode", unit = ""    , axis = "s_bool", precision = 1f, enabled = true },
            };

      _graphicForm.CreateGraph(commInfoCollection);

    }

    private void Form1_Load(object sender, EventArgs e)
    {
      // The listener starts in Load, after the window handle exists, so Invoke calls from the
      // server thread have a window to run on.
      StartServer();
    }

    private void StartServer()
    {
      _serverThread = new Thread(RunServer);
      // A background thread does not keep the process alive once the form has closed.
      _serverThread.IsBackground = true;
      _serverThread.Start();
    }

    private void RunServer()
    {
      try
      {
        // Only local clients can connect, and the port is fixed.
        _server = new TcpListener(IPAddress.Parse("127.0.0.1"), 8888);
        _server.Start();

        while (true)
        {
          // Blocks until a client connects; clients are served one after another, so a second one
          // is not read until the first disconnects.
          TcpClient client = _server.AcceptTcpClient();
          NetworkStream stream = client.GetStream();

          // A message longer than 1024 bytes arrives over several reads and is joined in pending.
          byte[] buffer = new byte[1024];
          int bytesRead;
          // TCP may split one message over several reads or join several in one read, so what is
          // read is gathered here until it holds a whole JSON object.
          string pending = "";

          try
          {
            // Read returns 0 once the client closes its side, which ends this connection.
            while ((bytesRead = stream.Read(buffer, 0, buffer.Length)) != 0)
            {
              // ASCII decodes byte by byte, so a read boundary never splits a character; bytes
              // above 127 become '?'.
              pending += Encoding.ASCII.GetString(buffer, 0, bytesRead);
              // Takes complete messages off the front of pending until MessageLength returns 0;
              // the rest waits for the next read. The continue below still runs the Substring
              // step, so a skipped message is removed too.
              for (int length; (length = MessageLength(pending)) > 0; pending = pending.Substring(length))
              {
                _receivedData = pending.Substring(0, length);
                // Whitespace between objects comes out as a message of its own, such as a newline
                // before the next '{', and is dropped here.
                if (_receivedData.Trim().Length == 0) continue;
                try
                {
                  // Each message is parsed as one whole JSON document.
                  var sensorData = SensorData.FromJson(_receivedData);

                  // Invoke runs the update on the UI thread and waits for it, so this thread
                  // parses nothing more until the graph has taken these values.
                  this.Invoke(new MethodInvoker(() =>
                  {
                    label1.Text = sensorData.ToString();
                    var commValues = sensorData.ToCommValueCollection();
                    _graphicForm.UpdateSignals(commValues);
                  }));
                }
                catch (Exception ex)
                {
                  // A bad message, such as stray text before an object or JSON that cannot be
                  // mapped to SensorData, is logged and skipped, and reading goes on.
                  Console.WriteLine("Errore durante il parsing del messaggio: " + ex.Message);
                }
              }
            }
          }
          catch (System.IO.IOException ex)
          {
            // A connection reset by the client ends only this connection; the next client is accepted.
            Console.WriteLine("Errore: " + ex.Message);
          }

          // Both are closed before the loop goes back to accept the next client.
          stream.Close();
          client.Close();
        }
      }
      catch (Exception e)
      {
        // Any failure outside message parsing, such as the listener failing to start, ends this
        // thread and stops all further reception. Closing the form stops the listener on purpose.
        if (!_closing) MessageBox.Show($"Errore: {e.Message}");
      }
    }

    // The length of the first message in data: a whole JSON object, or the text before the next
    // object, which is then reported as a bad message. 0 while the object is not yet complete.
    static int MessageLength(string data)
    {
      // depth counts open braces, and quotes start a string only inside an object, so braces in
      // string values are ignored. For "\n{"a":"}"}{" the first call returns 1 (the newline); the
      // next, on {"a":"}"}{, returns 9, since the '}' inside the string does not count; the
      // remaining "{" gives 0.
      int depth = 0;
      bool inString = false;
      for (int i = 0; i < data.Length; i++)
      {
        char c = data[i];
        // A backslash skips the escaped character, so \" does not end the string. A backslash at
        // the very end leaves the loop and returns 0.
        if (inString) { if (c == '\\') i++; else if (c == '"') inString = false; }
        else if (c == '"' && depth > 0) inString = true;
        else if (c == '{' && depth++ == 0 && i > 0) return i;
        else if (c == '}' && depth > 0 && --depth == 0) return i + 1;
      }
      // Also returned for empty text or text with no '{', which stays in pending until an object
      // starts; a '}' at depth 0 is ignored.
      return 0;
    }

    private void Form1_FormClosing(object sender, FormClosingEventArgs e)
    {
      // Treats a missing graph as not recording.
      if (_graphicForm?.IsRecording ?? false)
      {
        _graphicForm.StopRecording();
      }
      // Set before the listener is stopped: Stop makes a blocked AcceptTcpClient throw, and the
      // flag keeps RunServer from showing that as an error.
      _closing = true;
      _server?.Stop();
      // Stopping the listener does not end a read from an already connected client, so the thread
      // is aborted as well.
      _serverThread?.Abort();
    }

    private void timer1_Tick(object sender, EventArgs e)
    {
      // Runs on the UI thread every 50 ms, as set in the designer, apart from when messages
      // arrive.
      _graphicForm.RefreshData();
    }

    #region sensorData
    /// <summary>
    /// Deserialized with default JsonSerializer options, so JSON names must match these property
    /// names exactly and numbers must not be quoted; a property missing from the message stays 0.
    /// </summary>
    public class SensorData
    {
      // ---------------------------------------------------------
      // 1) Le tue proprietà
      // ---------------------------------------------------------
      public float Time { get; set; }
      public float Giri { get; set; }
      public float Lambda { get; set; }
      public float Inj { get; set; }
      public float InjBenz { get; set; }
      public float Pressione { get; set; }
      public float PressioneColl { get; set; }
      public float TempRid { get; set; }
      public float TempGas { get; set; }
      public float Livello { get; set; }
      public float CorrSlow { get; set; }
      public float CorrFast { get; set; }
      public float OxSens { get; set; }
      public float Lambda2 { get; set; }
      public float Inj2 { get; set; }
      public float Inj2Benz { get; set; }
      public float CorrSlow2 { get; set; }
      public float CorrFast2 { get; set; }
      public float OxSens2 { get; set; }
      public float BatteryVoltage { get; set; }
      /// <summary>
      /// Bit field read through FlagStatus1Bits; only BIT_FUNZ_GAS feeds the graph, through signal
      /// 1020.
      /// </summary>
      public int FlagStatus1 { get; set; }

      // ---------------------------------------------------------
      // 2) Enum per i bit di FlagStatus1
      // ---------------------------------------------------------
      public enum FlagStatus1Bits : uint
      {
        /// <summary>
        /// Bits 0 and 3 each have two names, so a set bit matches both names of its pair.
        /// </summary>
        BIT_EXTRA_INJ = (1u << 0),
        BIT_FUNZION_BENZINA_LR = (1u << 0),
        BIT_OPEN_LOOP = (1u << 1),
        BIT_CUTOFF = (1u << 2),
        BIT_ATTESA_GAS = (1u << 3),
        BIT_CONTRIB_BENZINA_LR = (1u << 3),
        BIT_FUNZ_GAS = (1u << 4),
        BIT_LAMBDA_ATTIVA = (1u << 5),
        BIT_LAMBDA2_ATTIVA = (1u << 6),
        BIT_SOTTO_CHIAVE = (1u << 7),
      }


      public override string ToString()
      {
        // Text shown in label1 for each message, one value per line.
        return
            $"Time: {Time}\n" +
            $"Giri: {Giri}\n" +
            $"Lambda: {Lambda}\n" +
            $"Inj: {Inj}\n" +
            $"InjBenz: {InjBenz}\n" +
            $"Pressione: {Pressione}\n" +
            $"PressioneColl: {PressioneColl}\n" +
            $"TempRid: {TempRid}\n" +
            $"TempGas: {TempGas}\n" +
            $"Livello: {Livello}\n" +
            $"CorrSlow: {CorrSlow}\n" +
            $"CorrFast: {CorrFast}\n" +
            $"OxSens: {OxSens}\n" +
            $"Lambda2: {Lambda2}\n" +
            $"Inj2: {Inj2}\n" +
            $"Inj2Benz: {Inj2Benz}\n" +
            $"CorrSlow2: {CorrSlow2}\n" +
            $"CorrFast2: {CorrFast2}\n" +
            $"OxSens2: {OxSens2}\n" +
            $"BatteryVoltage: {BatteryVoltage}\n" +
            $"FlagStatus1: {FlagStatus1}\n";
      }


      public static SensorData FromJson(string json)
      {
        // A type mismatch or malformed text throws JsonException, which the per-message catch in
        // RunServer logs.
        return JsonSerializer.Deserialize<SensorData>(json);
      }

      public plotterREClib.SensorData.CommValueCollection ToCommValueCollection()
      {
        // Ids 1001 to 1019 match the CommInfo entries in _initializeGraph; Time and FlagStatus1
        // are not sent as signals.
        var commValueCollection = new plotterREClib.SensorData.CommValueCollection(){
                new plotterREClib.SensorData.CommValue() {id = 1001, name = "Giri",   value = Giri },
                new plotterREClib.SensorData.CommValue() {id = 1002, name = "Inj",   value = Inj },
                new plotterREClib.SensorData.CommValue() {id = 1003, name = "InjBenz",  value = InjBenz },
                new plotterREClib.SensorData.CommValue() {id = 1004, name = "Inj2",   value = Inj2 },
                new plotterREClib.SensorData.CommValue() {id = 1005, name = "Inj2Benz",  value = Inj2Benz },
                new plotterREClib.SensorData.CommValue() {id = 1006, name = "Pressione",   value = Pressione },
                new plotterREClib.SensorData.CommValue() {id = 1007, name = "PressioneColl",  value = PressioneColl },
                new plotterREClib.SensorData.CommValue() {id = 1008, name = "TempGas",   value = TempGas },
                new plotterREClib.SensorData.CommValue() {id = 1009, name = "TempRid",  value = TempRid },
                new plotterREClib.SensorData.CommValue() {id = 1010, name = "CorrSlow",   value = CorrSlow },
                new plotterREClib.SensorData.CommValue() {id = 1011, name = "CorrFast",   value = CorrFast },
                new plotterREClib.SensorData.CommValue() {id = 1012, name = "CorrSlow2",  value = CorrSlow2 },
                new plotterREClib.SensorData.CommValue() {id = 1013, name = "CorrFast2",  value = CorrFast2 },
                new plotterREClib.SensorData.CommValue() {id = 1014, name = "Lambda",   value = Lambda },
                new plotterREClib.SensorData.CommValue() {id = 1015, name = "Lambda2",   value = Lambda2 },
                new plotterREClib.SensorData.CommValue() {id = 1016, name = "OxSens",   value = OxSens },
                new plotterREClib.SensorData.CommValue() {id = 1017, name = "OxSens2",   value = OxSens2 },
                new plotterREClib.SensorData.CommValue() {id = 1018, name = "Livello", value = Livello },
                new plotterREClib.SensorData.CommValue() {id = 1019, name = "BatteryVoltage",  value = BatteryVoltage },
            };

        // For FlagStatus1 = 19 (16 + 2 + 1), bit 4 (value 16) is set, so IsGasMode gets 1; for 15
        // it gets 0.
        int flag_bit_IS_GAS = ((FlagStatus1 & (int)SensorData.FlagStatus1Bits.BIT_FUNZ_GAS) != 0) ? 1 : 0;
        // Added after the list so signal 1020 is derived from the flag bits and not from a
        // property.
        commValueCollection.Add(new plotterREClib.SensorData.CommValue() { id = 1020, name = "IsGasMode", value = flag_bit_IS_GAS });

        return commValueCollection;
      }


    }
    #endregion
  }
}
