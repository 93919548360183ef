/*
 * Program-wide requests that the main window's view model answers: contact us, the VIP page (with
 * the source that asks for it) and the company's products.
 */
using System;

namespace VideoConverter.Help
{
    public class EventHelp
    {
        public static event Action ContactUs;
        public static event Action<string> OpenVipUs;
        public static event Action OpenPruductUs;

        public static void ContactUsTriggering()
        {
            ContactUs?.Invoke();
        }
    }
}
