namespace NordeDor.Common {
    /// <summary>
    /// This enumaration has values for each of the two hands. This is used
    /// when computing which hand is in the frame of the camera.
    /// </summary>
    public enum Hand : byte {
        /// <summary>
        /// The byte underlying type keeps values within 0 to 255; None is the zero default.
        /// </summary>
        None   = 0, // none of the hands are in the frame
        Left   = 1,
        Right  = 2,
    }
}
