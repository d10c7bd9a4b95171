/*
 * Names three vertical placements; since no values are given, they are 0, 1 and 2.
 */
namespace NordeDor.PowerPointImport
{
  public enum PowerPointSlideVerticalJustify
  {
    Top,
    Center,
    Bottom
  }
}
