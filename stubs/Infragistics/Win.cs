// Stand-in for the commercial Infragistics WinForms controls, written from the project's calls:
// the shared types of Infragistics.Win (appearance holder, value lists, enums), Infragistics.Win.Layout,
// Infragistics.Documents.Excel.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

namespace Infragistics.Documents.Excel
{
    // Imported by the project without use; a public type keeps the import valid.
    public static class Placeholder { }
}

namespace Infragistics.Win.Layout
{
    public enum GridBagLayoutAllowMoving { None, AllowAll }
}

namespace Infragistics.Win
{
    public enum DefaultableBoolean { Default, True, False }
    public enum ButtonDisplayStyle { Always, OnMouseEnter }
    public enum DropDownListAlignment { Default, Left, Right }
    public enum DropDownStyle { Default, DropDown, DropDownList }
    public enum EmbeddableElementDisplayStyle { Default, Office2007, OfficeCompact2010, VisualStudio2005 }
    public enum GradientAlignment { Default, Element, Form }
    public enum GradientStyle { Default, None, Horizontal, Vertical, HorizontalWithMirror }
    public enum HAlign { Default, Left, Center, Right }
    public enum VAlign { Default, Top, Middle, Bottom }
    public enum HeaderStyle { Default, Standard, WindowsXPCommand }
    public enum ImageBackgroundStyle { Default, Centered, Stretched, Tiled }
    public enum TextTrimming { Default, None, EllipsisCharacter }
    public enum ToolTipDisplayStyle { Default, Standard, Office2007 }
    public enum ToolTipImage { Default, None, Info, Warning, Error }
    public enum UIElementBorderStyle { Default, None, Dotted, Solid }
    public enum UIElementButtonStyle { Default, FlatBorderless, Office2003SideHighlight, Office2013SquareButton, VisualStudio2005Button, WindowsVista }
    public enum ValueListSortStyle { None, Ascending, AscendingByValue }

    // Font settings of an Appearance; only held.
    public class FontData
    {
        public string BoldAsString { get; set; }
        /// <summary>
        /// Only these two font settings exist in this stub, and no control reads them, while
        /// Infragistics applies FontData to the element's text.
        /// </summary>
        public float SizeInPoints { get; set; }
    }

    // Plain holder of look settings. Changed tells the owner to redraw.
    public class Appearance
    {
        private Color backColor;
        private Color foreColor;
        private object image;

        public event EventHandler Changed;

        public Color BackColor { get { return backColor; } set { backColor = value; OnChanged(); } }
        public Color ForeColor { get { return foreColor; } set { foreColor = value; OnChanged(); } }
        // An Image, or a key into the owner's ImageList.
        public object Image { get { return image; } set { image = value; OnChanged(); } }
        /// <summary>
        /// From here on the settings are only held in this stub: they never raise Changed and
        /// nothing draws with them, while Infragistics applies them (gradients, borders, background
        /// image, alignment, trimming) when it draws an element.
        /// </summary>
        public Color BackColor2 { get; set; }
        public Color BackColorDisabled { get; set; }
        public Color BackColorDisabled2 { get; set; }
        public Color BorderColor { get; set; }
        public GradientStyle BackGradientStyle { get; set; }
        public GradientAlignment BackGradientAlignment { get; set; }
        public Image ImageBackground { get; set; }
        public ImageBackgroundStyle ImageBackgroundStyle { get; set; }
        public HAlign ImageHAlign { get; set; }
        public VAlign ImageVAlign { get; set; }
        public TextTrimming TextTrimming { get; set; }
        public string TextHAlignAsString { get; set; }
        public string TextVAlignAsString { get; set; }
        public string ForceApplyResources { get; set; }
        public FontData FontData { get; } = new FontData();

        private void OnChanged()
        {
            if (Changed != null) Changed(this, EventArgs.Empty);
        }
    }

    public class ValueListItem
    {
        public ValueListItem(object dataValue, string displayText)
        {
            DataValue = dataValue;
            DisplayText = displayText;
        }

        public object DataValue { get; set; }
        public string DisplayText { get; set; }

        public override string ToString()
        {
            return DisplayText ?? Convert.ToString(DataValue);
        }
    }

    // Items of a value list or combo editor; Changed tells the owner to refill its list.
    public class ValueListItemsCollection : IEnumerable
    {
        private readonly List<ValueListItem> items = new List<ValueListItem>();

        public event EventHandler Changed;

        public int Count { get { return items.Count; } }
        public ValueListItem this[int index] { get { return items[index]; } }

        public ValueListItem Add(object dataValue, string displayText)
        {
            ValueListItem item = new ValueListItem(dataValue, displayText);
            items.Add(item);
            OnChanged();
            return item;
        }

        public void Clear()
        {
            items.Clear();
            OnChanged();
        }

        public IEnumerator GetEnumerator()
        {
            return items.ToArray().GetEnumerator();
        }

        private void OnChanged()
        {
            if (Changed != null) Changed(this, EventArgs.Empty);
        }
    }

    public class ValueList
    {
        public ValueList() { }
        public ValueList(int key) { }

        public ValueListSortStyle SortStyle { get; set; }
        public ValueListItemsCollection ValueListItems { get; } = new ValueListItemsCollection();

        // The items in display order (sorted by value when SortStyle asks so).
        public List<ValueListItem> SortedItems()
        {
            List<ValueListItem> list = new List<ValueListItem>();
            foreach (ValueListItem item in ValueListItems) list.Add(item);
            if (SortStyle == ValueListSortStyle.AscendingByValue)
                list.Sort((a, b) => Comparer.Default.Compare(a.DataValue, b.DataValue));
            else if (SortStyle == ValueListSortStyle.Ascending)
                list.Sort((a, b) => string.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCulture));
            return list;
        }
    }

    // Range a validator checks a value against.
    public class RangeCondition
    {
        public RangeCondition(object minimumValue, object maximumValue, Type dataType)
        {
            MinimumValue = minimumValue;
            MaximumValue = maximumValue;
            DataType = dataType;
        }

        public object MinimumValue { get; }
        public object MaximumValue { get; }
        public Type DataType { get; }

        public bool Matches(object value)
        {
            try
            {
                IComparable v = (IComparable)Convert.ChangeType(value, DataType);
                return v.CompareTo(Convert.ChangeType(MinimumValue, DataType)) >= 0
                    && v.CompareTo(Convert.ChangeType(MaximumValue, DataType)) <= 0;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
