/*
 * Defines the callback signature for these events: the sender object plus a
 * FilmStripViewerEventArgs.
 */
using System;
namespace NordeDor.ElviLio.Client
{
    public delegate void FilmStripViewerEventHandler(object sender, FilmStripViewerEventArgs e);
}
