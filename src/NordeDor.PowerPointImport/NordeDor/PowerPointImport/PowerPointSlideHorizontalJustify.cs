/*
 * Names three horizontal placements; since no values are given, they are 0, 1 and 2.
 */
namespace NordeDor.PowerPointImport
{
  public enum PowerPointSlideHorizontalJustify
  {
    Left,
    Center,
    Right
  }
}
