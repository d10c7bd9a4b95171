namespace NordeDor.ElviLio.Controls
{
    #region Namespaces


    #endregion

    /// <summary>
    /// File types offered when opening a notebook.
    /// </summary>
    public enum FilterTypes
    {
        /// <summary>
        /// The order of members sets their numeric values.
        /// </summary>
        AllSupported,
        NordeDor,
        PowerPoint,
        DyKnowdyz,
        DyKnowdyn,
        AllFiles,
        NordeDorFiles = DyKnowdyz, NordeDorLegacyFiles = DyKnowdyn
    }
}
