/*
 * Declares the image viewer event handler, taking a sender and ImageViewerEventArgs.
 */
namespace NordeDor.ElviLio.Monitor
{
    public delegate void ImageViewerEventHandler(object sender, ImageViewerEventArgs e);
  
}
