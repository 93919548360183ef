// Stand-in for FFME's MediaElement (package FFME.Windows, assembly ffme.win), which is not served
// here. It is a renderer and is not rebuilt: the element draws nothing. It keeps what its callers
// read (the opened source, position, volume, paused state) and raises PositionChanged when the
// position moves and MediaStateChanged when the state changes. Only the members the program calls.
using System;
using System.Threading.Tasks;
using System.Windows.Controls;
using Unosquare.FFME.Common;

namespace Unosquare.FFME
{
    public class MediaElement : UserControl
    {
        private TimeSpan position;
        private MediaPlaybackState state = MediaPlaybackState.Close;

        public event EventHandler<PositionChangedEventArgs> PositionChanged;
        public event EventHandler MediaEnded;
        public event EventHandler<MediaStateChangedEventArgs> MediaStateChanged;

        public Uri Source { get; private set; }
        public double Volume { get; set; } = 1.0;
        public bool IsPaused => state == MediaPlaybackState.Pause;

        public TimeSpan Position
        {
            get => position;
            set
            {
                var old = position;
                position = value;
                PositionChanged?.Invoke(this, new PositionChangedEventArgs(old, value));
            }
        }

        public Task<bool> Open(Uri uri)
        {
            Source = uri;
            position = TimeSpan.Zero;
            SetState(MediaPlaybackState.Pause);
            return Task.FromResult(true);
        }

        public Task<bool> Play() => Task.FromResult(SetState(MediaPlaybackState.Play));

        public Task<bool> Pause() => Task.FromResult(SetState(MediaPlaybackState.Pause));

        public Task<bool> Close()
        {
            Source = null;
            return Task.FromResult(SetState(MediaPlaybackState.Close));
        }

        private bool SetState(MediaPlaybackState newState)
        {
            var old = state;
            state = newState;
            if (old != newState)
                MediaStateChanged?.Invoke(this, new MediaStateChangedEventArgs(old, newState));
            return Source != null || newState == MediaPlaybackState.Close;
        }
    }
}
