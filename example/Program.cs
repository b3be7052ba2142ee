// The host's part, nothing more: an example product shows the activation wizard as a host program
// would. Usage: Example.exe LICENCE_SERVER_ADDRESS [Licensed|Network|Enterprise] [TRIAL_DAYS]
using System;
using System.Windows.Forms;
using IxraVex.Enums;
using IxraVex.Forms;

namespace IxraVex.Example
{
    /// <summary>
    /// The host form as the wizard reads it by reflection: S402 is the current database's name and
    /// S362 the data source whose S376 holds the host's users.
    /// </summary>
    public class Host
    {
        public string S402 => "EXAMPLEDB";
        public UserSource S362 { get; } = new UserSource();
    }

    public class UserSource
    {
        public object[] S376 { get; } = { new HostUser("zoe", "u3"), new HostUser("adam", "u1"), new HostUser("mia", "u2") };
    }

    /// <summary>
    /// A host user: S3468 is the user name and S308 the user id.
    /// </summary>
    public class HostUser
    {
        public HostUser(string name, string id)
        {
            S3468 = name;
            S308 = id;
        }

        public string S3468 { get; }
        public string S308 { get; }
    }

    internal static class Program
    {
        [STAThread]
        private static void Main(string[] args)
        {
            BravaVio.LicensingMode mode = args.Length > 1 ? (BravaVio.LicensingMode)Enum.Parse(typeof(BravaVio.LicensingMode), args[1]) : BravaVio.LicensingMode.Licensed;
            BravaVio product = new BravaVio("Example Product", "1.0", mode, true, args.Length > 2 ? int.Parse(args[2]) : 30, args[0]);
            Application.Run(new ActivationWizardForm(product, UIType.Standard, "https://www.example.com/", new Host()));
        }
    }
}
