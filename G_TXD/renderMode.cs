namespace G_TXD
{
    /// <summary>
    /// The values of frmMain's displayMode that it tests by name.
    /// </summary>
    public static class renderMode
    {
        public const int Alpha = 2;
    }
}
