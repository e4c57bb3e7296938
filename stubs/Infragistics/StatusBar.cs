// Stand-in for the commercial Infragistics WinForms controls, written from the project's calls:
// Infragistics.Win.UltraWinStatusBar (status bar with keyed panels) on a StatusStrip.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.Misc;

namespace Infragistics.Win.UltraWinStatusBar
{
    public enum PanelSizingMode { Default, Fixed, Automatic, Spring }
    public enum PanelStyle { Text, AutoStatusText, Button, Date, ProgressBar, Time }
    public enum ViewStyle { Default, Standard, Office2007, WindowsVista }

    public class ProgressBarInfo
    {
        private readonly UltraStatusPanel panel;
        private int maximum = 100;
        private int value;
        private string label;

        internal ProgressBarInfo(UltraStatusPanel panel)
        {
            this.panel = panel;
        }

        public int Maximum { get { return maximum; } set { maximum = value; panel.Refresh(); } }
        public int Value { get { return value; } set { this.value = value; panel.Refresh(); } }
        public string Label { get { return label; } set { label = value; panel.Refresh(); } }
        /// <summary>
        /// The style is only held in this stub, and the painted bar is always one plain filled
        /// rectangle, while Infragistics draws the bar in the chosen style.
        /// </summary>
        public UltraWinProgressBar.ProgressBarStyle Style { get; set; }
    }

    // A panel of the status bar, shown as one StatusStrip item.
    public class UltraStatusPanel
    {
        private string text;
        private bool visible = true;
        private string toolTipText;
        private int width;
        private PanelStyle style;
        private PanelSizingMode sizingMode;
        private Appearance appearance;
        private PanelItem item;

        public UltraStatusPanel()
        {
            ProgressBarInfo = new ProgressBarInfo(this);
        }

        public string Key { get; set; }
        public string Text { get { return text; } set { text = value; Refresh(); } }
        public bool Visible { get { return visible; } set { visible = value; Refresh(); } }
        public string ToolTipText { get { return toolTipText; } set { toolTipText = value; Refresh(); } }
        public int Width { get { return width; } set { width = value; Refresh(); } }
        public PanelStyle Style { get { return style; } set { style = value; Refresh(); } }
        public PanelSizingMode SizingMode { get { return sizingMode; } set { sizingMode = value; Refresh(); } }
        public Appearance Appearance { get { return appearance ?? (appearance = new Appearance()); } set { appearance = value; Refresh(); } }
        public ProgressBarInfo ProgressBarInfo { get; }

        internal ToolStripItem Item
        {
            get
            {
                if (item == null) item = new PanelItem(this);
                Refresh();
                return item;
            }
        }

        internal void Refresh()
        {
            if (item == null) return;
            if (style == PanelStyle.Date) item.Text = DateTime.Now.ToShortDateString();
            else if (style == PanelStyle.Time) item.Text = DateTime.Now.ToShortTimeString();
            else if (style == PanelStyle.ProgressBar) item.Text = ProgressBarInfo.Label;
            else item.Text = text;
            item.Visible = visible;
            item.ToolTipText = toolTipText;
            item.Spring = sizingMode == PanelSizingMode.Spring;
            item.AutoSize = item.Spring || sizingMode == PanelSizingMode.Automatic || width <= 0;
            if (!item.AutoSize) item.Width = width;
            item.TextAlign = ContentAlignment.MiddleLeft;
            // An Appearance.Image that is a key or index rather than an Image shows no image in
            // this stub, while Infragistics looks it up in the control's image list.
            item.Image = appearance == null ? null : appearance.Image as Image;
            item.Invalidate();
        }

        // A status label that draws a progress bar under its text for ProgressBar panels.
        private sealed class PanelItem : ToolStripStatusLabel
        {
            private readonly UltraStatusPanel panel;

            internal PanelItem(UltraStatusPanel panel)
            {
                this.panel = panel;
            }

