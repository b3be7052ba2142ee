// Stand-in for the product's hidden string store and localized resources. It decodes nothing:
// each string comes back as the placeholder "S" + its id, the localized text is blank and the
// icons are blank.
using System.Drawing;

namespace StringResources
{
    public static class ResourceStore
    {
        public static string S1kWciQ7OG(int id)
        {
            return "S" + id;
        }
    }
}

namespace LocalizedResources
{
    public static class ResourceStrings
    {
        public static string GetText()
        {
            return "";
        }

        public static Icon GetFirstIcon()
        {
            return BlankIcon();
        }

        public static Icon GetSecondIcon()
        {
            return BlankIcon();
        }

        private static Icon BlankIcon()
        {
            return Icon.FromHandle(new Bitmap(16, 16).GetHicon());
        }
    }
}
