/*
 * A UserControl base class whose own back colour shows as a border around a docked table panel,
 * with panelBase in that table's first cell holding derived content. Command keys go first to the
 * overridable HandleCmdKey, and WndProc drops resize-drag messages.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;

namespace plotterREClib
{
    public class BaseForm : UserControl
    {
		private const int WM_SIZING = 0x0214;

		private IContainer components;
		private TableLayoutPanel tableLayoutPanelMain;
		protected Panel panelBase;
		
		protected override CreateParams CreateParams
		{
			get {
				CreateParams cp = base.CreateParams;
				return cp;
			}
		}


		/// <summary>
		/// If HandleCmdKey returns true, the key counts as handled and the base processing is
		/// skipped.
		/// </summary>
		protected override bool ProcessCmdKey(ref Message msg, Keys key)
		{
			if (HandleCmdKey( ref msg, key ))
				return  true;

			return base.ProcessCmdKey(ref msg, key);
		}
		/// <summary>
		/// Setting this changes the control's BackColor, which stays visible only in the Padding
		/// strip because the docked table covers the rest.
		/// </summary>
		public Color BorderColor
		{
			get { return BackColor; }
			set { BackColor = value; }
		}
		public Padding BorderSize
		{
			get { return Padding; }
			set { Padding = value; }
		}
		public BaseForm()
		{
			InitializeComponent();
			
		}

		/// <summary>
		/// Derived controls override this to claim keys; returning false lets normal processing
		/// continue.
		/// </summary>
		public virtual bool HandleCmdKey(ref Message msg, Keys key)
		{
			return false;
		}

        [StructLayout(LayoutKind.Sequential)]
        public struct RECT
        {
            public int Left;
            public int Top;
            public int Right;
            public int Bottom;

            /// <summary>
            /// Turns a corner and size into edge coordinates: p=(10,20) and s=(30,40) give Left 10,
            /// Top 20, Right 40, Bottom 60.
            /// </summary>
            public  void Init( Point p, Size s)
            {
                Left = p.X;
                Top = p.Y;
                Right = p.X + s.Width;
                Bottom = p.Y + s.Height;
            }
            public void Init(BaseForm f)
            {
                Point p = f.Location;
                Size s = f.Size;
                // Location is in the parent's coordinates, so the parent maps it to the screen.
                p = f.Parent?.PointToScreen(p) ?? p;
                Left = p.X;
                Top = p.Y;
                Right = p.X + s.Width;
                Bottom = p.Y + s.Height;
            }
        }
        /// <summary>
        /// WM_SIZING is consumed here and never passed to the base handler, so a drag on the edge
        /// does not resize the control.
        /// </summary>
        protected override void WndProc(ref System.Windows.Forms.Message m)
		{
            bool toDo = true;
            if (m.Msg == WM_SIZING)
            {
                toDo = false;
            }

            if (toDo)
                try
                {
                    base.WndProc(ref m);
                }
                catch (Exception)
                {

                }
        }

        protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Layout is suspended while the table and panel are configured, then resumed once all
		/// properties are set.
		/// </summary>
		private void InitializeComponent()
		{
			tableLayoutPanelMain = new TableLayoutPanel();
			panelBase = new Panel();
			tableLayoutPanelMain.SuspendLayout();
			SuspendLayout();
			// 
			// tableLayoutPanelMain
			// 
			tableLayoutPanelMain.BackColor = Color.Red;
			tableLayoutPanelMain.ColumnCount = 1;
			tableLayoutPanelMain.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, ConstantTable.GetFloat(0)));
			tableLayoutPanelMain.Controls.Add(panelBase, 0, 0);
			tableLayoutPanelMain.Dock = DockStyle.Fill;
			tableLayoutPanelMain.Location = new Point(2, 2);
			tableLayoutPanelMain.Name = EncodedStringStore.LookupString(33063);
			tableLayoutPanelMain.RowCount = 1;
			tableLayoutPanelMain.RowStyles.Add(new RowStyle());
			tableLayoutPanelMain.RowStyles.Add(new RowStyle(SizeType.Absolute, ConstantTable.GetFloat(1)));
			tableLayoutPanelMain.Size = new Size(ConstantTable.GetInt(5), ConstantTable.GetInt(6));
			tableLayoutPanelMain.TabIndex = 0;
			// 
			// panelBase
			// 
			panelBase.AutoSize = true;
			panelBase.AutoSizeMode = AutoSizeMode.GrowAndShrink;
			panelBase.BackColor = Color.White;
			panelBase.Dock = DockStyle.Fill;
			panelBase.Location = new Point(0, 0);
			panelBase.Margin = new Padding(0);
			panelBase.Name = EncodedStringStore.LookupString(33036);
			panelBase.Size = new Size(ConstantTable.GetInt(5), ConstantTable.GetInt(6));
			panelBase.TabIndex = 0;
			// 
			// BaseForm
			// 
			AllowDrop = true;
			AutoScaleDimensions = new SizeF(ConstantTable.GetFloat(2), ConstantTable.GetFloat(3));
			AutoScaleMode = AutoScaleMode.Font;
			BackColor = Color.Chartreuse;
			BackgroundImageLayout = ImageLayout.None;
			Controls.Add(tableLayoutPanelMain);
			DoubleBuffered = true;
			Name = EncodedStringStore.LookupString(33030);
			Padding = new Padding(2, 2, 2, 2);
			Size = new Size(ConstantTable.GetInt(7), ConstantTable.GetInt(8));
			tableLayoutPanelMain.ResumeLayout(false);
			tableLayoutPanelMain.PerformLayout();
			ResumeLayout(false);
		}
	}
}
