// Stand-in for the commercial Infragistics WinForms controls, which can't be had here.
// Infragistics.Win.Misc: the button and the group boxes, on the WinForms Button and GroupBox.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    /// <summary>
    /// Builds the button and group boxes on the WinForms Button and GroupBox, copying an assigned
    /// Appearance onto the base control's own properties. The expandable box can be vetoed through
    /// ExpandedStateChanging, and it hides its children and shrinks its height when folded.
    /// </summary>
    public enum GroupBoxViewStyle { Default, Standard, XP, Office2003, Office2007, VisualStudio2005 }
    public enum GroupBoxBorderStyle { Default, None, Rectangular3D, RectangularSolid, RectangularEtched, RectangularInset, RectangularDouble, Rounded, HeaderSolid }
    public enum GroupBoxExpansionIndicator { Default, None, Near, Far }

    public class UltraButton : Button
    {
        private Appearance appearance = new Appearance();

        // Shows the appearance's image and colours on the button.
        public Appearance Appearance
        {
            get { return appearance; }
            set
            {
                // Values are copied only when a whole Appearance is assigned, so a later change to
                // the current one leaves the button as it was. In Infragistics such changes show
                // at once.
                appearance = value ?? new Appearance();
                var image = appearance.Image as Image;
                if (image != null)
                {
                    Image = image;
                    ImageAlign = appearance.ImageHAlign == HAlign.Right ? ContentAlignment.MiddleRight
                        : appearance.ImageHAlign == HAlign.Center ? ContentAlignment.MiddleCenter : ContentAlignment.MiddleLeft;
                    TextImageRelation = TextImageRelation.ImageBeforeText;
                }
                if (!appearance.BackColor.IsEmpty) BackColor = appearance.BackColor;
                if (!appearance.ForeColor.IsEmpty) ForeColor = appearance.ForeColor;
            }
        }
        public UIElementButtonStyle ButtonStyle { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
        public bool UseAppStyling { get; set; }
        public bool ShowOutline { get; set; }
        public Size ImageSize { get; set; }
        public Color ImageTransparentColor { get; set; }
    }

    public class UltraGroupBox : GroupBox, ISupportInitialize
    {
        private Appearance appearance = new Appearance();

        public Appearance Appearance
        {
            get { return appearance; }
            set
            {
                appearance = value ?? new Appearance();
                if (!appearance.BackColor.IsEmpty) BackColor = appearance.BackColor;
            }
        }
        public Appearance HeaderAppearance { get; set; }
        public GroupBoxViewStyle ViewStyle { get; set; }
        public GroupBoxBorderStyle BorderStyle { get; set; }
        public bool UseAppStyling { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>A group box that folds to its caption when the caption is clicked.</summary>
    public class UltraExpandableGroupBox : UltraGroupBox
    {
        private bool expanded = true;
        private Size expandedSize;

        public event CancelEventHandler ExpandedStateChanging;
        public event EventHandler ExpandedStateChanged;

        public GroupBoxExpansionIndicator ExpansionIndicator { get; set; }

        public Size ExpandedSize
        {
            get { return expanded ? Size : expandedSize; }
            set { expandedSize = value; if (expanded) Size = value; }
        }

        public bool Expanded
        {
            get { return expanded; }
            set
            {
                if (value == expanded) return;
                var e = new CancelEventArgs();
                if (ExpandedStateChanging != null) ExpandedStateChanging(this, e);
                if (e.Cancel) return;
                if (!value) expandedSize = Size;
                expanded = value;
                foreach (Control c in Controls) c.Visible = value;
                Height = value ? expandedSize.Height : FontHeight + 8;
                if (ExpandedStateChanged != null) ExpandedStateChanged(this, EventArgs.Empty);
            }
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (e.Y <= FontHeight + 4) Expanded = !Expanded;
        }
    }

    public class UltraExpandableGroupBoxPanel : Panel
    {
    }
}
