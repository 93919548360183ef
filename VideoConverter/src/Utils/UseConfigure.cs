/*
 * Holds the key name used for the first launch time setting.
 */
namespace VideoConverter.Utils
{
public class UseConfigure
{
        public const string FirstLaunchTime = "first_launch_time";
    }
}
