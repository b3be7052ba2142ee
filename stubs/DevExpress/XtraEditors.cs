// Stand-in for the DevExpress editors that the two forms use, each built on its Windows Forms
// counterpart: labels, a hyperlink label, a text box, a list box, a group box, a button and a
// pick-only combo box.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    public enum LabelAutoSizeMode { Default, None, Horizontal, Vertical }

    public class AppearanceOptions
    {
        private readonly AppearanceObject owner;
        private bool useFont;

        public AppearanceOptions(AppearanceObject owner)
        {
            this.owner = owner;
        }

        public bool UseFont
        {
            get { return useFont; }
            set { useFont = value; owner.Apply(); }
        }
    }

    /// <summary>
    /// The font applies to the owner once UseFont is set, whichever is set first.
    /// </summary>
    public class AppearanceObject
    {
        private readonly Control owner;
        private Font font;

        public AppearanceObject(Control owner)
        {
            this.owner = owner;
            Options = new AppearanceOptions(this);
        }

        public AppearanceOptions Options { get; }

        public Font Font
        {
            get { return font; }
            set { font = value; Apply(); }
        }

        internal void Apply()
        {
            if (Options.UseFont && font != null)
                owner.Font = font;
        }
    }

    /// <summary>
    /// Sizes itself to its text, except that Vertical and None keep the width set.
    /// </summary>
    public class LabelControl : Label
    {
        private LabelAutoSizeMode autoSizeMode;

        public LabelControl()
        {
            Appearance = new AppearanceObject(this);
            AutoSize = true;
        }

        public AppearanceObject Appearance { get; }

        public LabelAutoSizeMode AutoSizeMode
        {
            get { return autoSizeMode; }
            set { autoSizeMode = value; AutoSize = value == LabelAutoSizeMode.Default || value == LabelAutoSizeMode.Horizontal; }
        }
    }

    public class HyperlinkLabelControl : LabelControl
    {
        public HyperlinkLabelControl()
        {
            ForeColor = Color.Blue;
            // This control has no HyperlinkClick event, unlike the DevExpress
            // HyperlinkLabelControl, so a click arrives only through Label's Click.
            Font = new Font(Font, FontStyle.Underline);
        }
    }

    public class TextEdit : TextBox
    {
        public TextEdit()
        {
            Properties = new RepositoryItemTextEdit(this);
        }

        public RepositoryItemTextEdit Properties { get; }
        public object MenuManager { get; set; }

        /// <summary>
        /// Text set in code follows the character casing, as typed text does.
        /// </summary>
        public override string Text
        {
            get { return base.Text; }
            set { base.Text = CharacterCasing == CharacterCasing.Upper ? value?.ToUpper() : CharacterCasing == CharacterCasing.Lower ? value?.ToLower() : value; }
        }
    }

    public class ListBoxControl : ListBox, ISupportInitialize
    {
        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }

    public class GroupControl : GroupBox, ISupportInitialize
    {
        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }

    public class ImageOptions
    {
        private readonly ButtonBase owner;

        public ImageOptions(ButtonBase owner)
        {
            this.owner = owner;
        }

        public Image Image
        {
            get { return owner.Image; }
            set { owner.Image = value; }
        }
    }

    /// <summary>
    /// In this stub SimpleButton derives from the Windows Forms Button, which is how Ui.Click finds
    /// it; the DevExpress SimpleButton is not a Button.
    /// </summary>
    public class SimpleButton : Button
    {
        public SimpleButton()
        {
            ImageOptions = new ImageOptions(this);
            TextImageRelation = TextImageRelation.ImageBeforeText;
        }

        public ImageOptions ImageOptions { get; }
    }

    public class ComboBoxEdit : ComboBox
    {
        public ComboBoxEdit()
        {
            Properties = new RepositoryItemComboBox(this);
        }

        public RepositoryItemComboBox Properties { get; }
        public object MenuManager { get; set; }
    }
}

namespace DevExpress.XtraEditors.Controls
{
    public enum ButtonPredefines { Glyph, Combo }

    public enum TextEditStyles { Standard, DisableTextEditor, HideTextEditor }

    public class EditorButton
    {
        public EditorButton(ButtonPredefines kind)
        {
            Kind = kind;
        }

        public ButtonPredefines Kind { get; }
    }

    public class EditorButtonCollection : System.Collections.Generic.List<EditorButton>
    {
    }
}

namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemTextEdit : ISupportInitialize
    {
        private readonly TextBox owner;

        public RepositoryItemTextEdit(TextBox owner)
        {
            this.owner = owner;
        }

        public CharacterCasing CharacterCasing
        {
            get { return owner.CharacterCasing; }
            set { owner.CharacterCasing = value; owner.Text = owner.Text; }
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }

    /// <summary>
    /// DisableTextEditor leaves the box pick-only; Sorted sorts the items by their shown text.
    /// </summary>
    public class RepositoryItemComboBox : ISupportInitialize
    {
        private readonly ComboBox owner;

        public RepositoryItemComboBox(ComboBox owner)
        {
            this.owner = owner;
        }

        public ComboBox.ObjectCollection Items => owner.Items;
        /// <summary>
        /// In this stub the editor buttons are only collected and never drawn or read, while
        /// DevExpress shows them in the edit box.
        /// </summary>
        public EditorButtonCollection Buttons { get; } = new EditorButtonCollection();

        public bool Sorted
        {
            get { return owner.Sorted; }
            set { owner.Sorted = value; }
        }

        public TextEditStyles TextEditStyle
        {
            get { return owner.DropDownStyle == ComboBoxStyle.DropDownList ? TextEditStyles.DisableTextEditor : TextEditStyles.Standard; }
            set { owner.DropDownStyle = value == TextEditStyles.DisableTextEditor ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown; }
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }
}
