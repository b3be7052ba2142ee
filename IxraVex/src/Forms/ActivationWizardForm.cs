/*
 * Runs a licence activation wizard for the product held in a BravaVio instance. On load, the
 * welcome page shows the licence or trial days left and lists the stored serials, and pages are
 * hidden so that the route depends on the licensing mode. Moving forward from the serial page
 * validates the entered key through CheckSerial, which fills LicenseData, the state that every
 * later step shares. In Licensed mode, the user page edits the seat list in LicenseData, reading
 * user and database names by reflection from the object passed in as XtraTabFormReference. Finish
 * hands LicenseData to RegisterSerial, and a failure keeps the wizard open.
 */
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraWizard;
using BravaVioShared;
using IxraVex.Classes;
using IxraVex.Enums;
using IxraVex.Forms;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Linq;
using System.Windows.Forms;
using DevExpress.LookAndFeel;
using System.Data;
using DevExpress.XtraBars;
using DevExpress.Utils.Behaviors;

namespace IxraVex.Forms
{
    /// <summary>
    /// A ribbon form holding a four-page wizard. The visible route is rebuilt at run time by the
    /// Load and page-changing handlers rather than fixed by the designer settings.
    /// </summary>
    public class ActivationWizardForm : RibbonForm
    {
        #region Vars
        /// <summary>
        /// The licensing object that every step queries and updates; it is readonly, so the form
        /// never replaces it after construction.
        /// </summary>
        private readonly BravaVio BravaVio;
        /// <summary>
        /// Chooses the window icon in Load and is passed on to AddUserForm.
        /// </summary>
        private readonly UIType UIType;
        /// <summary>
        /// Shown as the link text and passed to Process.Start when the link is clicked.
        /// </summary>
        private readonly string productURL;
        /// <summary>
        /// Null until CheckSerial succeeds. The user page handlers and FinishClick all read it, so
        /// they depend on the serial page having been passed first.
        /// </summary>
        private BravaVio.LicensingData LicenseData;
        /// <summary>
        /// Used only through reflection, for the database name and the existing user list; its type
        /// is never checked.
        /// </summary>
        private object XtraTabFormReference;
        /// <summary>
        /// Caption for every message box. It is assigned in Load, so it is still null if Load fails
        /// before that assignment.
        /// </summary>
        private string APP_NAME;
        #endregion

        #region Controls
        private System.ComponentModel.IContainer components;
        private DevExpress.XtraWizard.WizardControl wizardControl;
        private DevExpress.XtraWizard.WelcomeWizardPage welcomePage;
        private DevExpress.XtraWizard.WizardPage serialPage;
        private DevExpress.XtraWizard.CompletionWizardPage completionPage;
        private DevExpress.XtraBars.Ribbon.RibbonControl ribbonControl;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage;
        private DevExpress.XtraEditors.LabelControl lblWelcome;
        private DevExpress.XtraEditors.LabelControl lblTrialInfo;
        private DevExpress.XtraEditors.LabelControl lblDaysLeft;
        private DevExpress.XtraEditors.LabelControl lblPurchase;
        private DevExpress.XtraEditors.HyperlinkLabelControl lnkProduct;
        private DevExpress.Utils.Behaviors.BehaviorManager behaviorManager;
        private DevExpress.XtraEditors.TextEdit txtSerial;
        private DevExpress.XtraEditors.LabelControl lblSerial;
        private DevExpress.XtraEditors.LabelControl lblSerialNote;
        private DevExpress.XtraWizard.WizardPage userPage;
        private DevExpress.XtraEditors.LabelControl lblUsers;
        private DevExpress.XtraGrid.GridControl gridUsers;
        private DevExpress.XtraGrid.Views.Grid.GridView grvSerial;
        private DevExpress.XtraEditors.LabelControl lblUsedCaption;
        private DevExpress.XtraEditors.LabelControl lblTotalCaption;
        private DevExpress.XtraEditors.SimpleButton btnDelete;
        private DevExpress.XtraEditors.SimpleButton btnAddUser;
        private DevExpress.XtraEditors.LabelControl lblDurationCaption;
        private DevExpress.XtraEditors.LabelControl lblDuration;
        private DevExpress.XtraEditors.LabelControl lblTotal;
        private DevExpress.XtraEditors.LabelControl lblUsed;
        private DevExpress.XtraEditors.GroupControl grpSerials;
        private DevExpress.XtraEditors.ListBoxControl lstSerials;
        private DevExpress.XtraEditors.LabelControl lblVersion;
        private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel;
        #endregion

        /// <summary>
        /// The arguments are stored before InitializeComponent runs. Nothing reads them until the
        /// Load handler, which InitializeComponent wires to the form.
        /// </summary>
        public ActivationWizardForm(BravaVio bravaVio, UIType uiType, string productURL, object xtraTabFormReference)
        {
            BravaVio = bravaVio;
            UIType = uiType;
            this.productURL = productURL;
            XtraTabFormReference = xtraTabFormReference;
            InitializeComponent();
        }

