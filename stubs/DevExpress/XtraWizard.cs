// Stand-in for the DevExpress wizard control, built on Windows Forms. It shows one page at a time
// under its title, with Back, Next, Finish and Cancel buttons. Next and Back go to the next or
// previous visible page after SelectedPageChanging, which may cancel the move; Finish closes the
// form with OK unless FinishClick cancels it; Cancel closes it with Cancel.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraWizard
{
    public enum Direction { Forward, Backward }

    /// <summary>
    /// Visible tells whether the wizard stops at this page; which page shows is up to the wizard.
    /// </summary>
    public class BaseWizardPage : Panel
    {
        public new bool Visible { get; set; } = true;
    }

    public class WelcomeWizardPage : BaseWizardPage
    {
        public string IntroductionText { get; set; }
    }

    public class WizardPage : BaseWizardPage
    {
        public string DescriptionText { get; set; }
        public bool AllowNext { get; set; } = true;
        public bool AllowCancel { get; set; } = true;
    }

    public class CompletionWizardPage : BaseWizardPage
    {
        public string FinishText { get; set; }
        public string ProceedText { get; set; }
    }

    public class WizardPageCollection : List<BaseWizardPage>
    {
    }

    public class WizardPageChangingEventArgs : EventArgs
    {
        public WizardPageChangingEventArgs(BaseWizardPage prevPage, BaseWizardPage page, Direction direction)
        {
            PrevPage = prevPage;
            Page = page;
            Direction = direction;
        }

        public BaseWizardPage PrevPage { get; }
        public BaseWizardPage Page { get; set; }
        public Direction Direction { get; }
        public bool Cancel { get; set; }
    }

    public class CustomizeCommandButtonsEventArgs : EventArgs
    {
        public CustomizeCommandButtonsEventArgs(BaseWizardPage page, Button prevButton, Button nextButton, Button finishButton)
        {
            Page = page;
            PrevButton = prevButton;
            NextButton = nextButton;
            FinishButton = finishButton;
        }

        public BaseWizardPage Page { get; }
        public Button PrevButton { get; }
        public Button NextButton { get; }
        public Button FinishButton { get; }
    }

    public delegate void WizardPageChangingEventHandler(object sender, WizardPageChangingEventArgs e);

    public delegate void WizardCustomizeCommandButtonsEventHandler(object sender, CustomizeCommandButtonsEventArgs e);

    public class WizardControl : Control, ISupportInitialize
    {
        private readonly Label title = new Label { Dock = DockStyle.Top, Height = 36, Padding = new Padding(8, 0, 0, 0), TextAlign = ContentAlignment.MiddleLeft };
        private readonly Panel buttons = new Panel { Dock = DockStyle.Bottom, Height = 44 };
        private readonly Button prevButton = new Button { Text = "< Back", Anchor = AnchorStyles.Top | AnchorStyles.Right };
        private readonly Button nextButton = new Button { Text = "Next >", Anchor = AnchorStyles.Top | AnchorStyles.Right };
        private readonly Button finishButton = new Button { Text = "Finish", Anchor = AnchorStyles.Top | AnchorStyles.Right };
        private readonly Button cancelButton = new Button { Text = "Cancel", Anchor = AnchorStyles.Top | AnchorStyles.Right };
        private BaseWizardPage selectedPage;

        public WizardControl()
        {
            title.Font = new Font(title.Font, FontStyle.Bold);
            buttons.Controls.AddRange(new Control[] { prevButton, nextButton, finishButton, cancelButton });
            Controls.Add(title);
            Controls.Add(buttons);
            prevButton.Click += (sender, e) => Go(-1);
            nextButton.Click += (sender, e) => Go(1);
            finishButton.Click += (sender, e) => Finish();
            // Cancel closes the host form at once in this stub and raises no cancelable event
            // first. DevExpress instead raises CancelClick and leaves closing the form to its
            // handler.
            cancelButton.Click += (sender, e) => Close(DialogResult.Cancel);
        }

        public WizardPageCollection Pages { get; } = new WizardPageCollection();

        public event WizardPageChangingEventHandler SelectedPageChanging;
        public event CancelEventHandler FinishClick;
        public event WizardCustomizeCommandButtonsEventHandler CustomizeCommandButtons;

        /// <summary>
        /// The shown page. Setting it shows that page without raising SelectedPageChanging.
        /// </summary>
        internal BaseWizardPage SelectedPage
        {
            get { return selectedPage; }
            // This setter is internal in this stub, so only code in the stub can switch pages
            // directly. DevExpress makes SelectedPage public, and host code commonly sets it to
            // jump to a page.
            set
            {
                selectedPage = value;
                foreach (BaseWizardPage page in Pages)
                    ((Control)page).Visible = page == value;
                title.Text = value.Text;
                LayOutButtons();
            }
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            if (e.Control is BaseWizardPage)
            {
                e.Control.Dock = DockStyle.Fill;
                e.Control.TextChanged += (sender, args) => title.Text = selectedPage?.Text;
                e.Control.BringToFront();
            }
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
            SelectedPage = Pages[0];
        }

        private int NextVisible(int step)
        {
            int index = Pages.IndexOf(selectedPage) + step;
            while (index >= 0 && index < Pages.Count && !Pages[index].Visible)
                index += step;
            return index >= 0 && index < Pages.Count ? index : -1;
        }

        private void Go(int step)
        {
            int index = NextVisible(step);
            if (index < 0)
                return;
            WizardPageChangingEventArgs e = new WizardPageChangingEventArgs(selectedPage, Pages[index], step > 0 ? Direction.Forward : Direction.Backward);
            SelectedPageChanging?.Invoke(this, e);
            if (!e.Cancel)
                SelectedPage = e.Page;
        }

        private void Finish()
        {
            CancelEventArgs e = new CancelEventArgs();
            FinishClick?.Invoke(this, e);
            if (!e.Cancel)
                Close(DialogResult.OK);
        }

        private void Close(DialogResult result)
        {
            Form form = FindForm();
            form.DialogResult = result;
            form.Close();
        }

        /// <summary>
        /// Puts the buttons in their places for the shown page, then lets CustomizeCommandButtons
        /// move them. Finish stands in Next's place on the last page.
        /// </summary>
        private void LayOutButtons()
        {
            WizardPage page = selectedPage as WizardPage;
            bool last = NextVisible(1) < 0;
            int x = buttons.Width - 8;
            foreach (Button button in new[] { cancelButton, nextButton, prevButton })
            {
                x -= button.Width + 8;
                button.Location = new Point(x, 10);
            }
            finishButton.Location = nextButton.Location;
            prevButton.Enabled = NextVisible(-1) >= 0;
            nextButton.Visible = !last;
            nextButton.Enabled = page == null || page.AllowNext;
            finishButton.Visible = last;
            cancelButton.Enabled = page == null || page.AllowCancel;
            CustomizeCommandButtons?.Invoke(this, new CustomizeCommandButtonsEventArgs(selectedPage, prevButton, nextButton, finishButton));
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            if (selectedPage != null)
                LayOutButtons();
        }
    }
}
