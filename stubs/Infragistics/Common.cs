// Stand-in for the Infragistics WinForms controls: shared appearance, enums, value list items and UI elements.
using System;
using System.Drawing;

namespace Infragistics.Win
{
    public enum DefaultableBoolean { Default, True, False }
    public enum Alpha { Default, Opaque, Transparent, UseAlphaLevel }
    public enum HAlign { Default, Left, Center, Right }
    public enum VAlign { Default, Top, Middle, Bottom }
    public enum HeaderStyle { Default, Standard, XPThemed, WindowsXPCommand, WindowsVista }
    public enum EditCheckStyle { Default, Check, Button, Radio }
    public enum UIElementBorderStyle { Default, None, Solid, Dashed, Dotted, Inset, Raised, InsetSoft, RaisedSoft, Rounded1, Rounded4, TwoColor, WindowsVista }
    public enum UIElementButtonStyle { Default, Button, Button3D, Flat, PopupBorderless, Borderless, FlatBorderless, ButtonSoft, PopupSoftBorderless, BorderlessCommandButton }
    public enum DropDownStyle { Default, DropDown, DropDownList }
    public enum DropDownResizeHandleStyle { Default, None, DiagonalResize, VerticalResize, SizingGrip }
    public enum ImageBackgroundStyle { Default, Centered, Stretched, Tiled }
    public enum ToolTipImage { Default, None, Error, Info, Warning, Custom }

    public class FontData
    {
        public DefaultableBoolean Bold { get; set; }
        public string BoldAsString { get => Bold.ToString(); set => Bold = (DefaultableBoolean)Enum.Parse(typeof(DefaultableBoolean), value, true); }
    }

    /// <summary>Look of an element; the controls read the members that WinForms can show.</summary>
    public class Appearance
    {
        public Color BackColor { get; set; }
        public Color BackColor2 { get; set; }
        public Alpha BackColorAlpha { get; set; }
        public Color ForeColor { get; set; }
        public Alpha ForegroundAlpha { get; set; }
        public Alpha ThemedElementAlpha { get; set; }
        public FontData FontData { get; } = new FontData();
        public object Image { get; set; }
        public Image ImageBackground { get; set; }
        public ImageBackgroundStyle ImageBackgroundStyle { get; set; }
        public HAlign ImageHAlign { get; set; }
        public VAlign ImageVAlign { get; set; }
        internal Image GetImage() => Image as Image;
    }

    public class ValueListItem
    {
        public ValueListItem() { }
        public ValueListItem(object dataValue) : this(dataValue, dataValue?.ToString()) { }
        public ValueListItem(object dataValue, string displayText) { DataValue = dataValue; DisplayText = displayText; }
        public object DataValue { get; set; }
        public string DisplayText { get; set; }
        public override string ToString() => DisplayText ?? DataValue?.ToString() ?? "";
    }

    /// <summary>A hit-test result: the element under a point and the objects it stands for.</summary>
    public class UIElement
    {
        readonly object[] contexts;
        public UIElement(params object[] contexts) { this.contexts = contexts; }
        public Func<Point, UIElement> HitTest;
        /// <summary>
        /// Returns null unless HitTest has been assigned, because this stub keeps no element tree;
        /// the Infragistics UIElement finds the element under the point among its own child
        /// elements.
        /// </summary>
        public UIElement ElementFromPoint(Point point) => HitTest?.Invoke(point);
        public object GetContext(Type type)
        {
            foreach (var c in contexts) if (c != null && type.IsInstanceOfType(c)) return c;
            return null;
        }
    }
}

namespace Infragistics.Win.Layout
{
    public enum GridBagLayoutAllowMoving { Default, None, AllowAll }
}

namespace Infragistics.Win.UltraWinTabs
{
    public enum TabOrientation { Default, TopLeft, TopRight, BottomLeft, BottomRight, LeftTop, LeftBottom, RightTop, RightBottom }
}
