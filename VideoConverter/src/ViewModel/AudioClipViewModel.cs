/*
 * Drives the audio clip window. It holds the start and end time strings, volume, play flag and
 * progress shown there, and forwards play, pause and clip-point actions to the open
 * ClipSettingWindow, which it finds by scanning Application.Current.Windows. Playback starts by
 * launching ffplay through FFplayAudioUtil on a background task. MediaFileModel must be set before
 * LoadCommand runs, because loading reads its Duration and FilePath. Confirming raises the static
 * ConfigDelegate with the chosen start, end, volume and media, then stops playback and closes the
 * window; cancelling only closes.
 */
using System;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using System.Timers;
using System.Windows;
using VideoConverter.FFmpeg.Util;
using VideoConverter.FFmpegPlayer;
using VideoConverter.Mvvm;
using VideoConverter.View;

namespace VideoConverter.ViewModel
{
    public class AudioClipViewModel : ViewModelBase
    {
        private Model.MediaFileModel mediaFileModel = null;
     
        public Model.MediaFileModel MediaFileModel
        {
            get {return mediaFileModel; }
            set {  mediaFileModel = value;  }
        }

        public AudioPlayer audioPlayer;


        private double progress = 0;

        public double Progress
        {
            get { return progress; }
            set { Set(nameof(Progress), ref progress, value, true); }
        }

        private string startTimes = "00:00:00.000";

        public string StartTimes
        {
            get { return startTimes; }
            set { Set(nameof(StartTimes), ref startTimes, value, true); }
        }

        private string endTimes = "00:00:00.000";

        public string EndTimes
        {
            get { return endTimes; }
            set { Set(nameof(EndTimes), ref endTimes, value, true); }
        }



        private TimeSpan progressTimeSpan = TimeSpan.Zero;

        public TimeSpan ProgressTimeSpan
        {
            get { return progressTimeSpan; }
            set { Set(nameof(ProgressTimeSpan), ref progressTimeSpan, value, true); }
        }


        private TimeSpan maxTimesSpan = TimeSpan.Zero;

        public TimeSpan MaxTimesSpan
        {
            get { return maxTimesSpan; }
            set { Set(nameof(MaxTimesSpan), ref maxTimesSpan, value, true); }
        }

        /// <summary>
        /// Starts at 1 and is the value reported through ConfigDelegate; FastForward passes
        /// SliderValue to ffplay, not this value.
        /// </summary>
        private double voiceVolume = 1;

        public double VoiceVolume
        {
            get { return voiceVolume; }
            set { Set(nameof(VoiceVolume), ref voiceVolume, value, true); }
        }


        private bool isPlay = false;

        public bool IsPlay
        {
            get { return isPlay; }
            set { Set(nameof(IsPlay), ref isPlay, value, true); }
        }

        private bool isShowVoice = false;

        public bool IsShowVoice
        {
            get { return isShowVoice; }
            set { Set(nameof(IsShowVoice), ref isShowVoice, value, true); }
        }

        /// <summary>
        /// Passed to ffplay's -volume option, which takes 0 to 100, so the default of 100 is full
        /// volume.
        /// </summary>
        private double sliderValue = 100;

        public double SliderValue
        {
            get { return sliderValue; }
            set { Set(nameof(SliderValue), ref sliderValue, value, true); }
        }


        public RelayCommand ConfigCommand { get; set; }

        public AudioClipViewModel()
        {
            CloseCommand = new RelayCommand(OnClose);
            LoadCommand = new RelayCommand(OnLoad);
            ChangeStartTimeCommand = new RelayCommand(ChangeStartTime);
            ChangeEndTimeCommand = new RelayCommand(ChangeEndTime);
            PlayCommand = new RelayCommand(OnPlay);
            OpenVolumeCammand = new RelayCommand(OpenVolume);
            CancelClipCommand = new RelayCommand(CancelClip);
            ConfigCommand = new RelayCommand(ConfigClip);
        }


        /// <summary>
        /// Static, so every subscriber hears each confirmed clip; the arguments are start text, end
        /// text, volume and media, in that order.
        /// </summary>
        public static event Action<string, string, double, VideoConverter.Model.MediaFileModel> ConfigDelegate;

        public void SliderEnd()
        {
        
        }

        public void SliderStart()
        {

         
        }



        private void OpenVolume()
        {

            // Only toggles the flag that shows the volume panel; no playback call is made.
            IsShowVoice = !IsShowVoice;
        }




        private void ChangeStartTime()
        {
            var currentWindow = this.GetCurrentWindow();
            currentWindow.Activate();
           // Pauses first if playing: IsPlay becomes false, so OnlyToPause receives true.
           if(IsPlay)
            {
                IsPlay = false;
                currentWindow.OnlyToPause(!IsPlay);
            }
            currentWindow.SetClipStartPoint();
            // IsPlay is false on both paths at this point, so OnPlay's toggle always leaves it
            // true and PauseTo receives true.
            OnPlay();
        }

