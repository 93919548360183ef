/*
 * Simulates playback progress with one shared DispatcherTimer that adds a fixed step to an elapsed
 * count in milliseconds on each tick and reports it through PlayDelegate. StartToTime sets the
 * length and starting point and starts a new timer. PauseTo and CountineTo stop and restart that
 * same timer while keeping the count, and StopTo discards the timer. Once the count reaches the
 * total, it resets to zero, the timer stops and the delegate is told playback is over.
 */
using System;
using System.Windows.Threading;

namespace VideoConverter.Help
{
    public  class AudioPlayTimeHelp
    {
        /// <summary>
        /// 时间间隔；默认为500毫秒
        /// </summary>
        public static double _intervalMs = 500;//时间间隔参数；
        public static DispatcherTimer _timer;

        public delegate void AudioPlayDelegate(double timeSpan,bool isOver);

        public static AudioPlayDelegate PlayDelegate { get; set; }
        public static TimeSpan TotalSpan { get; set; }
        public static double CurrentPlayTimes { get; set; }


        /// <summary>
        /// StartTimes is in milliseconds, the unit compared against TotalSpan.TotalMilliseconds on
        /// each tick.
        /// </summary>
        public static void StartToTime(TimeSpan timeSpan,double StartTimes)
        { 
            TotalSpan = timeSpan;
            if (_timer!=null)
            {
                _timer.Stop();
            }
            CurrentPlayTimes =StartTimes;
            _timer = new System.Windows.Threading.DispatcherTimer();
            _timer.Tick += Timer_Tick;
            _timer.Interval = TimeSpan.FromMilliseconds(_intervalMs);
            _timer.Start();
        }




        
        /// <summary>
        /// 定时器；
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private static void Timer_Tick(object sender, EventArgs e)
        {
            try
            {
                bool isOver = false;
                if (_timer!=null)
                {
                    // The step equals the tick interval, so the count follows real time. With a
                    // total of 3 s and a start of 1000 ms, the ticks report 1500, 2000 and 2500.
                    // At 3000 the total is reached, so the delegate gets 0 with isOver true.
                    CurrentPlayTimes = _intervalMs + CurrentPlayTimes;
                    if (CurrentPlayTimes>=TotalSpan.TotalMilliseconds)
                    {
                        CurrentPlayTimes = 0;
                        _timer?.Stop();
                        isOver = true;
                    }
                }
                else
                {
                    _timer?.Stop();
                }
                 

                PlayDelegate?.Invoke(CurrentPlayTimes, isOver);
            }
            catch (Exception ex)
            {
                _timer?.Stop();
            }
        }

        public static void StopTo()
        {
            if (_timer==null)
            {
                return;
            }
            _timer?.Stop();
            // With the field cleared, PauseTo and CountineTo return at once until StartToTime runs
            // again.
            _timer = null;
        }

        public static void PauseTo()
        {
            if (_timer == null)
            {
                return;
            }
            _timer?.Stop(); 
        }
        public static void CountineTo()
        {
            if (_timer == null)
            {
                return;
            }
            _timer?.Start();
        }

    }
}
