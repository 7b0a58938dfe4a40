// Stand-in for the Infragistics WinForms controls: text, check, combo, color editors, calculator and progress bar.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.Misc;

namespace Infragistics.Win.UltraWinEditors
{
    public class EditorButtonBase
    {
        public string Key { get; set; }
        public object Tag { get; set; }
        internal UltraTextEditor Editor;
    }

    /// <summary>An editor button that drops down its Control below the editor.</summary>
    public class DropDownEditorButton : EditorButtonBase
    {
        internal readonly DropDownHost Host = new DropDownHost();
        public DropDownEditorButton() { }
        public DropDownEditorButton(string key) { Key = key; }
        public Control Control { get; set; }
        public bool IsDroppedDown => Host.IsDroppedDown;
        public void DropDown() { if (Editor != null) Host.Show(Editor, Control, Size.Empty); }
        public void CloseUp() => Host.Close();
    }

    public class EditorButtonsCollection : IEnumerable
    {
        readonly UltraTextEditor owner;
        readonly List<EditorButtonBase> list = new List<EditorButtonBase>();
        internal EditorButtonsCollection(UltraTextEditor owner) { this.owner = owner; }
        public int Count => list.Count;
        public EditorButtonBase this[int index] => list[index];
        public int Add(EditorButtonBase button) { button.Editor = owner; list.Add(button); owner.AddButton(button); return list.Count - 1; }
        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class BeforeEditorButtonDropDownEventArgs : CancelEventArgs
    {
        public BeforeEditorButtonDropDownEventArgs(DropDownEditorButton button) { Button = button; }
        public DropDownEditorButton Button { get; }
    }
    public delegate void BeforeEditorButtonDropDownEventHandler(object sender, BeforeEditorButtonDropDownEventArgs e);

    public class UltraTextEditor : TextBox, ISupportInitialize
    {
        public UltraTextEditor() { ButtonsRight = new EditorButtonsCollection(this); }
        public EditorButtonsCollection ButtonsRight { get; }
        /// <summary>
        /// Settings put here are kept but never drawn, because the TextBox ignores them; the
        /// Infragistics editor paints its Appearance.
        /// </summary>
        public Appearance Appearance { get; set; } = new Appearance();
        public event BeforeEditorButtonDropDownEventHandler BeforeEditorButtonDropDown;
        public void BeginInit() { }
        public void EndInit() { }
        public void CloseEditorButtonDropDowns() { foreach (var b in ButtonsRight.OfType<DropDownEditorButton>()) b.CloseUp(); }

        internal void AddButton(EditorButtonBase button)
        {
            var b = new Button { Text = "▾", Dock = DockStyle.Right, Width = 18, Cursor = Cursors.Default, TabStop = false };
            b.Click += (s, e) =>
            {
                // A button that is not a DropDownEditorButton does nothing when clicked. This stub
                // has no EditorButtonClick event, unlike the Infragistics text editor.
                if (!(button is DropDownEditorButton d)) return;
                var a = new BeforeEditorButtonDropDownEventArgs(d);
                BeforeEditorButtonDropDown?.Invoke(this, a);
                if (!a.Cancel) d.DropDown();
            };
            Controls.Add(b);
        }
    }

    public class UltraCheckEditor : CheckBox, ISupportInitialize
    {
        EditCheckStyle style;
        public new Appearance Appearance { get; set; } = new Appearance();
        public Appearance CheckedAppearance { get; set; } = new Appearance();
        public UIElementButtonStyle ButtonStyle { get; set; }
        public Color BackColorInternal { get => BackColor; set => BackColor = value; }
        public EditCheckStyle Style
        {
            get => style;
            set { style = value; base.Appearance = value == EditCheckStyle.Button ? System.Windows.Forms.Appearance.Button : System.Windows.Forms.Appearance.Normal; }
        }
        public void BeginInit() { }
        public void EndInit() { }
        protected override void OnPaint(PaintEventArgs pevent)
        {
            // Appearance.Image is the only appearance setting used, and it is copied only while no
            // Image is set. CheckedAppearance and ButtonStyle are never drawn, whereas the
            // Infragistics check editor switches to CheckedAppearance when checked.
            if (Image == null && Appearance.Image is Image img) Image = img;
            base.OnPaint(pevent);
        }
    }

    public class ValueListItemsCollection : IEnumerable
    {
        readonly ComboBox.ObjectCollection items;
        internal ValueListItemsCollection(ComboBox.ObjectCollection items) { this.items = items; }
        public int Count => items.Count;
        public ValueListItem this[int index] => (ValueListItem)items[index];
        public ValueListItem Add(object dataValue) => Add(new ValueListItem(dataValue));
        public ValueListItem Add(object dataValue, string displayText) => Add(new ValueListItem(dataValue, displayText));
        public ValueListItem Add(ValueListItem item) { items.Add(item); return item; }
        public void AddRange(ValueListItem[] list) => items.AddRange(list);
        public void Clear() => items.Clear();
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    public class UltraComboEditor : ComboBox, ISupportInitialize
    {
        public UltraComboEditor() { Items = new ValueListItemsCollection(base.Items); }
        public new ValueListItemsCollection Items { get; }
        public new DropDownStyle DropDownStyle
        {
            get => base.DropDownStyle == ComboBoxStyle.DropDownList ? DropDownStyle.DropDownList : DropDownStyle.DropDown;
            set => base.DropDownStyle = value == DropDownStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown;
        }
        public object Value { get => SelectedItem is ValueListItem v ? v.DataValue : Text; set => SelectedItem = base.Items.Cast<ValueListItem>().FirstOrDefault(i => Equals(i.DataValue, value)); }
        public bool IsUpdating { get; private set; }
        public event EventHandler ValueChanged;
        public new void BeginUpdate() { IsUpdating = true; base.BeginUpdate(); }
        public new void EndUpdate() { base.EndUpdate(); IsUpdating = false; }
        public void BeginInit() { }
        public void EndInit() { }
        protected override void OnSelectedIndexChanged(EventArgs e) { base.OnSelectedIndexChanged(e); ValueChanged?.Invoke(this, e); }
    }

