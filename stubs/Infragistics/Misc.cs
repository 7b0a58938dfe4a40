// Stand-in for the Infragistics WinForms controls: button, panel, splitter, drop-down button and popup container.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    public enum SplitButtonDisplayStyle { Default, DropDownButtonOnly, ButtonWithArrowWithoutBorder, ButtonWithArrowWithBorder }

    public class UltraButton : Button { }

    /// <summary>A panel whose child controls sit in ClientArea.</summary>
    public class UltraPanel : Panel
    {
        public UltraPanel() { ClientArea = new Panel { Dock = DockStyle.Fill }; Controls.Add(ClientArea); }
        public Panel ClientArea { get; }
    }

    public class UltraSplitter : Splitter
    {
        public int RestoreExtent { get; set; }
    }

    /// <summary>Shows a control in a drop-down below an owner control.</summary>
    internal class DropDownHost
    {
        ToolStripDropDown drop;
        public event EventHandler Closed;
        public bool IsDroppedDown => drop != null && drop.Visible;
        public void Show(Control owner, Control content, Size preferred)
        {
            if (content == null || owner == null) return;
            if (drop == null)
            {
                content.Visible = true;
                var host = new ToolStripControlHost(content) { Margin = Padding.Empty, Padding = Padding.Empty, AutoSize = false };
                if (!preferred.IsEmpty) host.Size = preferred; else host.Size = content.Size;
                drop = new ToolStripDropDown { Padding = Padding.Empty };
                drop.Items.Add(host);
                drop.Closed += (s, e) => Closed?.Invoke(this, EventArgs.Empty);
            }
            drop.Show(owner, new Point(0, owner.Height));
        }
        public void Close() => drop?.Close();
    }

    public class UltraPopupControlContainer : Component
    {
        Control popup;
        internal readonly DropDownHost Host = new DropDownHost();
        public UltraPopupControlContainer() { }
        public UltraPopupControlContainer(IContainer container) : this() { container?.Add(this); }
        public Control PopupControl
        {
            get => popup;
            set { popup = value; if (value != null) value.Visible = false; }
        }
        public Size PreferredDropDownSize { get; set; }
        /// <summary>
        /// The WinForms drop-down has no resize handle, so this style is only stored and
        /// AfterDropDownResize is never raised. Infragistics lets the user resize the popup.
        /// </summary>
        public DropDownResizeHandleStyle DropDownResizeHandleStyle { get; set; }
        public event EventHandler AfterDropDownResize;
        internal bool IsDisplayed => Host.IsDroppedDown;
        internal void Show(Control owner) => Host.Show(owner, popup, PreferredDropDownSize);
        public void Close() => Host.Close();
    }

    /// <summary>A button that drops down its popup provider's control.</summary>
    public class UltraDropDownButton : Button
    {
        UltraPopupControlContainer provider;
        public new Appearance Appearance { get; set; } = new Appearance();
        public UIElementButtonStyle ButtonStyle { get; set; }
        public SplitButtonDisplayStyle Style { get; set; }
        public bool ShowOutline { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
        public Size ImageSize { get; set; }
        public string PopupItemKey { get; set; }
        public UltraPopupControlContainer PopupItemProvider
        {
            get => provider;
            set { provider = value; if (value != null) value.Host.Closed += (s, e) => ClosedUp?.Invoke(this, EventArgs.Empty); }
        }
        public event EventHandler ClosedUp;
        public bool IsDroppedDown => provider != null && provider.IsDisplayed;
        public void DropDown() => provider?.Show(this);
        public void CloseUp() => provider?.Close();
        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            // A click drops the popup down only in the DropDownButtonOnly style. In the split
            // styles no part of this plain button opens it, unlike Infragistics, where the arrow
            // part does.
            if (Style == SplitButtonDisplayStyle.DropDownButtonOnly) DropDown();
        }
        protected override void OnPaint(PaintEventArgs e)
        {
            if (Image == null && Appearance.Image is Image img) Image = img;
            base.OnPaint(e);
        }
    }
}
