namespace Brilerex.Utilities.DataExport.Properties
{
    using System.Drawing;
    using System.Resources;

    /// <summary>
    /// Strongly typed access to the schema editor's button images in Resources.resx.
    /// </summary>
    internal class Resources
    {
        private static ResourceManager resourceMan;

        internal static ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                {
                    resourceMan = new ResourceManager("Brilerex.Utilities.DataExport.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static Bitmap BuilderDialog_add { get { return (Bitmap)ResourceManager.GetObject("BuilderDialog_add"); } }
        internal static Bitmap BuilderDialog_delete { get { return (Bitmap)ResourceManager.GetObject("BuilderDialog_delete"); } }
        internal static Bitmap BuilderDialog_movedown { get { return (Bitmap)ResourceManager.GetObject("BuilderDialog_movedown"); } }
        internal static Bitmap BuilderDialog_moveup { get { return (Bitmap)ResourceManager.GetObject("BuilderDialog_moveup"); } }
        internal static Bitmap BuilderDialog_newsection { get { return (Bitmap)ResourceManager.GetObject("BuilderDialog_newsection"); } }
    }
}
