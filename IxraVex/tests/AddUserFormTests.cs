/*
 * Shows AddUserForm over a hand-made user list and works it through the Ui helpers. The combo
 * lists the users sorted by username with the first one picked, and S3394 hides the form. S3362
 * with an empty list raises the select-a-user warning and leaves the form open.
 */
using System.Collections.Generic;
using System.Linq;
using IxraVex.Classes;
using IxraVex.Enums;
using IxraVex.Forms;
using Xunit;

namespace IxraVex.Tests
{
    public class AddUserFormTests
    {
        [Fact]
        public void ListsUsersSortedWithTheFirstSelectedAndCancelCloses()
        {
            List<User> users = new List<User> { new User { Username = "zoe" }, new User { Username = "adam" }, new User { Username = "mia" } };
            using (AddUserForm form = new AddUserForm(UIType.Keystroke, users))
            {
                form.Show();
                System.Windows.Forms.Application.DoEvents();
                // zoe, adam and mia come out as adam, mia, zoe, the order that sorting by username
                // gives.
                Assert.Equal(new[] { "adam", "mia", "zoe" }, form.cbUser.Properties.Items.Cast<User>().Select(u => u.Username));
                Assert.Equal("adam", form.cbUser.Text);
                Ui.Click(form, "S3394");
                Assert.False(form.Visible);
            }
        }

        [Fact]
        public void OkWithNoUserWarnsAndStaysOpen()
        {
            using (AddUserForm form = new AddUserForm(UIType.Standard, new List<User>()))
            {
                form.Show();
                System.Windows.Forms.Application.DoEvents();
                Assert.Equal(new[] { BravaVioShared.Strings.AddUserForm_btnOK_Click_Please_select_a_User_from_the_list_before_saving_ }, Ui.Answering(f => f.Close(), () => Ui.Click(form, "S3362")));
                Assert.True(form.Visible);
            }
        }
    }
}
