using System;
using System.IO;
using System.Windows.Forms;

namespace VideoConverterConfig
{
    public static class AppUtils
    {
        /// <summary>
        /// Gets the installation unix time in milliseconds
        /// </summary>
        public static long GetInstallTime()
        {
            return new DateTimeOffset(GetInstallDateTime()).ToUnixTimeMilliseconds();
        }

        /// <summary>
        /// Gets the update unix time in milliseconds
        /// </summary>
        public static long GetUpdateTime()
        {
            return new DateTimeOffset(GetUpdateDateTime()).ToUnixTimeMilliseconds();
        }

        /// <summary>
        /// Gets the installation datetime of the application
        /// </summary>
        public static DateTime GetInstallDateTime()
        {
            return Directory.GetCreationTime(AppDomain.CurrentDomain.BaseDirectory);
        }

        /// <summary>
        /// Gets the update datetime of the application 
        /// </summary>
        public static DateTime GetUpdateDateTime()
        {
            var lastUpdate = File.GetCreationTime(Application.ExecutablePath);
            if (GetInstallDateTime() > lastUpdate)
                return GetInstallDateTime();
            
            return lastUpdate;
        }
    }
}
