// Stand-in for the commercial Infragistics WinForms controls, which can't be had here.
// Infragistics.Win.UltraWinStatusBar: a status bar whose panels are labels of a WinForms StatusStrip.
using System.Collections;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinStatusBar
{
    /// <summary>
    /// Maps each panel to a ToolStripStatusLabel that is added to the strip when the panel is
    /// added. Text, width, sizing mode and alignment are passed straight to that label.
    /// </summary>
    public enum ViewStyle { Default, Standard, Office2003, Office2007, VisualStudio2005 }
    public enum PanelSizingMode { Fixed, Automatic, Adjustable, Spring }
    public enum Direction { Left, Right }

    public class MarqueeInfo
    {
        public Direction MarqueeDirection { get; set; }
    }

    public class UltraStatusPanel
    {
        internal readonly ToolStripStatusLabel Label = new ToolStripStatusLabel { TextAlign = System.Drawing.ContentAlignment.MiddleLeft };
        private PanelSizingMode sizingMode;
        private Appearance appearance = new Appearance();

        public UltraStatusPanel() { MarqueeInfo = new MarqueeInfo(); }
        public string Text { get { return Label.Text; } set { Label.Text = value; } }
        public int Width { get { return Label.Width; } set { Label.AutoSize = false; Label.Width = value; } }
        public PanelSizingMode SizingMode
        {
            get { return sizingMode; }
            set { sizingMode = value; Label.Spring = value == PanelSizingMode.Spring; Label.AutoSize = value != PanelSizingMode.Fixed; }
        }
        public int MinWidth { get; set; }
        public MarqueeInfo MarqueeInfo { get; private set; }
        public Appearance Appearance
        {
            get { return appearance; }
            set
            {
                // Only the text alignment reaches the label. In Infragistics the panel's
                // appearance also sets its colours and font.
                appearance = value ?? new Appearance();
                Label.TextAlign = appearance.TextHAlign == HAlign.Right ? System.Drawing.ContentAlignment.MiddleRight
                    : appearance.TextHAlign == HAlign.Center ? System.Drawing.ContentAlignment.MiddleCenter : System.Drawing.ContentAlignment.MiddleLeft;
            }
        }
    }

    public class UltraStatusPanelsCollection
    {
        private readonly ArrayList panels = new ArrayList();
        private readonly UltraStatusBar bar;

        internal UltraStatusPanelsCollection(UltraStatusBar bar) { this.bar = bar; }
        public UltraStatusPanel this[int index] { get { return (UltraStatusPanel)panels[index]; } }
        public void AddRange(UltraStatusPanel[] items)
        {
            foreach (var p in items)
            {
                panels.Add(p);
                bar.Items.Add(p.Label);
            }
        }
    }

    public class UltraStatusBar : StatusStrip, System.ComponentModel.ISupportInitialize
    {
        private Appearance appearance = new Appearance();

        public UltraStatusBar() { Panels = new UltraStatusPanelsCollection(this); SizingGrip = false; }
        public UltraStatusPanelsCollection Panels { get; private set; }
        public Appearance Appearance
        {
            get { return appearance; }
            set { appearance = value ?? new Appearance(); if (!appearance.BackColor.IsEmpty) BackColor = appearance.BackColor; }
        }
        public ViewStyle ViewStyle { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
        public bool UseAppStyling { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }
}
