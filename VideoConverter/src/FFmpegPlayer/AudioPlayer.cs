/*
 * The audio player of the audio clip window (AudioClipViewModel.audioPlayer). Playback itself goes
 * through FFmpeg.Util.FFplayAudioUtil; the view model calls no member of the player.
 */
namespace VideoConverter.FFmpegPlayer
{
    public class AudioPlayer
    {
    }
}
