namespace C1.Util.Licensing
{
    /// <summary>
    /// The About box is part 003's (LicenseValidator); the grid hands on to it.
    /// </summary>
    internal static class LicenseChecker
    {
        internal static void ShowAboutDialog(object instance)
        {
            LicenseValidator.ShowAboutDialog(instance);
        }
    }
}
