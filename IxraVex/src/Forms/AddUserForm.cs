/*
 * Shows a modal dialog for picking one user from a list supplied by the caller. The constructor
 * builds the controls and stores the mode and the list. Load sets the title and icon, fills the
 * sorted, non-typable combo box and preselects its first entry. OK will not close the dialog until
 * an entry is selected, and then returns DialogResult.OK; Cancel just closes the form. Control
 * names and captions come from a numbered string store.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.Utils;
using System.Linq;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using IxraVex.Classes;
using IxraVex.Enums;
using BravaVioShared;

namespace IxraVex.Forms
{
    public class AddUserForm : RibbonForm
    {

        /// <summary>
        /// Fixed at construction; decides the window icon on Load.
        /// </summary>
        private readonly UIType _uiType;

        /// <summary>
        /// Holds the caller's list reference and is read again on each Load, so anything added to
        /// it before the dialog is shown appears in the box; a null list would throw at ToArray.
        /// </summary>
        private readonly List<User> _users;

        private IContainer components;

        private RibbonPage ribbonPage;

        private RibbonControl ribbonControl;

        private RibbonControl emptyRibbonControl;

        private SimpleButton btnOK;

        private SimpleButton btnCancel;

        private LabelControl lblUser;

        /// <summary>
        /// Its items are the User objects themselves, so SelectedItem yields a User, and the shown
        /// text comes from each User's ToString.
        /// </summary>
        protected internal ComboBoxEdit cbUser;



        //constructor
        public AddUserForm(UIType uiType, List<User> users)
        {
            // Runs before the fields are set, which is harmless because it only subscribes Load,
            // and Load reads _uiType and _users later.
            InitializeComponent();
            _uiType = uiType;
            _users = users;

        }

        private void AddUserForm_Load(object sender, EventArgs e)
        {
            LoadStrings();

            // default(UIType) is the enum's zero value; any mode other than it or Keystroke leaves
            // the designer icon in place.
            if (_uiType == default(UIType))
            {
                Icon = (Icon)LocalizedResources.ResourceStrings.GetFirstIcon();
            }
            else if (_uiType == UIType.Keystroke)
            {
                Icon = (Icon)LocalizedResources.ResourceStrings.GetSecondIcon();
            }

            // Clearing first keeps a second Load from listing each user twice.
            cbUser.Properties.Items.Clear();
            cbUser.Properties.Items.AddRange(_users.ToArray());

            // SelectedIndex 0 on an empty list would throw, so the box is left blank; OK then
            // shows the warning.
            if (_users.Count > 0)
            {
                // With Sorted set, index 0 is the first user in sorted order, not the first in the
                // passed list.
                cbUser.SelectedIndex = 0;
            }
        }

        private void LoadStrings()
        {

            // Replaces the caption that InitializeComponent set from the numbered store with the
            // localized title.
            this.Text = Strings.AddUserForm_LoadStrings_Add_User;


        }


        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {

            // The editor disables typing, so Text is empty only when no user is selected.
            if (string.IsNullOrEmpty(cbUser.Text))
            {
                MessageBox.Show(Strings.AddUserForm_btnOK_Click_Please_select_a_User_from_the_list_before_saving_, Strings.AddUserForm_LoadStrings_Add_User, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }

            else
            {

                // Setting DialogResult on a modal form closes it; the caller reads cbUser for the
                // chosen user.
                DialogResult = DialogResult.OK;
            }
        }

        protected override void Dispose(bool disposing)
        {

            if (disposing)
            {


                if (components != null)
                {


                    components.Dispose();


                }


            }
            // Runs whether or not disposing is true, so the form's own resources are released on
            // both paths.
            base.Dispose(disposing);
        }


        //initializes components
        private void InitializeComponent()
        {
            ribbonPage = new RibbonPage();
            ribbonControl = new RibbonControl();
            emptyRibbonControl = new RibbonControl();
            btnOK = new DevExpress.XtraEditors.SimpleButton();
            btnCancel = new DevExpress.XtraEditors.SimpleButton();
            lblUser = new DevExpress.XtraEditors.LabelControl();
            cbUser = new DevExpress.XtraEditors.ComboBoxEdit();
            ((System.ComponentModel.ISupportInitialize)ribbonControl).BeginInit();
            ((System.ComponentModel.ISupportInitialize)emptyRibbonControl).BeginInit();
            ((System.ComponentModel.ISupportInitialize)cbUser.Properties).BeginInit();
            SuspendLayout();
            // 
            // ribbonPage
            // 
            ribbonPage.Name = GetResourceString(3166);
            ribbonPage.Text = GetResourceString(3166);
            // 
            // ribbonControl
            // 
            ribbonControl.DrawGroupCaptions = DefaultBoolean.False;
            ribbonControl.DrawGroupsBorderMode = DefaultBoolean.False;
            ribbonControl.ExpandCollapseItem.Id = 0;
            ribbonControl.Items.AddRange(new BarItem[] { ribbonControl.ExpandCollapseItem });
            ribbonControl.Location = new Point(0, 0);
            ribbonControl.MaxItemId = 1;
            ribbonControl.Name = GetResourceString(1924);
            ribbonControl.PopupShowMode = PopupShowMode.Inplace;
            ribbonControl.RibbonStyle = RibbonControlStyle.OfficeUniversal;
            ribbonControl.ShowApplicationButton = DefaultBoolean.False;
            ribbonControl.ShowCategoryInCaption = false;
            ribbonControl.ShowDisplayOptionsMenuButton = DefaultBoolean.True;
            ribbonControl.ShowExpandCollapseButton = DefaultBoolean.False;
            ribbonControl.ShowPageHeadersInFormCaption = DefaultBoolean.False;
            ribbonControl.ShowPageHeadersMode = ShowPageHeadersMode.Hide;
            ribbonControl.ShowQatLocationSelector = false;
            ribbonControl.ShowToolbarCustomizeItem = false;
            ribbonControl.Size = new Size(382, 49);
            ribbonControl.Toolbar.ShowCustomizeItem = false;
            ribbonControl.ToolbarLocation = RibbonQuickAccessToolbarLocation.Hidden;
            // 
            // emptyRibbonControl
            // 
            emptyRibbonControl.DrawGroupCaptions = DefaultBoolean.False;
            emptyRibbonControl.DrawGroupsBorderMode = DefaultBoolean.False;
            emptyRibbonControl.ExpandCollapseItem.Id = 0;
            emptyRibbonControl.Items.AddRange(new BarItem[] { emptyRibbonControl.ExpandCollapseItem });
            emptyRibbonControl.Location = new Point(0, 49);
            emptyRibbonControl.MaxItemId = 1;
            emptyRibbonControl.Name = GetResourceString(3316);
            emptyRibbonControl.PopupShowMode = PopupShowMode.Inplace;
            emptyRibbonControl.RibbonStyle = RibbonControlStyle.OfficeUniversal;
            emptyRibbonControl.ShowApplicationButton = DefaultBoolean.False;
            emptyRibbonControl.ShowCategoryInCaption = false;
            emptyRibbonControl.ShowDisplayOptionsMenuButton = DefaultBoolean.True;
            emptyRibbonControl.ShowExpandCollapseButton = DefaultBoolean.False;
            emptyRibbonControl.ShowPageHeadersInFormCaption = DefaultBoolean.False;
            emptyRibbonControl.ShowPageHeadersMode = ShowPageHeadersMode.Hide;
            emptyRibbonControl.ShowQatLocationSelector = false;
            emptyRibbonControl.ShowToolbarCustomizeItem = false;
            emptyRibbonControl.Size = new Size(382, 0);
            emptyRibbonControl.Toolbar.ShowCustomizeItem = false;
            emptyRibbonControl.ToolbarLocation = RibbonQuickAccessToolbarLocation.Hidden;
            // 
            // btnOK
            // 
            btnOK.Location = new Point(214, 119);
            btnOK.Name = GetResourceString(3348);
            btnOK.Size = new Size(75, 23);
            btnOK.TabIndex = 4;
            btnOK.Text = GetResourceString(3362);
            btnOK.Click += new EventHandler(btnOK_Click);
            // 
            // btnCancel
            // 
            btnCancel.Location = new Point(295, 119);
            btnCancel.Name = GetResourceString(3372);
            btnCancel.Size = new Size(75, 23);
            btnCancel.TabIndex = 5;
            btnCancel.Text = GetResourceString(3394);
            btnCancel.Click += new EventHandler(btnCancel_Click);
            // 
            // lblUser
            // 
            lblUser.Location = new Point(0, 71);
            lblUser.Name = GetResourceString(1956);
            lblUser.Size = new Size(26, 13);
            lblUser.TabIndex = 6;
            lblUser.Text = GetResourceString(3412);
            // 
            // cbUser
            // 
            cbUser.Location = new Point(53, 68);
            cbUser.MenuManager = ribbonControl;
            cbUser.Name = GetResourceString(3426);
            cbUser.Properties.Buttons.AddRange(new EditorButton[] { new EditorButton(ButtonPredefines.Combo) });
            cbUser.Properties.Sorted = true;
            cbUser.Properties.TextEditStyle = TextEditStyles.DisableTextEditor;
            cbUser.Size = new Size(317, 20);
            cbUser.TabIndex = 7;
            // 
            // AddUserForm
            // 
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(382, 150);
            Controls.Add(cbUser);
            Controls.Add(lblUser);
            Controls.Add(btnCancel);
            Controls.Add(btnOK);
            Controls.Add(emptyRibbonControl);
            Controls.Add(ribbonControl);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = GetResourceString(3442);
            Ribbon = ribbonControl;
            StartPosition = FormStartPosition.CenterParent;
            Text = GetResourceString(3442);
            Load += new EventHandler(AddUserForm_Load);
            ((System.ComponentModel.ISupportInitialize)ribbonControl).EndInit();
            ((System.ComponentModel.ISupportInitialize)emptyRibbonControl).EndInit();
            ((System.ComponentModel.ISupportInitialize)cbUser.Properties).EndInit();
            ResumeLayout(false);
            PerformLayout();

        }


        /// <summary>
        /// Casts the store's result to string; a result of any other type would throw
        /// InvalidCastException while the form is being built.
        /// </summary>
        private static string GetResourceString(int id)
        {
            return (string)StringResources.ResourceStore.S1kWciQ7OG(id);
        }
    }

}
