/*
 * Event arguments that carry a selected state, fixed when the object is constructed and readable
 * only.
 */
namespace NordeDor.ElviLio.Controls
{

   public class SelectedChangedEventArgs : System.EventArgs
   {
      private bool isSelected = false;
      public bool Selected { get { return isSelected; } }
      public SelectedChangedEventArgs(bool selected)
      {
         isSelected = selected;
      }
   }
}
