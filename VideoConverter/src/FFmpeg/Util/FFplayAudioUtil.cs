/*
 * Plays audio with ffplay for the audio clip window. One player runs at a time: a new play ends the
 * one before. FFplayDelegate is raised with each started ffplay process and the second it starts
 * from, so that the window can take in the player's own window; PlayProgressDelegate is raised with
 * the playing position in seconds, read from the status line ffplay writes to its error output.
 */
using System;
using System.Diagnostics;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;

namespace VideoConverter.FFmpeg.Util
{
    public class FFplayAudioUtil
    {
        public static event Action<Process, double> FFplayDelegate;
        public static event Action<double> PlayProgressDelegate;

        private static Process current;

        public static void ExecuteFFplayCommand(string arguments, string outPath, double startSeconds)
        {
            FFPlayToStop();
            try
            {
                Process process = FFmpegUtil.StartProcess(FFmpegUtil.FFplayPath, arguments);
                current = process;
                process.BeginOutputReadLine();
                FFplayDelegate?.Invoke(process, startSeconds);
                var status = new StringBuilder();
                int c;
                // ffplay ends its status lines with '\r', so they are read a character at a time.
                while ((c = process.StandardError.Read()) != -1)
                {
                    if (c != '\r' && c != '\n')
                    {
                        status.Append((char)c);
                        continue;
                    }
                    double seconds;
                    if (TryParsePosition(status.ToString(), out seconds))
                        PlayProgressDelegate?.Invoke(seconds);
                    status.Clear();
                }
            }
            catch (Exception e)
            {
                Console.WriteLine(e.Message);
            }
        }

        /// <summary>"  12.34 M-A:  0.000 fd=   0 ..." gives 12.34.</summary>
        public static bool TryParsePosition(string status, out double seconds)
        {
            seconds = 0;
            Match match = Regex.Match(status, @"^\s*(-?\d+(\.\d+)?)\s+(M-A|A-V|M-V):");
            return match.Success && double.TryParse(match.Groups[1].Value, NumberStyles.Float, CultureInfo.InvariantCulture, out seconds);
        }

        public static void FFPlayToStop()
        {
            Process process = current;
            current = null;
            try
            {
                if (process != null && !process.HasExited)
                    process.Kill();
            }
            catch (Exception)
            {
            }
        }
    }
}
