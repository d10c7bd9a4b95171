namespace NordeDor.Monitor.Util
{
    /// <summary>
    /// Snapshot of the taskbar and snap layout; orientation and location strings are empty when not
    /// detected.
    /// </summary>
    public class ModernProperties
    {
        public bool PrimarySnapped { get; set; }
        public string PrimaryTaskbarOrientation { get; set; }
        public string PrimarySnappedLocation { get; set; }

        public bool SecondarySnapped{ get; set; }
        public string SecondaryTaskbarOrientation { get; set; }
        public string SecondarySnappedLocation { get; set; }

        public bool MulitregionSnapped { get; set; }
    }
}
