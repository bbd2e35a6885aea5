// Stand-in for the commercial Infragistics WinForms controls, which can't be had here.
// Infragistics.Win.UltraWinTabControl: a panel that holds a WinForms TabControl; each tab shows
// the page control that the designer gives it.
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTabControl
{
    public enum UltraTabControlStyle
    {
        Default, Flat, PropertyPage, Wizard, Excel, VisualStudio, StateButtons, Office2003, VisualStudio2005, Office2007Ribbon, Office2007
    }

    public class UltraTabPageControl : Panel
    {
    }

    public class UltraTabSharedControlsPage : UltraTabPageControl
    {
    }

    public class UltraTab
    {
        internal readonly TabPage Page = new TabPage();
        private UltraTabPageControl tabPage;

        public string Text { get { return Page.Text; } set { Page.Text = value; } }
        public UltraTabPageControl TabPage
        {
            get { return tabPage; }
            set
            {
                tabPage = value;
                value.Dock = DockStyle.Fill;
                Page.Controls.Add(value);
            }
        }
        public Appearance Appearance { get; set; }
        public Appearance ActiveAppearance { get; set; }
        public Appearance ClientAreaAppearance { get; set; }
        public Appearance HotTrackAppearance { get; set; }
        public Appearance SelectedAppearance { get; set; }
    }

    public class UltraTabsCollection
    {
        private readonly ArrayList tabs = new ArrayList();
        private readonly TabControl strip;

        internal UltraTabsCollection(TabControl strip) { this.strip = strip; }
        public void AddRange(UltraTab[] items)
        {
            foreach (var t in items)
            {
                tabs.Add(t);
                strip.TabPages.Add(t.Page);
            }
        }
    }

    public class UltraTabControl : Panel, ISupportInitialize
    {
        private readonly TabControl strip = new TabControl { Dock = DockStyle.Fill };

        public UltraTabControl()
        {
            Controls.Add(strip);
            Tabs = new UltraTabsCollection(strip);
        }
        public UltraTabsCollection Tabs { get; private set; }
        /// <summary>
        /// Only stored, never added to a tab, so its controls show nowhere; Infragistics shows them
        /// on every tab.
        /// </summary>
        public UltraTabSharedControlsPage SharedControlsPage { get; set; }
        /// <summary>
        /// Stored only; the strip always draws as a standard WinForms TabControl, whatever the
        /// style.
        /// </summary>
        public UltraTabControlStyle Style { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }
}