        #region Forms Events
        /// <summary>
        /// The order matters. LoadStrings runs first so the texts are in place, APP_NAME is built
        /// before the labels are filled, and page visibility is set last.
        /// </summary>
        private void ActivationWizard_Load(object sender, System.EventArgs e) // called when the form is loaded. Checks the license info and displays the welcome screen
        {
            int page;
            BaseWizardPage wizardPage;

            try
            {
                LoadStrings();

                // The caption joins the product name, two resource strings around a localized
                // text, and the version.
                APP_NAME = BravaVio.ProductName + GetStringResource(76) + (string)LocalizedResources.ResourceStrings.GetText() + GetStringResource(104) +
                    BravaVio.Version;

                lblVersion.Text = APP_NAME;

                // Only Standard and Keystroke UI types change the icon. Any other type keeps the
                // default icon.
                if (UIType == UIType.Standard)
                    this.Icon = (System.Drawing.Icon)LocalizedResources.ResourceStrings.GetFirstIcon();
                else if (UIType == UIType.Keystroke)
                    this.Icon = (System.Drawing.Icon)LocalizedResources.ResourceStrings.GetSecondIcon();

                // When the product is licensed, the label shows licence days left. Otherwise it
                // shows trial days left with the same format string. The trial note appears only
                // when trials are allowed.
                if (BravaVio.IsLicensed())
                {
                    lblTrialInfo.Visible = false;
                    lblDaysLeft.Text = string.Format(BravaVioShared.Strings.ActivationWizardForm_ActivationWizard_Load_You_have__0__days_left_in_your_subscription_, BravaVio.LicenseDaysLeft);
                }
                else
                {
                    lblTrialInfo.Visible = BravaVio.AllowTrial;
                    lblDaysLeft.Text = string.Format(BravaVioShared.Strings.ActivationWizardForm_ActivationWizard_Load_You_have__0__days_left_in_your_subscription_, BravaVio.TrialDaysLeft);
                }

                // Any exception from LoadSerials lands in the catch below and closes the form.
                LoadSerials();

                for (page = 0; page < wizardControl.Pages.Count; page++)
                {
                    wizardPage = wizardControl.Pages[page];
                    // Pages are ordered welcome, serial, user, completion, so this hides only the
                    // user page: every page from index 2 on except the last one. The user page
                    // comes back below only in Licensed mode.
                    if (page >= 2 && page != wizardControl.Pages.Count - 1)
                        wizardPage.Visible = false;
                }

                if (BravaVio.Mode == BravaVio.LicensingMode.Licensed)
                    userPage.Visible = true;
            }
            catch (Exception ex)
            {
                // Any load failure is shown in full, and the form is closed before the user can
                // act.
                MessageBox.Show(BravaVioShared.Strings.ActivationWizardForm_ActivationWizard_Load_ + ex.ToString(), APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Hand); // control exceptions with a generic message

                Close(); // and cancel the operation
            }
        }

        /// <summary>
        /// Fills the stored-serial list that lstSerials_DoubleClick copies from.
        /// </summary>
        private void LoadSerials()
        {
            string[] curLines;

            // A null or empty serial leaves the list as it is. Stored serials are separated by ';'
            // and empty entries are dropped.
            if (string.IsNullOrEmpty(BravaVio.Serial))
                return;

            // For example, "A1;;B2;" yields two items, A1 and B2.
            curLines = BravaVio.Serial.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);

            // Clearing first keeps a second call from adding the same serials twice.
            lstSerials.Items.Clear();
            lstSerials.Items.AddRange(curLines);
        }

        /// <summary>
        /// Resource failures here are swallowed, so the designer texts stay in place rather than
        /// aborting the load.
        /// </summary>
        private void LoadStrings()
        {
            try
            {
                // The format strings come from the shared Strings class, with the product name
                // filled into placeholder 0.
                this.Text = string.Format(BravaVioShared.Strings.ActivationWizard_ActivationWizard_Load__0__Activation, BravaVio.ProductName);
                welcomePage.Text = BravaVio.ProductName;
                lblWelcome.Text = string.Format(BravaVioShared.Strings.ActivationWizardForm_ActivationWizard_Load_Welcome_to_the__0__activation_wizard_, BravaVio.ProductName);
                lblPurchase.Text = BravaVioShared.Strings.ActivationWizardForm_ActivationWizard_Load_To_purchase_a_new_or_additional_licenses__please_visit_our_web_site_using_the_link_below_;
                // The link text is the URL itself, the same string that lnkProduct_Click opens.
                lnkProduct.Text = productURL;
                serialPage.Text = BravaVioShared.Strings.ActivationWizardForm_LoadStrings_Serial_Activation;
                lblSerialNote.Text = BravaVioShared.Strings.ActivationWizardForm_LoadStrings_EnterSerialNote;
                userPage.Text = BravaVioShared.Strings.ActivationWizardForm_LoadStrings_User_Selection;
            }
            catch (Exception)
            {
            }
        }

        private void lnkProduct_Click(object sender, EventArgs e)
        {
            // The stored URL, not the label text, is what gets passed to Process.Start.
            Process.Start(productURL);
        }

        private void lstSerials_DoubleClick(object sender, EventArgs e)
        {
            // Double-clicking a stored serial copies it into the entry box. The box upper-cases
            // input.
            if (lstSerials.SelectedIndex >= 0)
                txtSerial.Text = lstSerials.SelectedItem.ToString();
        }

        /// <summary>
        /// On the user page, Finish takes the place of Next. Next moves to where Back was, and Back
        /// shifts left by its own width.
        /// </summary>
        private void wizardControl_CustomizeCommandButtons(object sender, CustomizeCommandButtonsEventArgs e)
        {
            // Every other page keeps the wizard's default button layout.
            if (e.Page != userPage)
                return;

            e.FinishButton.Visible = true;
            e.FinishButton.Location = e.NextButton.Location;
            e.NextButton.Location = e.PrevButton.Location;
            // For example, Back at X 500 and 75 wide moves to X 425. Next takes Back's old slot,
            // and Finish takes Next's old slot.
            e.PrevButton.Location = new System.Drawing.Point(e.PrevButton.Location.X - e.PrevButton.Size.Width, e.PrevButton.Location.Y);
        }

