/*
 * Event arguments that pass an AccessPhotoRecallCompressedEvent to handlers still compressed;
 * handlers call DecompressPhotoRecallEvent to read it.
 */
using System;
using TelmeVan.AccessDBService;

namespace TelmeVan.Access.Eventing.PhotoRecall
{
  public class AccessPhotoRecallEventArgs : EventArgs
  {
    private AccessPhotoRecallCompressedEvent _event;

    public AccessPhotoRecallCompressedEvent Event
    {
      get { return _event; }
    }

    public AccessPhotoRecallEventArgs(AccessPhotoRecallCompressedEvent e)
    {
      _event = e;
    }
  }
}
