// Stand-in for the Infragistics WinForms controls that frmControlPanel, frmRegister and frmMain use
// (commercial, not served). Only the members those forms use. The group box is a panel that shows
// its child controls; the tab control shows a button for each tab and the page of the selected
// tab, and choosing a tab switches the page.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public enum GradientStyle { None, GlassTop37 }
    public enum BackHatchStyle { None }
    public enum UIElementBorderStyle { None }

    public class DefaultableInteger
    {
        public DefaultableInteger(int value) { Value = value; }
        public int Value { get; }
    }

    public class FontData
    {
        public string BoldAsString { get; set; }
        public float SizeInPoints { get; set; }
    }

    public class Appearance
    {
        public Color BackColor { get; set; }
        public Color BackColor2 { get; set; }
        public GradientStyle BackGradientStyle { get; set; }
        public BackHatchStyle BackHatchStyle { get; set; }
        public Color BorderColor { get; set; }
        public Color BorderColor2 { get; set; }
        public Color ForeColor { get; set; }
        public FontData FontData { get; } = new FontData();
        public string TextHAlignAsString { get; set; }
    }
}

namespace Infragistics.Win.Misc
{
    public enum GroupBoxBorderStyle { RectangularSolid }
    public enum GroupBoxHeaderPosition { LeftOutsideBorder }

    public class UltraGroupBox : Panel, System.ComponentModel.ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }

        private Appearance _appearance;

        public Appearance Appearance
        {
            get { return _appearance; }
            set
            {
                _appearance = value;
                // Only BackColor is taken from the appearance. The gradient, border colours, font
                // and header settings are stored but never drawn, whereas the Infragistics group
                // box paints them.
                if (value != null && !value.BackColor.IsEmpty) BackColor = value.BackColor;
            }
        }

        public Appearance HeaderAppearance { get; set; }
        public new GroupBoxBorderStyle BorderStyle { get; set; }
        public UIElementBorderStyle HeaderBorderStyle { get; set; }
        public GroupBoxHeaderPosition HeaderPosition { get; set; }
    }
}

namespace Infragistics.Win.UltraWinTabs
{
    public enum TabOrientation { LeftTop }
    public enum TextOrientation { Horizontal }
}

namespace Infragistics.Win.UltraWinTabControl
{
    public enum ViewStyle { Office2007 }

    public class UltraTabPageControl : Panel
    {
    }

    public class UltraTabSharedControlsPage : Panel
    {
    }

    public class UltraTab
    {
        public string Text { get; set; }
        public UltraTabPageControl TabPage { get; set; }
        public Appearance Appearance { get; set; }
        public Appearance ActiveAppearance { get; set; }
        public Appearance ClientAreaAppearance { get; set; }
    }

    public class SelectedTabChangedEventArgs : EventArgs
    {
        public SelectedTabChangedEventArgs(UltraTab tab) { Tab = tab; }
        public UltraTab Tab { get; }
    }

    public class UltraTabsCollection : List<UltraTab>
    {
        private readonly UltraTabControl _owner;

        internal UltraTabsCollection(UltraTabControl owner) { _owner = owner; }

        public new void AddRange(IEnumerable<UltraTab> tabs)
        {
            base.AddRange(tabs);
            _owner.ShowTabs();
        }
    }

    public class UltraTabControl : Control, ISupportInitialize
    {
        private readonly FlowLayoutPanel _header = new FlowLayoutPanel();
        private UltraTab _selectedTab;

        public UltraTabControl()
        {
            Tabs = new UltraTabsCollection(this);
            Controls.Add(_header);
        }

        public UltraTabsCollection Tabs { get; }
        public UltraTabSharedControlsPage SharedControlsPage { get; set; }
        public Appearance Appearance { get; set; }
        public Appearance ActiveTabAppearance { get; set; }
        public Appearance ClientAreaAppearance { get; set; }
        public Appearance HotTrackAppearance { get; set; }
        public Appearance HotTrackCloseButtonAppearance { get; set; }
        public Appearance SelectedTabAppearance { get; set; }
        public Appearance TabHeaderAreaAppearance { get; set; }
        public DefaultableInteger SpaceAfterTabs { get; set; }
        public DefaultableInteger SpaceBeforeTabs { get; set; }
        public UltraWinTabs.TabOrientation TabOrientation { get; set; }
        public UltraWinTabs.TextOrientation TextOrientation { get; set; }
        public ViewStyle ViewStyle { get; set; }

        public event EventHandler<SelectedTabChangedEventArgs> SelectedTabChanged;

        public UltraTab SelectedTab
        {
            get { return _selectedTab; }
            set
            {
                _selectedTab = value;
                foreach (UltraTab tab in Tabs)
                {
                    if (tab.TabPage == null) continue;
                    tab.TabPage.Dock = DockStyle.Fill;
                    tab.TabPage.Visible = tab == value;
                }
                foreach (Control c in _header.Controls)
                {
                    c.Font = new Font(Font, c.Tag == value ? FontStyle.Bold : FontStyle.Regular);
                }
                SelectedTabChanged?.Invoke(this, new SelectedTabChangedEventArgs(value));
            }
        }

        // The tab buttons stand on the left for LeftTop tabs; the page fills the rest.
        internal void ShowTabs()
        {
            _header.Controls.Clear();
            // The buttons always stand on the left, whatever TabOrientation holds, and none of the
            // tab control's appearance properties are applied.
            _header.Dock = DockStyle.Left;
            _header.FlowDirection = FlowDirection.TopDown;
            _header.AutoSize = true;
            foreach (UltraTab tab in Tabs)
            {
                Button button = new Button { Text = tab.Text, Tag = tab, AutoSize = true, FlatStyle = FlatStyle.Flat };
                UltraTab target = tab;
                button.Click += (s, e) => SelectedTab = target;
                _header.Controls.Add(button);
            }
            // The shared controls page is hidden, while in Infragistics its controls appear on
            // every tab.
            if (SharedControlsPage != null) SharedControlsPage.Visible = false;
            _header.SendToBack();
            SelectedTab = Tabs.Count > 0 ? Tabs[0] : null;
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}

namespace Infragistics.Win.UltraWinDock
{
    public class BeforeDockChangeEventArgs : CancelEventArgs
    {
    }
}
