using System.Drawing;
using System.IO;
using System.Resources;

namespace TimeGraphControl.Properties
{
    // The images of Properties/Resources.resx, read in the manner of a generated resource class.
    // The .resx holds them as bytes, which the SDK build embeds without any extra package.
    internal class Resources
    {
        private static ResourceManager resourceMan;

        internal static ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new ResourceManager("TimeGraphControl.Properties.Resources", typeof(Resources).Assembly);
                return resourceMan;
            }
        }

        internal static Bitmap Edit
        {
            get { return new Bitmap(new MemoryStream((byte[])ResourceManager.GetObject("Edit"))); }
        }

        internal static Bitmap Close
        {
            get { return new Bitmap(new MemoryStream((byte[])ResourceManager.GetObject("Close"))); }
        }
    }
}
