// Stand-in for the DevExpress utilities, look-and-feel and behaviours that the two forms set, built
// on Windows Forms. Skins and file-icon behaviours have no visible effect here: their settings are
// kept and do nothing else.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.Utils
{
    public enum DefaultBoolean { True, False, Default }
}

namespace DevExpress.Utils.Behaviors
{
    public class Behavior
    {
    }

    public class BehaviorManager : Component, ISupportInitialize
    {
        public BehaviorManager(IContainer container)
        {
            container.Add(this);
        }

        public void SetBehaviors(Control control, Behavior[] behaviors)
        {
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }
}

namespace DevExpress.Utils.Behaviors.Common
{
    public enum FileIconSize { Small, Large }

    public static class FileIconBehavior
    {
        public static Behavior Create(Type source, FileIconSize size, Image defaultImage, object properties)
        {
            return new Behavior();
        }
    }
}

namespace DevExpress.XtraEditors.Behaviors
{
    public class FileIconBehaviorSourceForLabelControl
    {
    }
}

namespace DevExpress.LookAndFeel
{
    public class UserLookAndFeel
    {
        public string SkinName { get; set; }
    }

    public class DefaultLookAndFeel : Component
    {
        public DefaultLookAndFeel(IContainer container)
        {
            container.Add(this);
        }

        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
    }
}