            protected override void OnPaint(PaintEventArgs e)
            {
                if (panel.style == PanelStyle.ProgressBar)
                {
                    ProgressBarInfo info = panel.ProgressBarInfo;
                    Rectangle r = new Rectangle(1, 3, Width - 3, Height - 7);
                    e.Graphics.DrawRectangle(SystemPens.ControlDark, r);
                    if (info.Maximum > 0)
                    {
                        int w = (int)((long)(r.Width - 1) * Math.Max(0, Math.Min(info.Value, info.Maximum)) / info.Maximum);
                        e.Graphics.FillRectangle(SystemBrushes.Highlight, r.X + 1, r.Y + 1, w, r.Height - 1);
                    }
                }
                base.OnPaint(e);
            }

            protected override void OnClick(EventArgs e)
            {
                base.OnClick(e);
                UltraStatusBar bar = Owner as UltraStatusBar;
                if (bar != null && panel.style == PanelStyle.Button) bar.OnButtonClick(panel);
            }
        }
    }

    public class PanelEventArgs : EventArgs
    {
        public PanelEventArgs(UltraStatusPanel panel) { Panel = panel; }
        public UltraStatusPanel Panel { get; }
    }

    // Status bar whose Panels are found by key or index; with no panels it shows its Text.
    public class UltraStatusBar : StatusStrip, ISupportInitialize
    {
        private readonly KeyedItems<UltraStatusPanel> panels = new KeyedItems<UltraStatusPanel>(p => p.Key);
        private readonly ToolStripStatusLabel textLabel = new ToolStripStatusLabel { Spring = true, TextAlign = ContentAlignment.MiddleLeft };
        private readonly AppearanceSlot appearance;
        private Timer clock;

        public UltraStatusBar()
        {
            appearance = new AppearanceSlot(a => Invalidate());
            ShowItemToolTips = true;
            SizingGrip = false;
            panels.Changed += (s, e) => Rebuild();
            Rebuild();
        }

        // Raised when a panel of style Button is clicked.
        public event EventHandler<PanelEventArgs> ButtonClick;

        public KeyedItems<UltraStatusPanel> Panels { get { return panels; } }
        public Appearance Appearance { get { return appearance.Get(); } set { appearance.Set(value); } }
        /// <summary>
        /// ViewStyle is only held in this stub and does not change how the bar is drawn, unlike
        /// Infragistics, where it selects the drawing style.
        /// </summary>
        public ViewStyle ViewStyle { get; set; }

        public override string Text
        {
            get { return base.Text; }
            set
            {
                base.Text = value;
                textLabel.Text = value;
            }
        }

        // Hover texts for other controls; the AutoStatusText panel that would show them stays hidden here.
        public void SetStatusBarText(Control control, string text) { }

        private void Rebuild()
        {
            Items.Clear();
            if (panels.Count == 0) Items.Add(textLabel);
            bool needsClock = false;
            foreach (UltraStatusPanel panel in panels)
            {
                Items.Add(panel.Item);
                needsClock |= panel.Style == PanelStyle.Date || panel.Style == PanelStyle.Time;
            }
            if (needsClock && clock == null)
            {
                clock = new Timer { Interval = 1000 };
                clock.Tick += (s, e) => { foreach (UltraStatusPanel p in panels) if (p.Style == PanelStyle.Date || p.Style == PanelStyle.Time) p.Refresh(); };
                clock.Start();
            }
        }

        protected override void OnPaintBackground(PaintEventArgs e)
        {
            Color back = appearance.Get().BackColor;
            if (back.IsEmpty || back.A == 0)
            {
                base.OnPaintBackground(e);
                return;
            }
            using (SolidBrush brush = new SolidBrush(back)) e.Graphics.FillRectangle(brush, ClientRectangle);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && clock != null) clock.Dispose();
            base.Dispose(disposing);
        }

        internal void OnButtonClick(UltraStatusPanel panel)
        {
            if (ButtonClick != null) ButtonClick(this, new PanelEventArgs(panel));
        }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { Rebuild(); }
    }
}
