/*
 * Pairs an AudioEventCode with an untyped payload object.
 */
namespace NordeDor.ElviLio.Controls
{
    public class AudioEventData
    {
        public AudioEventCode EventType;
        public object data;
    }
}
