namespace NordeDor.PowerPointImport
{
  /// <summary>
  /// The Type of the ImportObject that is the immediate parent of this ImportObject.
  /// </summary>
  public enum PowerPointImportParentType
  {
    /// <summary>
    /// Says whether the immediate parent was built by NordeDor itself or comes from PowerPoint.
    /// </summary>
    NordeDor = 0,
    PowerPoint = 1
  }
}
