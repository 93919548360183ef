/*
 * Entry point that passes its arguments unchanged to VideoConverter.Program.Main.
 */
using System;

namespace VideoConverterLauncher
{
    class Program
    {
        /// <summary>
        /// Main thread runs single-threaded apartment, as WPF requires.
        /// </summary>
        [STAThread]
        public static void Main(string[] args)
        {
            VideoConverter.Program.Main(args);
        }
    }
}
