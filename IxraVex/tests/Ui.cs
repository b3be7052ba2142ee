using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using IxraVex.Enums;
using IxraVex.Example;
using IxraVex.Forms;
using Microsoft.Win32;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace IxraVex.Tests
{
    /// <summary>
    /// Opens the forms as a host does and works them as a user does: real buttons are clicked, and
    /// a WinForms timer answers each message box or dialog that opens meanwhile.
    /// </summary>
    internal static class Ui
    {
        public static BravaVio NewProduct(string name, BravaVio.LicensingMode mode, bool allowTrial = true, string serials = null)
        {
            string key = @"Software\" + name.Replace(" ", "");
            Registry.CurrentUser.DeleteSubKeyTree(key, false);
            if (serials != null)
                Registry.CurrentUser.CreateSubKey(key).SetValue("Serial", serials);
            return new BravaVio(name, "2.1", mode, allowTrial, 30, Environment.GetEnvironmentVariable("LICENCE_SERVER"));
        }

        public static ActivationWizardForm OpenWizard(BravaVio product, string productURL = "https://www.example.com/")
        {
            ActivationWizardForm wizard = new ActivationWizardForm(product, UIType.Standard, productURL, new Host());
            wizard.Show();
            Application.DoEvents();
            return wizard;
        }

        public static T Get<T>(object owner, string field)
        {
            return (T)owner.GetType().GetField(field, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
        }

        public static object Call(object owner, string method)
        {
            return owner.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(owner, null);
        }

        /// <summary>
        /// Raises a control's event as a mouse would, e.g. "OnDoubleClick".
        /// </summary>
        public static void Raise(Control control, string method)
        {
            typeof(Control).GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(control, new object[] { EventArgs.Empty });
            Application.DoEvents();
        }

        public static void Click(Control root, string text)
        {
            Button button = Descendants(root).OfType<Button>().First(b => b.Text == text && b.Visible);
            button.PerformClick();
            Application.DoEvents();
        }

        public static IEnumerable<Control> Descendants(Control root)
        {
            return root.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(Descendants(c)));
        }

        /// <summary>
        /// Runs the action; each modal form that opens meanwhile is handed to answer. Gives back the text
        /// of each, a message box's message included.
        /// </summary>
        public static List<string> Answering(Action<Form> answer, Action action)
        {
            List<string> texts = new List<string>();
            List<Form> known = Application.OpenForms.Cast<Form>().ToList();
            Timer timer = new Timer { Interval = 50 };
            timer.Tick += (sender, e) =>
            {
                foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.Modal && f.Visible && !known.Contains(f)).ToList())
                {
                    known.Add(form);
                    texts.Add(form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(form) as string ?? form.Text);
                    answer(form);
                }
            };
            timer.Start();
            try
            {
                action();
            }
            finally
            {
                timer.Dispose();
            }
            return texts;
        }
    }
}
