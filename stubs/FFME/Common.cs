// Stand-in for FFME's event argument types (namespace Unosquare.FFME.Common), see MediaElement.cs.
using System;

namespace Unosquare.FFME.Common
{
    public enum MediaPlaybackState { Close, Play, Pause, Stop }

    public class PositionChangedEventArgs : EventArgs
    {
        public PositionChangedEventArgs(TimeSpan oldPosition, TimeSpan position)
        {
            OldPosition = oldPosition;
            Position = position;
        }

        public TimeSpan OldPosition { get; }
        public TimeSpan Position { get; }
    }

    public class MediaStateChangedEventArgs : EventArgs
    {
        public MediaStateChangedEventArgs(MediaPlaybackState oldState, MediaPlaybackState state)
        {
            OldMediaState = oldState;
            MediaState = state;
        }

        public MediaPlaybackState OldMediaState { get; }
        public MediaPlaybackState MediaState { get; }
    }
}