        /// <summary>
        /// Runs before each page change and can veto it through e.Cancel. It also reshapes which
        /// pages are visible.
        /// </summary>
        private void wizardControl_SelectedPageChanging(object sender, WizardPageChangingEventArgs e)
        {
            #region route forward
            // Leaving the welcome page forward resets the route. Every WizardPage other than the
            // serial page is hidden. Pages that are not WizardPage instances keep their current
            // visibility.
            if (e.PrevPage == welcomePage && e.Direction == Direction.Forward)
            {
                foreach (object panel in wizardControl.Pages)
                {
                    WizardPage wizardPage = panel as WizardPage;
                    if (wizardPage != null && wizardPage != serialPage)
                        wizardPage.Visible = false;
                }
            }

            // The licensing mode picks the page after the serial page. Licensed mode goes to user
            // seat assignment, and Network and Enterprise modes go to completion. This runs on
            // every page change, not only when moving forward.
            if (BravaVio.Mode == BravaVio.LicensingMode.Licensed)
                userPage.Visible = true;
            else if (BravaVio.Mode == BravaVio.LicensingMode.Network)
                completionPage.Visible = true;
            else if (BravaVio.Mode == BravaVio.LicensingMode.Enterprise)
                completionPage.Visible = true;

            // Moving forward from the serial page is blocked on blank input or when CheckSerial
            // fails. Moving backward never validates.
            if (e.PrevPage == serialPage && e.Direction == Direction.Forward)
            {
                // Trimming makes whitespace-only input count as blank. No message is shown in that
                // case.
                if (txtSerial.Text.Trim() == "")
                {
                    e.Cancel = true; // nothing entered, stay on the page
                    return;
                }

                // CheckSerial shows its own messages, so this only cancels the move.
                if (!CheckSerial())
                    e.Cancel = true;
            }
            #endregion
        }

