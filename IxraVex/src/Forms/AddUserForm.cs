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
using Ribbon = DevExpress.XtraBars.Ribbon;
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
        private readonly UIType _uIType;

        private readonly List<User> _users;

        private IContainer components;

        private RibbonPage RibbonPage;

        private RibbonControl bottomRibbonControl;

        private RibbonControl topRibbonControlDev;

        private SimpleButton btnOK;

        private SimpleButton btnCancel;

        private LabelControl labelControl1;

        protected internal ComboBoxEdit cbUser;



        //constructor
        public AddUserForm(UIType uiType, List<User> users)
        {
            InitializeComponent();
            _uIType = uiType;
            _users = users;

        }

        private void AddUserForm_Load(object sender, EventArgs e)
        {
            LoadStrings();

            // default(UIType) is the enum's zero value; any mode other than it or Keystroke leaves
            // the designer icon in place.
            if (_uIType == default(UIType))
            {
                Icon = (Icon)LocalizedResources.ResourceStrings.GetFirstIcon();
            }
            else if (_uIType == UIType.Keystroke)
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
            base.Dispose(disposing);
        }


        //initializes components
        private void InitializeComponent()
        {
            RibbonPage = new Ribbon.RibbonPage();
            bottomRibbonControl = new Ribbon.RibbonControl();
            topRibbonControlDev = new Ribbon.RibbonControl();
            btnOK = new DevExpress.XtraEditors.SimpleButton();
            btnCancel = new DevExpress.XtraEditors.SimpleButton();
            labelControl1 = new DevExpress.XtraEditors.LabelControl();
            cbUser = new DevExpress.XtraEditors.ComboBoxEdit();
            ((System.ComponentModel.ISupportInitialize)bottomRibbonControl).BeginInit();
            ((System.ComponentModel.ISupportInitialize)topRibbonControlDev).BeginInit();
            ((System.ComponentModel.ISupportInitialize)cbUser.Properties).BeginInit();
            SuspendLayout();
            // 
            // RibbonPage
            // 
            RibbonPage.Name = GetResourceString(3166);
            RibbonPage.Text = GetResourceString(3166);
            // 
            // bottomRibbonControl
            // 
            bottomRibbonControl.DrawGroupCaptions = DefaultBoolean.False;
            bottomRibbonControl.DrawGroupsBorderMode = DefaultBoolean.False;
            bottomRibbonControl.ExpandCollapseItem.Id = 0;
            ((BarItems)bottomRibbonControl.Items).AddRange(new BarItem[] { bottomRibbonControl.ExpandCollapseItem });
            bottomRibbonControl.Location = new Point(0, 0);
            bottomRibbonControl.MaxItemId = 1;
            bottomRibbonControl.Name = GetResourceString(1924);
            bottomRibbonControl.PopupShowMode = (PopupShowMode)2;
            bottomRibbonControl.RibbonStyle = (RibbonControlStyle)7;
            bottomRibbonControl.ShowApplicationButton = DefaultBoolean.False;
            bottomRibbonControl.ShowCategoryInCaption = false;
            bottomRibbonControl.ShowDisplayOptionsMenuButton = DefaultBoolean.True;
            bottomRibbonControl.ShowExpandCollapseButton = DefaultBoolean.False;
            bottomRibbonControl.ShowPageHeadersInFormCaption = DefaultBoolean.False;
            bottomRibbonControl.ShowPageHeadersMode = (ShowPageHeadersMode)1;
            bottomRibbonControl.ShowQatLocationSelector = false;
            bottomRibbonControl.ShowToolbarCustomizeItem = false;
            bottomRibbonControl.Size = new Size(382, 49);
            bottomRibbonControl.Toolbar.ShowCustomizeItem = false;
            bottomRibbonControl.ToolbarLocation = RibbonQuickAccessToolbarLocation.Hidden;
            // 
            // topRibbonControlDev
            // 
            topRibbonControlDev.DrawGroupCaptions = DefaultBoolean.False;
            topRibbonControlDev.DrawGroupsBorderMode = DefaultBoolean.False;
            topRibbonControlDev.ExpandCollapseItem.Id = 0;
            ((BarItems)topRibbonControlDev.Items).AddRange(new BarItem[] { topRibbonControlDev.ExpandCollapseItem });
            topRibbonControlDev.Location = new Point(0, 49);
            topRibbonControlDev.MaxItemId = 1;
            topRibbonControlDev.Name = GetResourceString(3316);
            topRibbonControlDev.PopupShowMode = (PopupShowMode)2;
            topRibbonControlDev.RibbonStyle = (RibbonControlStyle)7;
            topRibbonControlDev.ShowApplicationButton = DefaultBoolean.False;
            topRibbonControlDev.ShowCategoryInCaption = false;
            topRibbonControlDev.ShowDisplayOptionsMenuButton = DefaultBoolean.True;
            topRibbonControlDev.ShowExpandCollapseButton = DefaultBoolean.False;
            topRibbonControlDev.ShowPageHeadersInFormCaption = DefaultBoolean.False;
            topRibbonControlDev.ShowPageHeadersMode = (ShowPageHeadersMode)1;
            topRibbonControlDev.ShowQatLocationSelector = false;
            topRibbonControlDev.ShowToolbarCustomizeItem = false;
            topRibbonControlDev.Size = new Size(382, 0);
            topRibbonControlDev.Toolbar.ShowCustomizeItem = false;
            topRibbonControlDev.ToolbarLocation = RibbonQuickAccessToolbarLocation.Hidden;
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
            // labelControl1
            // 
            labelControl1.Location = new Point(0, 71);
            labelControl1.Name = GetResourceString(1956);
            labelControl1.Size = new Size(26, 13);
            labelControl1.TabIndex = 6;
            labelControl1.Text = GetResourceString(3412);
            // 
            // cbUser
            // 
            cbUser.Location = new Point(53, 68);
            cbUser.MenuManager = bottomRibbonControl;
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
            Controls.Add(labelControl1);
            Controls.Add(btnCancel);
            Controls.Add(btnOK);
            Controls.Add(topRibbonControlDev);
            Controls.Add(bottomRibbonControl);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = GetResourceString(3442);
            Ribbon = bottomRibbonControl;
            StartPosition = FormStartPosition.CenterParent;
            Text = GetResourceString(3442);
            Load += new EventHandler(AddUserForm_Load);
            ((System.ComponentModel.ISupportInitialize)bottomRibbonControl).EndInit();
            ((System.ComponentModel.ISupportInitialize)topRibbonControlDev).EndInit();
            ((System.ComponentModel.ISupportInitialize)cbUser.Properties).EndInit();
            ResumeLayout(false);
            PerformLayout();

        }


        private static string GetResourceString(int id)
        {
            return (string)StringResources.ResourceStore.S1kWciQ7OG(id);
        }
    }

}
