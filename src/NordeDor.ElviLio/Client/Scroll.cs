/*
 * Declares the three scroll modes and the callback that receives an AsyncCallObj.
 */
namespace NordeDor.ElviLio.Client
{
    using System.Windows.Forms;
    using NordeDor.ElviLio.Graphics;


    public enum DScrollType { noScroll, horizontalOnly, verticalOnly }

    public delegate void AsyncReturnDelegate(AsyncCallObj aob);

}