        /// <summary>
        /// Checks the entered code and loads LicenseData for it. Returns false and shows a message
        /// on any failure. A renewal code is applied and the current licence data is reloaded in
        /// its place. In Licensed mode, the seat counts and user grid on the user page are also
        /// filled.
        /// </summary>
        private bool CheckSerial()
        {
            // Set to true once the lookup returns, and cleared by the Network seat check or by the
            // catch.
            bool valid = false;

            #region Check serial
            try
            {
                // Leading and trailing spaces are removed before the lookup. Any exception raised
                // here goes to the catch below.
                LicenseData = BravaVio.GetLicensingDataForSerial(txtSerial.Text.Trim()); // check the serial entered
                valid = true;

                // Network mode also needs at least one free seat, because Finish adds this machine
                // as a seat.
                if (BravaVio.Mode == BravaVio.LicensingMode.Network)
                {
                    // Counts against the data just returned for this key, so seats already taken
                    // under it are included.
                    if (GetAvailableLicenses() > 0)
                        valid = true;
                    else
                    {
                        // The resource text is a format string with the entered serial as
                        // placeholder 0.
                        MessageBox.Show(String.Format(GetStringResource(116), txtSerial.Text), APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        valid = false;
                    }
                }
            }
            catch (Exception ex)
            {
                // The exception message is upper-cased before the substring check, so the text
                // from resource 244 must be stored in upper case to match.
                if (ex.Message.ToUpper().Contains(GetStringResource(244))) // take the diplomatic route
                    MessageBox.Show(String.Format(BravaVioShared.Strings.ActivationWizardForm_CheckSerial_The_license_key__0__appears_to_be_invalid__Please_try_again_, txtSerial.Text), APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                else // some other error - yep we're technical
                    MessageBox.Show(String.Format(BravaVioShared.Strings.ActivationWizardForm_CheckSerial_, txtSerial.Text) + ex.Message, APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                valid = false;
            }

            if (!valid)
                return false;

            // A lookup that returns null without throwing still counts as an invalid key.
            if (LicenseData == null)
            {
                MessageBox.Show(String.Format(BravaVioShared.Strings.ActivationWizardForm_CheckSerial_The_license_key__0__appears_to_be_invalid__Please_try_again_, txtSerial.Text), APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }

            if (LicenseData.Type == BravaVio.LicensingMode.Renewal)
            {
                // If the renewal code is rejected, LicenseData stays as the renewal's own data and
                // validation continues with it.
                if (BravaVio.ApplyRenewalCode(txtSerial.Text.Trim()))
                {
                    // The refresh comes before GetLicensingData, so LicenseData is read after the
                    // renewal has been applied.
                    BravaVio.RefreshLicensingData(true); // refresh
                    LicenseData = BravaVio.GetLicensingData();
                }
            }

            // A year of 1900 is treated as an unset date and replaced with the current time.
            if (LicenseData.InstallDate.Year == 1900)
                LicenseData.InstallDate = DateTimeOffset.Now;

            if (LicenseData.LastVerificationDate.Year == 1900)
                LicenseData.LastVerificationDate = DateTimeOffset.Now;

            // The user page is filled only in Licensed mode, because it is shown only in that
            // mode.
            if (BravaVio.Mode == BravaVio.LicensingMode.Licensed)
            {
                // The counts are filled first, then the grid. Both read the LicenseData settled
                // above.
                RefreshAllowedUsers();
                RefreshLicensedObjects();
            }
            #endregion

            // valid is true on every path that reaches this point.
            return valid;
        }

        private void RefreshAllowedUsers()
        {
            // Used seats equal the total minus the free seats, which is the number of objects not
            // force-disabled. For example, 5 licences with 3 objects, one of them disabled, give 2
            // used and 5 total.
            lblUsed.Text = (LicenseData.NumberOfLicenses - GetAvailableLicenses()).ToString();
            lblTotal.Text = LicenseData.NumberOfLicenses.ToString();
            // Only the whole-day part of LicenseDuration is shown, followed by resource 290 and
            // the localized word for days.
            lblDuration.Text = LicenseData.LicenseDuration.Days + GetStringResource(290) + BravaVioShared.Strings.ActivationWizardForm_RefreshAllowedUsers_days;
        }

        /// <summary>
        /// Rebuilds the grid from LicensedObjects in list order. btnDelete relies on grid row N
        /// being list item N. Sorting is turned off in the view so that mapping holds.
        /// </summary>
        private void RefreshLicensedObjects()
        {
            // A fresh table is built on each call, with columns keyed by resource strings.
            // btnDelete reads column 0 as the user name.
            DataTable table = new DataTable();
            DataRow row;

            table.Columns.Add(GetStringResource(296));
            table.Columns.Add(GetStringResource(308));
            // Columns.Add returns the new column, so its caption is set here without changing the
            // key used in the loop.
            table.Columns.Add(GetStringResource(316)).Caption = GetStringResource(332);

            // Rows are added in list order, which is what keeps row handle N matched to list item
            // N.
            for (int i = 0; i < LicenseData.LicensedObjects.Count; i++)
            {
                row = table.NewRow();
                row[GetStringResource(296)] = LicenseData.LicensedObjects[i].Name;
                row[GetStringResource(308)] = LicenseData.LicensedObjects[i].ID;
                row[GetStringResource(316)] = LicenseData.LicensedObjects[i].DBName;
                table.Rows.Add(row);
            }

            // Binding a new table replaces every previous row, so after an add or delete the grid
            // matches the list.
            gridUsers.DataSource = table;
        }

        /// <summary>
        /// Adding is skipped when the dialog is not confirmed or no seat is free. The free-seat
        /// check happens after the dialog closes, so a full licence lets the user pick a user and
        /// then silently drops the choice.
        /// </summary>
        private void btnAddUser_Click(object sender, EventArgs e)
        {
            // The dialog receives the users already known on the referenced object.
            AddUserForm auf = new AddUserForm(this.UIType, GetExistingSerialUsers());

            if (auf.ShowDialog() != System.Windows.Forms.DialogResult.OK || GetAvailableLicenses() <= 0)
            {
                auf.Dispose();
                return;
            }

            // The as cast yields null if the selected item is not a User.
            var user = auf.cbUser.SelectedItem as User;
            // The database name is read by reflection from a property of XtraTabFormReference.
            // That property must exist, or GetPropertyValue throws.
            var sDBName = GetPropertyValue(XtraTabFormReference, GetStringResource(402)).ToString();

            // The same user may hold only one seat per database. Both user name and database name
            // are compared without regard to case.
            if (LicenseData.LicensedObjects.FirstOrDefault((s) => s.Name.ToLower() == user.Username.ToLower() && s.DBName.ToLower() == sDBName.ToLower()) != null)
            {
                MessageBox.Show(string.Format(BravaVioShared.Strings.ActivationWizardForm_btnAddUser_Click_The_user__0__has_already_been_activated_for_the_database__1_, user.Username, sDBName), APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }

            // The new seat is added only to LicenseData. It is passed on when Finish calls
            // RegisterSerial.
            LicenseData.LicensedObjects.Add(new BravaVio.LicensedObject()
            {
                Type = BravaVio.LicensedObjectType.User,
                ID = user.UserId,
                Name = user.Username,
                DBName = sDBName,
                SerialNumber = txtSerial.Text.Trim()
            });

            // The grid and the counts are both rebuilt from the updated list.
            RefreshLicensedObjects();
            RefreshAllowedUsers();
            auf.Dispose();
        }

        /// <summary>
        /// Reads a public instance property by name through reflection. If no property of that name
        /// exists, propinfo is null and GetValue throws.
        /// </summary>
        private object GetPropertyValue(object control, string strVar)
        {
            // Lookup by name alone is case-sensitive and matches public properties only.
            var propinfo = control.GetType().GetProperty(strVar);

            return propinfo.GetValue(control, null);
        }

        /// <summary>
        /// Builds the list of users already known on the referenced form, read through reflection.
        /// User IDs are upper-cased so comparisons in AddUserForm do not depend on case.
        /// </summary>
        private List<User> GetExistingSerialUsers()
        {
            List<User> lstUsers = new List<User>(); //store all existing users so that we can check our selected user from combox box exists already 

            // Two reflection steps: a data-source property on the referenced object, then an array
            // property on that data source, which must hold an object[].
            object dataSource = GetPropertyValue(XtraTabFormReference, GetStringResource(362));

            (GetPropertyValue(dataSource, GetStringResource(376)) as object[]).ToList().ForEach((o) =>
            {
                // Each array element supplies a name and an ID by property name. A missing
                // property or a null value throws here.
                lstUsers.Add(new User()
                {
                    Username = GetPropertyValue(o, GetStringResource(3468)).ToString(),
                    UserId = GetPropertyValue(o, GetStringResource(308)).ToString().ToUpper()
                });
            });

            // The list is empty when the array has no elements.
            return lstUsers;
        }

        /// <summary>
        /// Every licensed object that is not force-disabled takes one seat. The result goes
        /// negative when more objects exist than licences, so callers test for &lt;= 0 rather than
        /// == 0.
        /// </summary>
        private int GetAvailableLicenses()
        {
            // For example, 5 licences and 4 objects, one of them force-disabled, leave 5 - 3 = 2.
            int available = LicenseData.NumberOfLicenses;

            // Force-disabled objects stay in the list but do not reduce the count.
            for (int i = 0; i <= LicenseData.LicensedObjects.Count - 1; i++)
            {
                if (!LicenseData.LicensedObjects[i].ForceDisable)
                    available--;
            }

            return available;
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            // A negative handle means no data row is focused.
            if (grvSerial.FocusedRowHandle < 0)
                return;
            // GetDataRow returns the row of the bound DataTable behind the focused handle.
            var row = grvSerial.GetDataRow(grvSerial.FocusedRowHandle);

            // row[0] is the name column, so the prompt names the user being removed.
            if (MessageBox.Show(String.Format(BravaVioShared.Strings.ActivationWizardForm_btnDelete_Click_Do_you_really_wish_to_remove_the_user__0__, row[0]), APP_NAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question) != System.Windows.Forms.DialogResult.Yes)
                return;

            // The focused row handle is used directly as the list index. This works because the
            // grid is rebuilt from the list in order and cannot be sorted or filtered.
            LicenseData.LicensedObjects.RemoveAt(grvSerial.FocusedRowHandle);
            // Both counts and grid are rebuilt after the removal, so they show the shorter list.
            RefreshAllowedUsers();
            RefreshLicensedObjects();
        }

        /// <summary>
        /// Finish completes registration. Cancelling the event keeps the wizard open after a
        /// failure so the user can retry.
        /// </summary>
        private void wizardControl_FinishClick(object sender, CancelEventArgs e)
        {
            try
            {
                // finish operation
                if (LicenseData.InstallDate == DateTimeOffset.MinValue || LicenseData.InstallDate.Year == 1)
                    LicenseData.InstallDate = DateTimeOffset.Now;

                // In Network mode with a free seat, this machine is added as a seat, keyed by its
                // upper-cased machine name in both ID and Name.
                if (BravaVio.Mode == BravaVio.LicensingMode.Network && GetAvailableLicenses() > 0)
                {
                    // If this machine already holds a seat, no second one is added.
                    if (LicenseData.LicensedObjects.FirstOrDefault((s) => s.ID == Environment.MachineName.ToUpper() && s.Name == Environment.MachineName.ToUpper()) == null)
                        LicenseData.LicensedObjects.Add(new BravaVio.LicensedObject()
                        {
                            Type = BravaVio.LicensedObjectType.Network,
                            Name = Environment.MachineName.ToUpper(),
                            ID = Environment.MachineName.ToUpper(),
                            DBName = "",
                            SerialNumber = txtSerial.Text.Trim()
                        });
                }

                // RegisterSerial receives LicenseData together with all seat changes made in the
                // wizard.
                if (!BravaVio.RegisterSerial(LicenseData))
                {
                    MessageBox.Show(BravaVioShared.Strings.ActivationWizardForm_wizardControl1_FinishClick_The_license_could_not_be_activated_, APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    // Cancelling keeps the wizard open on the current page, so Finish can be tried
                    // again.
                    e.Cancel = true;
                }
            }
            catch (Exception ex)
            {
                // The full exception text, including its stack trace, is appended after resource
                // 352.
                MessageBox.Show(BravaVioShared.Strings.ActivationWizardForm_wizardControl1_FinishClick_The_license_could_not_be_activated_ + GetStringResource(352) + ex.ToString(), APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                e.Cancel = true;
            }
        }

        #endregion

        /// <summary>
        /// Looks up a string by numeric id from the shared resource store.
        /// </summary>
        private static string GetStringResource(int id)
        {
            // Each call goes back to the store, with no caching here; the result is cast to
            // string.
            return (string)StringResources.ResourceStore.S1kWciQ7OG(id);
        }

        /// <summary>
        /// components owns the behavior manager and the look-and-feel component, so both are
        /// released here.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the layout. Control names and several texts are fetched by resource id, and
        /// LoadStrings overwrites some of those texts later. Pages are added to Pages in the order
        /// welcome, serial, user, completion, which the index loop in Load depends on. The user
        /// page disallows Next and Cancel, the serial box upper-cases input, and the grid view is
        /// read-only with sorting, filtering and column moving turned off. The handlers for Load,
        /// page changing, Finish, button customizing, the link, the serial list and both user-page
        /// buttons are all wired here.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ActivationWizardForm));
            this.wizardControl = new DevExpress.XtraWizard.WizardControl();
            this.welcomePage = new DevExpress.XtraWizard.WelcomeWizardPage();
            this.lblVersion = new DevExpress.XtraEditors.LabelControl();
            this.lblTrialInfo = new DevExpress.XtraEditors.LabelControl();
            this.lnkProduct = new DevExpress.XtraEditors.HyperlinkLabelControl();
            this.lblDaysLeft = new DevExpress.XtraEditors.LabelControl();
            this.lblPurchase = new DevExpress.XtraEditors.LabelControl();
            this.lblWelcome = new DevExpress.XtraEditors.LabelControl();
            this.serialPage = new DevExpress.XtraWizard.WizardPage();
            this.grpSerials = new DevExpress.XtraEditors.GroupControl();
            this.lstSerials = new DevExpress.XtraEditors.ListBoxControl();
            this.lblSerialNote = new DevExpress.XtraEditors.LabelControl();
            this.txtSerial = new DevExpress.XtraEditors.TextEdit();
            this.ribbonControl = new DevExpress.XtraBars.Ribbon.RibbonControl();
            this.lblSerial = new DevExpress.XtraEditors.LabelControl();
            this.completionPage = new DevExpress.XtraWizard.CompletionWizardPage();
            this.userPage = new DevExpress.XtraWizard.WizardPage();
            this.lblDuration = new DevExpress.XtraEditors.LabelControl();
            this.lblTotal = new DevExpress.XtraEditors.LabelControl();
            this.lblUsed = new DevExpress.XtraEditors.LabelControl();
            this.btnDelete = new DevExpress.XtraEditors.SimpleButton();
            this.btnAddUser = new DevExpress.XtraEditors.SimpleButton();
            this.lblDurationCaption = new DevExpress.XtraEditors.LabelControl();
            this.lblTotalCaption = new DevExpress.XtraEditors.LabelControl();
            this.lblUsedCaption = new DevExpress.XtraEditors.LabelControl();
            this.gridUsers = new DevExpress.XtraGrid.GridControl();
            this.grvSerial = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.lblUsers = new DevExpress.XtraEditors.LabelControl();
            this.ribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.behaviorManager = new DevExpress.Utils.Behaviors.BehaviorManager(this.components);
            this.defaultLookAndFeel = new DevExpress.LookAndFeel.DefaultLookAndFeel(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.wizardControl)).BeginInit();
            this.wizardControl.SuspendLayout();
            this.welcomePage.SuspendLayout();
            this.serialPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grpSerials)).BeginInit();
            this.grpSerials.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.lstSerials)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtSerial.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ribbonControl)).BeginInit();
            this.userPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridUsers)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.grvSerial)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.behaviorManager)).BeginInit();
            this.SuspendLayout();
            // 
            // wizardControl
            // 
            this.wizardControl.Controls.Add(this.welcomePage);
            this.wizardControl.Controls.Add(this.serialPage);
            this.wizardControl.Controls.Add(this.completionPage);
            this.wizardControl.Controls.Add(this.userPage);
            this.wizardControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.wizardControl.Location = new System.Drawing.Point(0, 32);
            this.wizardControl.Name = GetStringResource(436);
            this.wizardControl.Pages.AddRange(new DevExpress.XtraWizard.BaseWizardPage[] {
            this.welcomePage,
            this.serialPage,
            this.userPage,
            this.completionPage});
            this.wizardControl.Size = new System.Drawing.Size(776, 550);
            this.wizardControl.SelectedPageChanging += new DevExpress.XtraWizard.WizardPageChangingEventHandler(this.wizardControl_SelectedPageChanging);
            this.wizardControl.FinishClick += new System.ComponentModel.CancelEventHandler(this.wizardControl_FinishClick);
            this.wizardControl.CustomizeCommandButtons += new DevExpress.XtraWizard.WizardCustomizeCommandButtonsEventHandler(this.wizardControl_CustomizeCommandButtons);
            // 
            // welcomePage
            // 
            this.welcomePage.Controls.Add(this.lblVersion);
            this.welcomePage.Controls.Add(this.lblTrialInfo);
            this.welcomePage.Controls.Add(this.lnkProduct);
            this.welcomePage.Controls.Add(this.lblDaysLeft);
            this.welcomePage.Controls.Add(this.lblPurchase);
            this.welcomePage.Controls.Add(this.lblWelcome);
            this.welcomePage.IntroductionText = "";
            this.welcomePage.Name = GetStringResource(468);
            this.welcomePage.Size = new System.Drawing.Size(559, 418);
            this.welcomePage.Text = GetStringResource(508);
            // 
            // lblVersion
            // 
            this.lblVersion.Enabled = false;
            this.lblVersion.Location = new System.Drawing.Point(3, 346);
            this.lblVersion.Name = GetStringResource(522);
            this.lblVersion.Size = new System.Drawing.Size(15, 13);
            this.lblVersion.TabIndex = 2;
            this.lblVersion.Text = GetStringResource(546);
            // 
            // lblTrialInfo
            // 
            this.lblTrialInfo.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblTrialInfo.Appearance.Font = new System.Drawing.Font(GetStringResource(556), 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTrialInfo.Appearance.Options.UseFont = true;
            this.lblTrialInfo.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical;
            this.behaviorManager.SetBehaviors(this.lblTrialInfo, new DevExpress.Utils.Behaviors.Behavior[] {
            ((DevExpress.Utils.Behaviors.Behavior)(DevExpress.Utils.Behaviors.Common.FileIconBehavior.Create(typeof(DevExpress.XtraEditors.Behaviors.FileIconBehaviorSourceForLabelControl), DevExpress.Utils.Behaviors.Common.FileIconSize.Large, ((System.Drawing.Image)(resources.GetObject(GetStringResource(572)))), null)))});
            this.lblTrialInfo.Location = new System.Drawing.Point(6, 41);
            this.lblTrialInfo.Name = GetStringResource(612);
            this.lblTrialInfo.Size = new System.Drawing.Size(547, 13);
            this.lblTrialInfo.TabIndex = 0;
            this.lblTrialInfo.Text = GetStringResource(632);
            // 
            // lnkProduct
            // 
            this.lnkProduct.Cursor = System.Windows.Forms.Cursors.Hand;
            this.lnkProduct.Location = new System.Drawing.Point(6, 130);
            this.lnkProduct.Name = GetStringResource(730);
            this.lnkProduct.Size = new System.Drawing.Size(127, 13);
            this.lnkProduct.TabIndex = 1;
            this.lnkProduct.Text = GetStringResource(764);
            this.lnkProduct.Click += new System.EventHandler(this.lnkProduct_Click);
            // 
            // lblDaysLeft
            // 
            this.lblDaysLeft.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblDaysLeft.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical;
            this.lblDaysLeft.Location = new System.Drawing.Point(6, 71);
            this.lblDaysLeft.Name = GetStringResource(816);
            this.lblDaysLeft.Size = new System.Drawing.Size(550, 13);
            this.lblDaysLeft.TabIndex = 0;
            this.lblDaysLeft.Text = GetStringResource(842);
            // 
            // lblPurchase
            // 
            this.lblPurchase.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblPurchase.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical;
            this.lblPurchase.Location = new System.Drawing.Point(6, 111);
            this.lblPurchase.Name = GetStringResource(934);
            this.lblPurchase.Size = new System.Drawing.Size(547, 13);
            this.lblPurchase.TabIndex = 0;
            this.lblPurchase.Text = GetStringResource(968);
            // 
            // lblWelcome
            // 
            this.lblWelcome.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblWelcome.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical;
            this.lblWelcome.Location = new System.Drawing.Point(6, 12);
            this.lblWelcome.Name = GetStringResource(1146);
            this.lblWelcome.Size = new System.Drawing.Size(550, 13);
            this.lblWelcome.TabIndex = 0;
            this.lblWelcome.Text = GetStringResource(1170);
            // 
            // serialPage
            // 
            this.serialPage.Controls.Add(this.grpSerials);
            this.serialPage.Controls.Add(this.lblSerialNote);
            this.serialPage.Controls.Add(this.txtSerial);
            this.serialPage.Controls.Add(this.lblSerial);
            this.serialPage.DescriptionText = "";
            this.serialPage.Name = GetStringResource(1248);
            this.serialPage.Size = new System.Drawing.Size(744, 407);
            this.serialPage.Text = "";
            // 
            // grpSerials
            // 
            this.grpSerials.Controls.Add(this.lstSerials);
            this.grpSerials.Location = new System.Drawing.Point(5, 99);
            this.grpSerials.Name = GetStringResource(1278);
            this.grpSerials.Size = new System.Drawing.Size(704, 272);
            this.grpSerials.TabIndex = 3;
            this.grpSerials.Text = GetStringResource(1322);
            // 
            // lstSerials
            // 
            this.lstSerials.Cursor = System.Windows.Forms.Cursors.Default;
            this.lstSerials.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lstSerials.Location = new System.Drawing.Point(2, 21);
            this.lstSerials.Name = GetStringResource(1432);
            this.lstSerials.Size = new System.Drawing.Size(700, 249);
            this.lstSerials.TabIndex = 0;
            this.lstSerials.DoubleClick += new System.EventHandler(this.lstSerials_DoubleClick);
            // 
            // lblSerialNote
            // 
            this.lblSerialNote.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical;
            this.lblSerialNote.Location = new System.Drawing.Point(5, 38);
            this.lblSerialNote.Name = GetStringResource(1462);
            this.lblSerialNote.Size = new System.Drawing.Size(704, 39);
            this.lblSerialNote.TabIndex = 2;
            this.lblSerialNote.Text = GetStringResource(1502);
            // 
            // txtSerial
            // 
            this.txtSerial.Location = new System.Drawing.Point(71, 3);
            this.txtSerial.MenuManager = this.ribbonControl;
            this.txtSerial.Name = GetStringResource(1896);
            this.txtSerial.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.txtSerial.Size = new System.Drawing.Size(638, 20);
            this.txtSerial.TabIndex = 0;
            // 
            // ribbonControl
            // 
            this.ribbonControl.DrawGroupCaptions = DevExpress.Utils.DefaultBoolean.False;
            this.ribbonControl.DrawGroupsBorderMode = DevExpress.Utils.DefaultBoolean.False;
            this.ribbonControl.ExpandCollapseItem.Id = 0;
            this.ribbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ribbonControl.ExpandCollapseItem});
            this.ribbonControl.Location = new System.Drawing.Point(0, 0);
            this.ribbonControl.MaxItemId = 1;
            this.ribbonControl.Name = GetStringResource(1924);
            this.ribbonControl.PopupShowMode = DevExpress.XtraBars.PopupShowMode.Inplace;
            this.ribbonControl.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonControlStyle.OfficeUniversal;
            this.ribbonControl.ShowApplicationButton = DevExpress.Utils.DefaultBoolean.False;
            this.ribbonControl.ShowCategoryInCaption = false;
            this.ribbonControl.ShowDisplayOptionsMenuButton = DevExpress.Utils.DefaultBoolean.True;
            this.ribbonControl.ShowExpandCollapseButton = DevExpress.Utils.DefaultBoolean.False;
            this.ribbonControl.ShowPageHeadersInFormCaption = DevExpress.Utils.DefaultBoolean.False;
            this.ribbonControl.ShowPageHeadersMode = DevExpress.XtraBars.Ribbon.ShowPageHeadersMode.Hide;
            this.ribbonControl.ShowQatLocationSelector = false;
            this.ribbonControl.ShowToolbarCustomizeItem = false;
            this.ribbonControl.Size = new System.Drawing.Size(776, 32);
            this.ribbonControl.Toolbar.ShowCustomizeItem = false;
            this.ribbonControl.ToolbarLocation = DevExpress.XtraBars.Ribbon.RibbonQuickAccessToolbarLocation.Hidden;
            // 
            // lblSerial
            // 
            this.lblSerial.Location = new System.Drawing.Point(5, 6);
            this.lblSerial.Name = GetStringResource(1956);
            this.lblSerial.Size = new System.Drawing.Size(60, 13);
            this.lblSerial.TabIndex = 1;
            this.lblSerial.Text = GetStringResource(1986);
            // 
            // completionPage
            // 
            this.completionPage.FinishText = GetStringResource(2014);
            this.completionPage.Name = GetStringResource(2204);
            this.completionPage.ProceedText = "";
            this.completionPage.Size = new System.Drawing.Size(559, 418);
            this.completionPage.Text = GetStringResource(2228);
            // 
            // userPage
            // 
            this.userPage.AllowCancel = false;
            this.userPage.AllowNext = false;
            this.userPage.Controls.Add(this.lblDuration);
            this.userPage.Controls.Add(this.lblTotal);
            this.userPage.Controls.Add(this.lblUsed);
            this.userPage.Controls.Add(this.btnDelete);
            this.userPage.Controls.Add(this.btnAddUser);
            this.userPage.Controls.Add(this.lblDurationCaption);
            this.userPage.Controls.Add(this.lblTotalCaption);
            this.userPage.Controls.Add(this.lblUsedCaption);
            this.userPage.Controls.Add(this.gridUsers);
            this.userPage.Controls.Add(this.lblUsers);
            this.userPage.DescriptionText = "";
            this.userPage.Name = GetStringResource(2282);
            this.userPage.Size = new System.Drawing.Size(744, 407);
            this.userPage.Text = GetStringResource(2316);
            // 
            // lblDuration
            // 
            this.lblDuration.Appearance.Font = new System.Drawing.Font(GetStringResource(556), 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblDuration.Appearance.Options.UseFont = true;
            this.lblDuration.Location = new System.Drawing.Point(630, 41);
            this.lblDuration.Name = GetStringResource(2348);
            this.lblDuration.Size = new System.Drawing.Size(35, 13);
            this.lblDuration.TabIndex = 5;
            this.lblDuration.Text = GetStringResource(2384);
            // 
            // lblTotal
            // 
            this.lblTotal.Appearance.Font = new System.Drawing.Font(GetStringResource(556), 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTotal.Appearance.Options.UseFont = true;
            this.lblTotal.Location = new System.Drawing.Point(631, 22);
            this.lblTotal.Name = GetStringResource(2400);
            this.lblTotal.Size = new System.Drawing.Size(29, 13);
            this.lblTotal.TabIndex = 5;
            this.lblTotal.Text = GetStringResource(2436);
            // 
            // lblUsed
            // 
            this.lblUsed.Appearance.Font = new System.Drawing.Font(GetStringResource(556), 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblUsed.Appearance.Options.UseFont = true;
            this.lblUsed.Location = new System.Drawing.Point(631, 3);
            this.lblUsed.Name = GetStringResource(2450);
            this.lblUsed.Size = new System.Drawing.Size(28, 13);
            this.lblUsed.TabIndex = 5;
            this.lblUsed.Text = GetStringResource(2484);
            // 
            // btnDelete
            // 
            this.btnDelete.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject(GetStringResource(2496))));
            this.btnDelete.Location = new System.Drawing.Point(84, 36);
            this.btnDelete.Name = GetStringResource(2556);
            this.btnDelete.Size = new System.Drawing.Size(75, 23);
            this.btnDelete.TabIndex = 4;
            this.btnDelete.Text = GetStringResource(2578);
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // btnAddUser
            // 
            this.btnAddUser.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject(GetStringResource(2594))));
            this.btnAddUser.Location = new System.Drawing.Point(3, 36);
            this.btnAddUser.Name = GetStringResource(2656);
            this.btnAddUser.Size = new System.Drawing.Size(75, 23);
            this.btnAddUser.TabIndex = 3;
            this.btnAddUser.Text = GetStringResource(2680);
            this.btnAddUser.Click += new System.EventHandler(this.btnAddUser_Click);
            // 
            // lblDurationCaption
            // 
            this.lblDurationCaption.Location = new System.Drawing.Point(531, 41);
            this.lblDurationCaption.Name = GetStringResource(2692);
            this.lblDurationCaption.Size = new System.Drawing.Size(77, 13);
            this.lblDurationCaption.TabIndex = 2;
            this.lblDurationCaption.Text = GetStringResource(2722);
            // 
            // lblTotalCaption
            // 
            this.lblTotalCaption.Location = new System.Drawing.Point(531, 22);
            this.lblTotalCaption.Name = GetStringResource(2758);
            this.lblTotalCaption.Size = new System.Drawing.Size(71, 13);
            this.lblTotalCaption.TabIndex = 2;
            this.lblTotalCaption.Text = GetStringResource(2788);
            // 
            // lblUsedCaption
            // 
            this.lblUsedCaption.Location = new System.Drawing.Point(531, 3);
            this.lblUsedCaption.Name = GetStringResource(2822);
            this.lblUsedCaption.Size = new System.Drawing.Size(71, 13);
            this.lblUsedCaption.TabIndex = 2;
            this.lblUsedCaption.Text = GetStringResource(2852);
            // 
            // gridUsers
            // 
            this.gridUsers.Cursor = System.Windows.Forms.Cursors.Hand;
            this.gridUsers.Location = new System.Drawing.Point(3, 65);
            this.gridUsers.MainView = this.grvSerial;
            this.gridUsers.MenuManager = this.ribbonControl;
            this.gridUsers.Name = GetStringResource(2884);
            this.gridUsers.Size = new System.Drawing.Size(706, 306);
            this.gridUsers.TabIndex = 1;
            this.gridUsers.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.grvSerial});
            // 
            // grvSerial
            // 
            this.grvSerial.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFullFocus;
            this.grvSerial.GridControl = this.gridUsers;
            this.grvSerial.Name = GetStringResource(2912);
            this.grvSerial.OptionsBehavior.ReadOnly = true;
            this.grvSerial.OptionsCustomization.AllowColumnMoving = false;
            this.grvSerial.OptionsCustomization.AllowFilter = false;
            this.grvSerial.OptionsCustomization.AllowSort = false;
            this.grvSerial.OptionsMenu.EnableColumnMenu = false;
            this.grvSerial.OptionsSelection.EnableAppearanceFocusedCell = false;
            this.grvSerial.OptionsView.ShowGroupPanel = false;
            this.grvSerial.OptionsView.ShowIndicator = false;
            // 
            // lblUsers
            // 
            this.lblUsers.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical;
            this.lblUsers.Location = new System.Drawing.Point(3, 3);
            this.lblUsers.Name = GetStringResource(2934);
            this.lblUsers.Size = new System.Drawing.Size(497, 13);
            this.lblUsers.TabIndex = 0;
            this.lblUsers.Text = GetStringResource(2964);
            // 
            // ribbonPage
            // 
            this.ribbonPage.Name = GetStringResource(3166);
            this.ribbonPage.Text = GetStringResource(3166);
            // 
            // defaultLookAndFeel
            // 
            this.defaultLookAndFeel.LookAndFeel.SkinName = GetStringResource(3192);
            // 
            // ActivationWizardForm
            // 
            this.AllowFormGlass = DevExpress.Utils.DefaultBoolean.False;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(776, 582);
            this.Controls.Add(this.wizardControl);
            this.Controls.Add(this.ribbonControl);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = GetStringResource(3236);
            this.Ribbon = this.ribbonControl;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = GetStringResource(3280);
            this.Load += new System.EventHandler(this.ActivationWizard_Load);
            ((System.ComponentModel.ISupportInitialize)(this.wizardControl)).EndInit();
            this.wizardControl.ResumeLayout(false);
            this.welcomePage.ResumeLayout(false);
            this.welcomePage.PerformLayout();
            this.serialPage.ResumeLayout(false);
            this.serialPage.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grpSerials)).EndInit();
            this.grpSerials.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.lstSerials)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtSerial.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ribbonControl)).EndInit();
            this.userPage.ResumeLayout(false);
            this.userPage.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridUsers)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.grvSerial)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.behaviorManager)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
