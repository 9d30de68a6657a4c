namespace AmplifierControl.My.Resources
{
    /// <summary>
    /// The program's resources (Properties/Resources.resx).
    /// </summary>
    internal static class Resources
    {
        private static System.Resources.ResourceManager resourceMan;

        internal static System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new System.Resources.ResourceManager("AmplifierControl.My.Resources.Resources", typeof(Resources).Assembly);
                return resourceMan;
            }
        }

        /// <summary>
        /// The window icon.
        /// </summary>
        internal static System.Drawing.Icon favicon
        {
            get { return (System.Drawing.Icon)ResourceManager.GetObject("favicon"); }
        }
    }
}
