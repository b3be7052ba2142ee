using System;
using System.Linq;
using System.Windows.Forms;
using BravaVioShared;
using DevExpress.XtraEditors;
using DevExpress.XtraWizard;
using IxraVex.Forms;
using Xunit;

namespace IxraVex.Tests
{
    public class ActivationWizardTests
    {
        [Fact]
        public void OpeningShowsTrialDaysStoredSerialsAndTheUserPageOnlyInLicensedMode()
        {
            using (ActivationWizardForm wizard = Ui.OpenWizard(Ui.NewProduct("Test Open", BravaVio.LicensingMode.Licensed, true, "AAAA-1;BBBB-2")))
            {
                Assert.Equal("Test Open Activation", wizard.Text);
                Assert.Equal("You have 30 days left in your subscription.", Ui.Get<LabelControl>(wizard, "lblDaysLeft").Text);
                Assert.True(Ui.Get<LabelControl>(wizard, "lblTrialInfo").Visible);
                Assert.Equal(new object[] { "AAAA-1", "BBBB-2" }, Ui.Get<ListBoxControl>(wizard, "lstSerials").Items.Cast<object>());
                Assert.True(Ui.Get<WizardPage>(wizard, "userPage").Visible);
            }

            using (ActivationWizardForm wizard = Ui.OpenWizard(Ui.NewProduct("Test Open", BravaVio.LicensingMode.Network, false)))
            {
                Assert.False(Ui.Get<LabelControl>(wizard, "lblTrialInfo").Visible);
                Assert.Empty(Ui.Get<ListBoxControl>(wizard, "lstSerials").Items);
                Assert.False(Ui.Get<WizardPage>(wizard, "userPage").Visible);
            }
        }

        [Fact]
        public void SerialPageStaysOnABlankOrRefusedKeyAndBackNeverChecks()
        {
            using (ActivationWizardForm wizard = Ui.OpenWizard(Ui.NewProduct("Test Serial", BravaVio.LicensingMode.Licensed)))
            {
                WizardControl control = Ui.Get<WizardControl>(wizard, "wizardControl");
                Ui.Click(wizard, "Next >");
                Assert.Same(Ui.Get<WizardPage>(wizard, "serialPage"), control.SelectedPage);

                Assert.Empty(Ui.Answering(f => f.Close(), () => Ui.Click(wizard, "Next >")));
                Assert.Same(Ui.Get<WizardPage>(wizard, "serialPage"), control.SelectedPage);

                Ui.Get<TextEdit>(wizard, "txtSerial").Text = "bad-key";
                var messages = Ui.Answering(f => f.Close(), () => Ui.Click(wizard, "Next >"));
                Assert.Contains("refuses every request", Assert.Single(messages));
                Assert.Same(Ui.Get<WizardPage>(wizard, "serialPage"), control.SelectedPage);

                Ui.Click(wizard, "< Back");
                Assert.Same(Ui.Get<WelcomeWizardPage>(wizard, "welcomePage"), control.SelectedPage);
            }
        }
    }
}