    /// <summary>Shows its Color; a click picks another in the color dialog.</summary>
    public class UltraColorPicker : Button, ISupportInitialize
    {
        Color color = Color.Black;
        public UltraColorPicker() { FlatStyle = FlatStyle.Flat; BackColor = color; }
        public Color Color
        {
            get => color;
            set { if (color == value) return; color = value; BackColor = value; ColorChanged?.Invoke(this, EventArgs.Empty); }
        }
        public event EventHandler ColorChanged;
        public void BeginInit() { }
        public void EndInit() { }
        /// <summary>
        /// A click opens the standard WinForms ColorDialog; the Infragistics picker instead drops
        /// down its own color list from the editor.
        /// </summary>
        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            using (var d = new ColorDialog { Color = color }) if (d.ShowDialog(FindForm()) == DialogResult.OK) Color = d.Color;
        }
    }
}

namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
    public class CalculatorButton
    {
        public CalculatorButton() { }
        public CalculatorButton(int buttonType) { ButtonType = buttonType; }
        public int ButtonType { get; }
        public string Key { get; set; }
        public string Text { get; set; }
        public short KeyCodeValue { get; set; }
        public short KeyCodeAlternateValue { get; set; }
    }

    public class CalculatorButtonsCollection : List<CalculatorButton> { }

    /// <summary>The calculator: its Text gives the value of the arithmetic typed into it.</summary>
    public class UltraCalculator : TextBox, ISupportInitialize
    {
        /// <summary>
        /// Buttons added here are kept but never shown, since this calculator is a plain TextBox;
        /// the Infragistics calculator shows a button keypad.
        /// </summary>
        public CalculatorButtonsCollection Buttons { get; } = new CalculatorButtonsCollection();
        public bool AutoDetectDecimalSymbol { get; set; }
        public bool AutoDetectGroupSymbol { get; set; }
        public string DecimalSymbol { get; set; } = ".";
        public string GroupSymbol { get; set; } = "";
        public void ParseString(string text) => base.Text = text ?? "";
        public override string Text
        {
            get
            {
                var t = base.Text;
                var expr = string.IsNullOrEmpty(GroupSymbol) ? t : t.Replace(GroupSymbol, "");
                if (DecimalSymbol != "." || AutoDetectDecimalSymbol) expr = expr.Replace(DecimalSymbol == "." ? "," : DecimalSymbol, ".");
                try { return Convert.ToString(new System.Data.DataTable().Compute(expr, null), System.Globalization.CultureInfo.InvariantCulture); }
                catch { return t; }
            }
            set => base.Text = value;
        }
        public void BeginInit() { }
        public void EndInit() { }
    }
}

namespace Infragistics.Win.UltraWinProgressBar
{
    public class UltraProgressBar : ProgressBar
    {
        /// <summary>
        /// This value is stored but never drawn, because the WinForms ProgressBar shows no text;
        /// the Infragistics progress bar paints its text label.
        /// </summary>
        public bool TextVisible { get; set; }
    }
}

namespace Infragistics.Win.UltraWinToolTip
{
    public class UltraToolTipInfo
    {
        public UltraToolTipInfo() { }
        public UltraToolTipInfo(string text, ToolTipImage image, string title, DefaultableBoolean enabled)
        { ToolTipText = text; ToolTipImage = image; ToolTipTitle = title; Enabled = enabled; }
        public string ToolTipText { get; set; }
        public string ToolTipTitle { get; set; }
        public ToolTipImage ToolTipImage { get; set; }
        public DefaultableBoolean Enabled { get; set; }
    }

    /// <summary>Shows each control's tooltip through a WinForms ToolTip.</summary>
    public class UltraToolTipManager : Component
    {
        readonly ToolTip tip = new ToolTip();
        public UltraToolTipManager() { }
        public UltraToolTipManager(IContainer container) : this() { container?.Add(this); }
        public ContainerControl ContainingControl { get; set; }
        public void SetUltraToolTip(Control control, UltraToolTipInfo info)
        {
            var on = info != null && info.Enabled != DefaultableBoolean.False;
            tip.SetToolTip(control, on ? info.ToolTipText : null);
            // The title is set on the one shared WinForms ToolTip, so the last non-empty title
            // shows for every control. An empty title leaves the earlier one in place, and
            // ToolTipImage is never shown. The Infragistics manager keeps the title and image for
            // each control separately.
            if (on && !string.IsNullOrEmpty(info.ToolTipTitle)) tip.ToolTipTitle = info.ToolTipTitle;
        }
        protected override void Dispose(bool disposing) { if (disposing) tip.Dispose(); base.Dispose(disposing); }
    }
}
