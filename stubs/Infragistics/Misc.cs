// Stand-in for the commercial Infragistics WinForms controls, written from the project's calls:
// Infragistics.Win.Misc (label, button, group box, panel, validator) and the keyed list the
// other part-B controls share.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    public enum GroupBoxViewStyle { Default, Office2003 }
    public enum EmptyValueCriteria { Nothing, NullOrEmptyString }
    public enum ValidationTrigger { Default, Immediate, LostFocus }

    // Items in order, found by index or by key (keys compare without case); Changed tells the owner to rebuild.
    public class KeyedItems<T> : IEnumerable<T> where T : class
    {
        private readonly List<T> items = new List<T>();
        private readonly Func<T, string> keyOf;

        internal event EventHandler Changed;

        internal KeyedItems(Func<T, string> keyOf)
        {
            this.keyOf = keyOf;
        }

        public int Count { get { return items.Count; } }
        public T this[int index] { get { return items[index]; } }

        public T this[string key]
        {
            get
            {
                T item = items.Find(i => string.Equals(keyOf(i), key, StringComparison.OrdinalIgnoreCase));
                if (item == null) throw new KeyNotFoundException("Key not found: " + key);
                return item;
            }
        }

        public void AddRange(T[] range)
        {
            items.AddRange(range);
            OnChanged();
        }

        public void Clear()
        {
            items.Clear();
            OnChanged();
        }

        internal int IndexOf(T item)
        {
            return items.IndexOf(item);
        }

        internal void OnChanged()
        {
            if (Changed != null) Changed(this, EventArgs.Empty);
        }

        // A copy, so the list may change while it is walked.
        public IEnumerator<T> GetEnumerator()
        {
            return ((IEnumerable<T>)items.ToArray()).GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    // Holds the Appearance of a control and applies it again whenever it changes.
    internal sealed class AppearanceSlot
    {
        private readonly Action<Appearance> apply;
        private Appearance value;

        internal AppearanceSlot(Action<Appearance> apply)
        {
            this.apply = apply;
        }

        internal Appearance Get()
        {
            if (value == null) Set(new Appearance());
            return value;
        }

        internal void Set(Appearance appearance)
        {
            if (value != null) value.Changed -= OnChanged;
            value = appearance;
            if (value == null) return;
            value.Changed += OnChanged;
            apply(value);
        }

        private void OnChanged(object sender, EventArgs e)
        {
            apply(value);
        }

        // Colours of an appearance on a plain control; Empty gives the inherited colour back.
        internal static void ApplyColors(Control control, Appearance a)
        {
            try
            {
                control.BackColor = a.BackColor;
            }
            catch (ArgumentException)
            {
                control.BackColor = Color.Empty; // transparent where the control cannot show it
            }
            control.ForeColor = a.ForeColor;
        }
    }

    public class UltraLabel : Label
    {
        private readonly AppearanceSlot appearance;

        public UltraLabel()
        {
            appearance = new AppearanceSlot(a => AppearanceSlot.ApplyColors(this, a));
        }

        public Appearance Appearance { get { return appearance.Get(); } set { appearance.Set(value); } }
        public bool WrapText { get; set; } = true;
    }

    public class UltraButton : Button
    {
        private readonly AppearanceSlot appearance;

        public UltraButton()
        {
            appearance = new AppearanceSlot(ApplyAppearance);
        }

        public Appearance Appearance { get { return appearance.Get(); } set { appearance.Set(value); } }
        public UIElementButtonStyle ButtonStyle { get; set; }
        public bool AcceptsFocus { get; set; } = true;
        public Size ImageSize { get; set; }
        public Image ShapeImage { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }

        // The icon is an Image, or a key into the button's ImageList.
        private void ApplyAppearance(Appearance a)
        {
            string key = a.Image as string;
            if (key != null) ImageKey = key;
            else if (a.Image is Image) Image = (Image)a.Image;
            if (Image != null || key != null) TextImageRelation = TextImageRelation.ImageBeforeText;
        }
    }

    public class UltraGroupBox : GroupBox, ISupportInitialize
    {
        private readonly AppearanceSlot appearance;

        public UltraGroupBox()
        {
            appearance = new AppearanceSlot(a => AppearanceSlot.ApplyColors(this, a));
        }

        public Appearance Appearance { get { return appearance.Get(); } set { appearance.Set(value); } }
        public GroupBoxViewStyle ViewStyle { get; set; }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    public class UltraPanel : Panel
    {
        private readonly Panel clientArea = new Panel();

        public UltraPanel()
        {
            clientArea.Dock = DockStyle.Fill;
            Controls.Add(clientArea);
        }

        // The area that holds the panel's child controls.
        public Panel ClientArea { get { return clientArea; } }
    }

    public class NotificationSettings
    {
        public string Caption { get; set; }
        public string Text { get; set; }
    }

    public class ValidationSettings
    {
        public object Condition { get; set; }
        public Type DataType { get; set; }
        public EmptyValueCriteria EmptyValueCriteria { get; set; }
        public Appearance ErrorAppearance { get; set; }
        public bool IsRequired { get; set; }
        public NotificationSettings NotificationSettings { get; } = new NotificationSettings();
        public bool RetainFocusOnError { get; set; }
        public ValidationTrigger ValidationTrigger { get; set; }
    }

    // Checks the text of each registered control when it loses focus and tells the user when it is out of range.
    public class UltraValidator : Component, ISupportInitialize
    {
        private readonly Dictionary<Control, ValidationSettings> settings = new Dictionary<Control, ValidationSettings>();

        public UltraValidator() { }

        public UltraValidator(IContainer container)
        {
            if (container != null) container.Add(this);
        }

        public MessageBoxIcon MessageBoxIcon { get; set; } = MessageBoxIcon.Warning;
        public ValidationTrigger ValidationTrigger { get; set; }

        public ValidationSettings GetValidationSettings(Control control)
        {
            ValidationSettings s;
            if (!settings.TryGetValue(control, out s))
            {
                s = new ValidationSettings();
                settings.Add(control, s);
                control.Validating += OnValidating;
            }
            return s;
        }

        internal bool IsValid(Control control)
        {
            ValidationSettings s = settings[control];
            string text = control.Text;
            if (string.IsNullOrEmpty(text)) return !s.IsRequired;
            RangeCondition range = s.Condition as RangeCondition;
            if (range != null) return range.Matches(text);
            if (s.DataType == null) return true;
            try
            {
                Convert.ChangeType(text, s.DataType);
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        private void OnValidating(object sender, CancelEventArgs e)
        {
            Control control = (Control)sender;
            if (IsValid(control)) return;
            ValidationSettings s = settings[control];
            MessageBox.Show(s.NotificationSettings.Text ?? "Invalid value", s.NotificationSettings.Caption ?? string.Empty, MessageBoxButtons.OK, MessageBoxIcon);
            if (s.RetainFocusOnError) e.Cancel = true;
        }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }
}
