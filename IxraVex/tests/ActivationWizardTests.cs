/*
 * Drives ActivationWizardForm end to end through the Ui helpers. Each test builds a product with
 * Ui.NewProduct, which first wipes that product's registry key, then opens the wizard over the
 * example Host. It clicks buttons by caption and answers every modal box through Ui.Answering,
 * whose returned texts the asserts check. The first tests walk the welcome and serial pages. The
 * rest start from BehindTheCheck, which plants LicensingData in the private LicenseData field and
 * jumps past the serial check, so seats can be added, removed and finished against a known count.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BravaVioShared;
using DevExpress.XtraEditors;
using DevExpress.XtraWizard;
using IxraVex.Classes;
using IxraVex.Forms;
using DevExpress.XtraGrid;
using Xunit;

namespace IxraVex.Tests
{
    /// <summary>
    /// Tests must run one at a time, which Ui's assembly attribute ensures: they share the product
    /// registry keys, the temp files and Application.OpenForms, which Answering scans for new modal
    /// forms.
    /// </summary>
    public class ActivationWizardTests
    {
        [Fact]
        public void OpeningShowsTrialDaysStoredSerialsAndTheUserPageOnlyInLicensedMode()
        {
            // The serials "AAAA-1;BBBB-2" are written under HKCU\Software\TestOpen before the
            // wizard opens, and the list below expects them split at the semicolon into two items.
            using (ActivationWizardForm wizard = Ui.OpenWizard(Ui.NewProduct("Test Open", BravaVio.LicensingMode.Licensed, true, "AAAA-1;BBBB-2")))
            {
                Assert.Equal("Test Open Activation", wizard.Text);
                // The 30 is the trial-days argument that Ui.NewProduct gives every product.
                Assert.Equal("You have 30 days left in your subscription.", Ui.Get<LabelControl>(wizard, "lblDaysLeft").Text);
                Assert.True(Ui.Get<LabelControl>(wizard, "lblTrialInfo").Visible);
                Assert.Equal(new object[] { "AAAA-1", "BBBB-2" }, Ui.Get<ListBoxControl>(wizard, "lstSerials").Items.Cast<object>());
                Assert.True(Ui.Get<WizardPage>(wizard, "userPage").Visible);
            }

            // The product name is the same, so NewProduct deletes the key holding the stored
            // serials and, given no serials, writes none; that is why the list is empty here.
            using (ActivationWizardForm wizard = Ui.OpenWizard(Ui.NewProduct("Test Open", BravaVio.LicensingMode.Network, false)))
            {
                // In Network mode with trial off, both the trial note and the user page are
                // hidden.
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
                // This click runs outside Answering, where any modal box would block it, so
                // reaching the serial page shows the first Next opens no box.
                Ui.Click(wizard, "Next >");
                Assert.Same(Ui.Get<WizardPage>(wizard, "serialPage"), control.SelectedPage);

                // With txtSerial empty, Answering returns no texts, so no box opened, and the page
                // does not change.
                Assert.Empty(Ui.Answering(f => f.Close(), () => Ui.Click(wizard, "Next >")));
                Assert.Same(Ui.Get<WizardPage>(wizard, "serialPage"), control.SelectedPage);

                // A typed key is checked: exactly one box is expected, and its text must contain
                // the phrase below, so the result depends on the server named by LICENCE_SERVER.
                Ui.Get<TextEdit>(wizard, "txtSerial").Text = "bad-key";
                var messages = Ui.Answering(f => f.Close(), () => Ui.Click(wizard, "Next >"));
                Assert.Contains("refuses every request", Assert.Single(messages));
                Assert.Same(Ui.Get<WizardPage>(wizard, "serialPage"), control.SelectedPage);

                // Back is clicked without Answering, so reaching the welcome page shows it moves
                // without checking the key or opening a box.
                Ui.Click(wizard, "< Back");
                Assert.Same(Ui.Get<WelcomeWizardPage>(wizard, "welcomePage"), control.SelectedPage);
            }
        }

        [Fact]
        public void ALoadFailureShowsAMessageAndCloses()
        {
            // wizard is assigned inside the action so it can still be inspected after Answering
            // returns.
            ActivationWizardForm wizard = null;
            // A null product makes opening fail: one box is shown and closed by the answer, and
            // the wizard ends hidden.
            Assert.Single(Ui.Answering(f => f.Close(), () => wizard = Ui.OpenWizard(null)));
            Assert.False(wizard.Visible);
        }

        [Fact]
        public void ProductLinkOpensTheProductUrl()
        {
            // The product URL is the path of a shell script that touches a marker file, so opening
            // the link can be seen without a browser; this needs /bin/sh and chmod.
            string marker = Path.Combine(Path.GetTempPath(), "product-opened");
            string opener = Path.Combine(Path.GetTempPath(), "open-product");
            // The marker is removed first so that a file left by an earlier run cannot pass the
            // test.
            File.Delete(marker);
            File.WriteAllText(opener, "#!/bin/sh\ntouch " + marker + "\n");
            Process.Start("chmod", "+x " + opener).WaitForExit();
            using (ActivationWizardForm wizard = Ui.OpenWizard(Ui.NewProduct("Test Link", BravaVio.LicensingMode.Licensed), opener))
            {
                Ui.Raise(Ui.Get<HyperlinkLabelControl>(wizard, "lnkProduct"), "OnClick");
                // The opener runs as a separate process, so the marker is polled up to 50 times at
                // 100 ms, five seconds in all.
                for (int i = 0; i < 50 && !File.Exists(marker); i++)
                    System.Threading.Thread.Sleep(100);
                Assert.True(File.Exists(marker));
            }
        }

        [Fact]
        public void DoubleClickingAStoredSerialCopiesItUpperCased()
        {
            using (ActivationWizardForm wizard = Ui.OpenWizard(Ui.NewProduct("Test Copy", BravaVio.LicensingMode.Licensed, true, "abcd-1;efgh-2")))
            {
                ListBoxControl serials = Ui.Get<ListBoxControl>(wizard, "lstSerials");
                serials.SelectedIndex = 1;
                Ui.Raise(serials, "OnDoubleClick");
                // Index 1 holds "efgh-2". The upper case may come from the wizard or from
                // txtSerial, because TextEdit applies CharacterCasing to text set in code; the
                // test does not tell which.
                Assert.Equal("EFGH-2", Ui.Get<TextEdit>(wizard, "txtSerial").Text);
            }
        }

        /// <summary>
        /// Begins behind the licence check: the wizard holds licensing data as the licence server
        /// would have answered for the key typed, filled in as CheckSerial fills it, on the page
        /// that follows the serial page.
        /// </summary>
        private static ActivationWizardForm BehindTheCheck(BravaVio.LicensingMode mode, int licences, params BravaVio.LicensedObject[] seats)
        {
            ActivationWizardForm wizard = Ui.OpenWizard(Ui.NewProduct("Test Seats", mode));
            // GOOD-KEY is the SerialNumber that seats added later carry.
            Ui.Get<TextEdit>(wizard, "txtSerial").Text = "GOOD-KEY";
            // Plants what the check would leave: the given mode, licence count, a 365-day duration
            // and the seats as a new list.
            typeof(ActivationWizardForm).GetField("LicenseData", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(wizard, new BravaVio.LicensingData { Type = mode, NumberOfLicenses = licences, LicenseDuration = TimeSpan.FromDays(365), LicensedObjects = seats.ToList() });
            // Only Licensed mode has a user page, so only then do the two private refresh methods
            // fill its labels and grid from the planted data.
            if (mode == BravaVio.LicensingMode.Licensed)
            {
                Ui.Call(wizard, "RefreshAllowedUsers");
                Ui.Call(wizard, "RefreshLicensedObjects");
            }
            // Selecting the page directly skips the Next handler, and with it the licence check.
            Ui.Get<WizardControl>(wizard, "wizardControl").SelectedPage = Ui.Get<BaseWizardPage>(wizard, mode == BravaVio.LicensingMode.Licensed ? "userPage" : "completionPage");
            Application.DoEvents();
            return wizard;
        }

        private static BravaVio.LicensedObject Seat(string name, string database, bool disabled = false)
        {
            // ID is the name upper-cased, so "ann" gives ANN; disabled sets ForceDisable.
            return new BravaVio.LicensedObject { Type = BravaVio.LicensedObjectType.User, ID = name.ToUpper(), Name = name, DBName = database, ForceDisable = disabled };
        }

        private static BravaVio.LicensingData Data(ActivationWizardForm wizard)
        {
            // Reads the wizard's own LicensingData, so changes made through it, such as
            // NumberOfLicenses below, act on the wizard.
            return Ui.Get<BravaVio.LicensingData>(wizard, "LicenseData");
        }

        /// <summary>
        /// Answer for Answering: a message box or any other form is simply closed, while the
        /// AddUserForm gets the named user picked and S3362 pressed. First throws if the host has
        /// no such user.
        /// </summary>
        private static void Pick(Form dialog, string username)
        {
            AddUserForm addUser = dialog as AddUserForm;
            if (addUser == null)
            {
                dialog.Close();
                return;
            }
            addUser.cbUser.SelectedItem = addUser.cbUser.Properties.Items.Cast<User>().First(u => u.Username == username);
            Ui.Click(addUser, "S3362");
        }

        [Fact]
        public void UserPageShowsSeatCountsDurationAndGridWithFinish()
        {
            using (ActivationWizardForm wizard = BehindTheCheck(BravaVio.LicensingMode.Licensed, 5, Seat("ann", "EXAMPLEDB"), Seat("bob", "OTHERDB", true)))
            {
                // Used is 1 of two seats. The next test counts a seat on OTHERDB, so bob is left
                // out for ForceDisable, while the grid still lists both.
                Assert.Equal("1", Ui.Get<LabelControl>(wizard, "lblUsed").Text);
                Assert.Equal("5", Ui.Get<LabelControl>(wizard, "lblTotal").Text);
                Assert.Equal("365S290days", Ui.Get<LabelControl>(wizard, "lblDuration").Text);
                Assert.Equal(2, Ui.Get<GridControl>(wizard, "gridUsers").Rows.Count);
                // On the user page Finish shows and Next is not enabled, so this page is the last
                // one in Licensed mode.
                Assert.Contains(Ui.Descendants(wizard).OfType<Button>(), b => b.Text == "Finish" && b.Visible);
                Assert.DoesNotContain(Ui.Descendants(wizard).OfType<Button>(), b => b.Text == "Next >" && b.Enabled);
            }
        }

        [Fact]
        public void AddingAUserTakesASeatOnTheHostsDatabaseOnceAndNeedsAFreeSeat()
        {
            using (ActivationWizardForm wizard = BehindTheCheck(BravaVio.LicensingMode.Licensed, 2, Seat("ann", "OTHERDB")))
            {
                // One form opens and mia is added: host id u2 appears as U2, the database is the
                // host's EXAMPLEDB and the serial is the typed key.
                Assert.Single(Ui.Answering(f => Pick(f, "mia"), () => Ui.Click(wizard, "S2680")));
                BravaVio.LicensedObject seat = Data(wizard).LicensedObjects.Last();
                Assert.Equal(new[] { "mia", "U2", "EXAMPLEDB", "GOOD-KEY" }, new[] { seat.Name, seat.ID, seat.DBName, seat.SerialNumber });
                Assert.Equal("2", Ui.Get<LabelControl>(wizard, "lblUsed").Text);
                Assert.Equal(2, Ui.Get<GridControl>(wizard, "gridUsers").Rows.Count);

                // A third licence rules out a full count as the reason; the duplicate message is
                // the last text, after the dialog's own, and the count stays at 2.
                Data(wizard).NumberOfLicenses = 3;
                var texts = Ui.Answering(f => Pick(f, "mia"), () => Ui.Click(wizard, "S2680"));
                Assert.Equal("The user mia has already been activated for the database EXAMPLEDB.", texts.Last());
                Assert.Equal(2, Data(wizard).LicensedObjects.Count);

                Data(wizard).NumberOfLicenses = 2;
                // With both licences taken, a single box appears and zoe gets no seat.
                Assert.Single(Ui.Answering(f => Pick(f, "zoe"), () => Ui.Click(wizard, "S2680")));
                Assert.Equal(2, Data(wizard).LicensedObjects.Count);
            }
        }

        [Fact]
        public void DeletingTheFocusedUserAsksFirstAndRefreshesCounts()
        {
            using (ActivationWizardForm wizard = BehindTheCheck(BravaVio.LicensingMode.Licensed, 5, Seat("ann", "EXAMPLEDB"), Seat("bob", "EXAMPLEDB")))
            {
                GridControl grid = Ui.Get<GridControl>(wizard, "gridUsers");
                // Focuses bob's row, which S2578 acts on.
                grid.CurrentCell = grid.Rows[1].Cells[0];
                // Setting DialogResult on a modal form closes it with that result; No keeps both
                // seats.
                var texts = Ui.Answering(f => f.DialogResult = DialogResult.No, () => Ui.Click(wizard, "S2578"));
                Assert.Equal("Do you really wish to remove the user bob?", Assert.Single(texts));
                Assert.Equal(2, Data(wizard).LicensedObjects.Count);

                // Yes removes bob, and Used and the grid follow at once.
                Ui.Answering(f => f.DialogResult = DialogResult.Yes, () => Ui.Click(wizard, "S2578"));
                Assert.Equal("ann", Assert.Single(Data(wizard).LicensedObjects).Name);
                Assert.Equal("1", Ui.Get<LabelControl>(wizard, "lblUsed").Text);
                Assert.Equal(1, grid.Rows.Count);
            }
        }

        [Fact]
        public void FinishRefusedByTheLicenceServerKeepsTheWizardOpen()
        {
            using (ActivationWizardForm wizard = BehindTheCheck(BravaVio.LicensingMode.Licensed, 5, Seat("ann", "EXAMPLEDB")))
            {
                var texts = Ui.Answering(f => f.Close(), () => Ui.Click(wizard, "Finish"));
                Assert.Equal("The license could not be activated.", Assert.Single(texts));
                Assert.True(wizard.Visible);
                // A default DateTime has year 1, and BehindTheCheck sets no InstallDate, so a date
                // is expected after the refused Finish.
                Assert.NotEqual(1, Data(wizard).InstallDate.Year);
            }
        }

        [Fact]
        public void NetworkFinishAddsThisMachineAsASeatOnce()
        {
            using (ActivationWizardForm wizard = BehindTheCheck(BravaVio.LicensingMode.Network, 3))
            {
                Assert.Single(Ui.Answering(f => f.Close(), () => Ui.Click(wizard, "Finish")));
                // A second Finish shows one box again but adds no second seat: one Network seat
                // remains for this machine's upper-cased name with the typed key.
                Assert.Single(Ui.Answering(f => f.Close(), () => Ui.Click(wizard, "Finish")));
                BravaVio.LicensedObject seat = Assert.Single(Data(wizard).LicensedObjects);
                Assert.Equal(new object[] { BravaVio.LicensedObjectType.Network, Environment.MachineName.ToUpper(), "GOOD-KEY" }, new object[] { seat.Type, seat.ID, seat.SerialNumber });
                Assert.True(wizard.Visible);
            }
        }
    }
}
