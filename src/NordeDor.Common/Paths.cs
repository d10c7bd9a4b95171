namespace NordeDor.Common
{
    using System;

    /// <summary>
    /// Provides access to several paths used to find files needed for RV.
    /// </summary>
    public class NordeDorPathProvider
    {
        #region Fields/Constants
        // ReSharper disable once InconsistentNaming
        private const string DEPLOYMENTGROUP = "agow.dat";
        #endregion Fields/Constants

        #region Enum
        /// <summary>
        /// List of paths provided.
        /// </summary>
        public enum Paths
        {
            /// <summary>
            /// Location of Deployment Group file.
            /// </summary>
            DeploymentGroup = 0,
        }
        #endregion

        #region Publics
        /// <summary>
        /// Gets a path value from a list.
        /// </summary>
        /// <param name="pathToProvide">The path name to find.</param>
        /// <returns>The found path name.</returns>
        public virtual string Get(Paths pathToProvide)
        {
            // Here only for testability.
            switch (pathToProvide)
            {
                case Paths.DeploymentGroup:
                    // No separator is inserted, which works only because _ProgramDataFolder always
                    // ends with a backslash.
                    return string.Format(@"{0}{1}", this._ProgramDataFolder(), DEPLOYMENTGROUP);
            }

            // Reached for any enum value without a case, including values cast from out-of-range
            // ints.
            throw new NotImplementedException();
        }
        #endregion

        #region Privates
        /// <summary>
        /// Public and virtual so a test subclass can redirect the folder. The returned path always
        /// ends with a backslash, which callers concatenate against directly.
        /// </summary>
        public virtual string _ProgramDataFolder()
        {
            return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\NordeDor\";
        }
        #endregion
    }
}
