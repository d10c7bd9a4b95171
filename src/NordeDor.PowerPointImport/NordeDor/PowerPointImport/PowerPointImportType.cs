using NordeDor.Common;

namespace NordeDor.PowerPointImport
{
  /// <summary>
  /// Advanced imports individual objects; JPG and PNG place one rendered image of the whole slide,
  /// so nothing is lost from complex slides.
  /// </summary>
  public enum PowerPointImportType
  {
    /// <summary>
    /// Use the advanced power point object import to NordeDor
    /// </summary>
    Advanced = 0,
    /// <summary>
    /// Export a image (JPG) of the slide as a layer to NordeDor's Whiteboard.  This import is good for
    /// complex slides that don't import without losing some of the artwork.
    /// </summary>
    JPG = 1,
    /// <summary>
    /// Export a image (PNG) of the slide as a layer to NordeDor's Whiteboard.  This import is good for
    /// complex slides that don't import without losing some of the artwork.
    /// </summary>
    PNG = 2
  }
}
