// Stand-in for the commercial Infragistics WinForms controls, written from the project's calls:
// Infragistics.Win.UltraWinEditors (text, check, combo and date/time editors).
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinEditors
{
    public class UltraTextEditor : TextBox, ISupportInitialize
    {
        public EmbeddableElementDisplayStyle DisplayStyle { get; set; }
        public bool Nullable { get; set; } = true;

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    public class UltraCheckEditor : CheckBox, ISupportInitialize
    {
        public Color BackColorInternal { get; set; }
        public UIElementButtonStyle ButtonStyle { get; set; }
        public Color ImageTransparentColor { get; set; }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    // A drop-down list of ValueListItems: DataValue is the value, DisplayText is shown.
    public class UltraComboEditor : ComboBox, ISupportInitialize
    {
        private readonly ValueListItemsCollection items = new ValueListItemsCollection();

        public UltraComboEditor()
        {
            items.Changed += (s, e) => Refill();
        }

        public new ValueListItemsCollection Items { get { return items; } }

        public new ValueListItem SelectedItem
        {
            get { return base.SelectedItem as ValueListItem; }
            set { SelectedIndex = value == null ? -1 : base.Items.IndexOf(value); }
        }

        public new Infragistics.Win.DropDownStyle DropDownStyle
        {
            get { return base.DropDownStyle == ComboBoxStyle.DropDownList ? Infragistics.Win.DropDownStyle.DropDownList : Infragistics.Win.DropDownStyle.DropDown; }
            set { base.DropDownStyle = value == Infragistics.Win.DropDownStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown; }
        }

        public EmbeddableElementDisplayStyle DisplayStyle { get; set; }
        public bool ShowOverflowIndicator { get; set; }

        private void Refill()
        {
            object selected = base.SelectedItem;
            BeginUpdate();
            base.Items.Clear();
            foreach (ValueListItem item in items) base.Items.Add(item);
            EndUpdate();
            if (selected != null) SelectedIndex = base.Items.IndexOf(selected);
        }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    // Date/time picker; MaskInput "{time}" makes it show and spin the time of day only.
    public class UltraDateTimeEditor : DateTimePicker, ISupportInitialize
    {
        private string maskInput;

        public DateTime DateTime { get { return base.Value; } set { base.Value = value; } }

        public new object Value
        {
            get { return base.Value; }
            // Null, or any value that is not a DateTime, is ignored here and the previous date
            // stays, unlike Infragistics, where a Nullable editor takes null as an empty value.
            set { if (value is DateTime) base.Value = (DateTime)value; }
        }

        public string MaskInput
        {
            get { return maskInput; }
            set
            {
                maskInput = value;
                // Only "{time}" changes anything here: any other mask gives the short date format,
                // and no mask is applied to the input, unlike Infragistics, which applies the mask
                // to the input.
                bool timeOnly = value == "{time}";
                Format = timeOnly ? DateTimePickerFormat.Custom : DateTimePickerFormat.Short;
                CustomFormat = timeOnly ? "HH:mm" : null;
                ShowUpDown = timeOnly;
            }
        }

        public DateTimeIncrement SpinIncrement { get; set; }
        public Appearance ButtonAppearance { get; set; }
        public ButtonDisplayStyle DropDownButtonDisplayStyle { get; set; }
        public ButtonDisplayStyle SpinButtonDisplayStyle { get; set; }
        public DropDownListAlignment DropDownCalendarAlignment { get; set; }
        public bool Nullable { get; set; }
        public bool SpinWrap { get; set; }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }
}