        /// <summary>
        /// The same pause as the clip-point commands, but without resuming; when already paused it
        /// only activates the window.
        /// </summary>
        public void OnlyPauseAudio()
        {
            var currentWindow = this.GetCurrentWindow();
            currentWindow.Activate();
            if (IsPlay)
            {
                IsPlay = false;
                currentWindow.OnlyToPause(!IsPlay);
            }
         
        }



        private void ChangeEndTime()
        {

            var currentWindow = this.GetCurrentWindow();
            currentWindow.Activate();
            if (IsPlay)
            {
                IsPlay = false;
                currentWindow.OnlyToPause(!IsPlay);
            }
            currentWindow.SetClipEndPoint();
            OnPlay();
        }

        /// <summary>
        /// Only true has an effect; passing false leaves the window's volume untouched.
        /// </summary>
        public void SetVolumZero(bool isZero)
        {
            if(isZero)
            {
  

                var currentWindow = this.GetCurrentWindow();
                currentWindow.Activate();
                currentWindow.SetVoluemZero(isZero);
            }
         
        }

        public void OnPlay()
        {

            // Flips the flag first and then sends the new value to PauseTo, so the window always
            // gets the state the view model now shows.
            if (IsPlay)
            {
                IsPlay = false;
            }
            else
            {
                IsPlay = true;
            }
            var currentWindow = this.GetCurrentWindow();
            currentWindow.Activate();
            currentWindow.PauseTo(IsPlay);
        }

        public void ReStart()
        {
            // Forces the playing state whatever the previous flag was.
            IsPlay = true;
            var currentWindow = this.GetCurrentWindow();
            currentWindow.Activate();
            currentWindow.ReStartAudio();
        }

        private void OnLoad()
        {
            Progress = 0;
            ProgressTimeSpan = TimeSpan.FromSeconds(0);
            // The maximum span equals the media duration, and the end time defaults to it; for
            // example, 83.5 seconds shows as 00:01:23.500.
            MaxTimesSpan = TimeSpan.FromSeconds(MediaFileModel.Duration.TotalSeconds); ;
            var times = TimeSpan.FromSeconds(MediaFileModel.Duration.TotalSeconds);
				EndTimes = times.ToString(@"hh\:mm\:ss\.fff");
            var win = GetCurrentWindow();
            win.SetPreviousTimes("", EndTimes);
        
            // ffplay runs off the UI thread; -showmode 1 draws audio waves in a borderless 819 by
            // 340 window.
            _ = Task.Run(() =>
            {
                IsPlay = true;
                FFplayAudioUtil.ExecuteFFplayCommand($"-showmode 1 -noborder -x 819 -y 340 -i \"{MediaFileModel.FilePath}\"", "", 0);
            });
        }
        public void FastForward(double times)
        {  
                IsPlay = true;
        // The hh:mm:ss format drops fractions, so a seek to 75.8 seconds starts ffplay at
        // 00:01:15.
        var s =        TimeSpan.FromSeconds(times).ToString(@"hh\:mm\:ss"); ;
        FFplayAudioUtil.ExecuteFFplayCommand($"-showmode 1 -noborder -x 819 -y 340 -ss \"{s}\" -volume {sliderValue} -i \"{MediaFileModel.FilePath}\"", "", times);
      }

        public  RelayCommand OpenVolumeCammand { get; set; }

        public RelayCommand CancelClipCommand { get;set; }

        public RelayCommand StartTimeBoxChanageCommand { get;set; }

        public RelayCommand LoadCommand { get; set; }
        public RelayCommand CloseCommand { get; set; }

        public RelayCommand ChangeStartTimeCommand { get; set; }

        public RelayCommand ChangeEndTimeCommand { get; set; }

        public RelayCommand PlayCommand { get; set; }



        private void OnClose()
        {

            // Stops ffplay before closing; any exception is caught and discarded, so closing never
            // throws to the caller.
            try {

                FFplayAudioUtil.FFPlayToStop();

                var current= GetCurrentWindow();
                // The window is null when no ClipSettingWindow is open, and the null checks then
                // skip both calls.
                current?.FreeHandle();
                current?.Close();
            }
            catch(Exception e)
            {

            }

        }

        private void CancelClip()
        {
            OnClose();
        }

        private void ConfigClip()
        {
            // Subscribers receive the values before playback stops and the window closes.
            ConfigDelegate?.Invoke(StartTimes, EndTimes, VoiceVolume, MediaFileModel);
            OnClose();
        }





        public ClipSettingWindow  GetCurrentWindow()
        {
            try
            {
                // Returns the first ClipSettingWindow found, or null if none is open or the scan
                // throws.
                foreach (var win in Application.Current.Windows)
                {
                    if (win is ClipSettingWindow)
                        return win as ClipSettingWindow;
                }
            }
            catch(Exception e)
            {
            }
            return null;
            
        }

        public void ChangeTimeValue(string times ,int type=0)
        {

            // A type of 0 sets the start time; every other value sets the end time.
            if( type == 0)
            {
                StartTimes = times;
            }
            else
            {
                EndTimes = times;
            }
        }

    }


}
