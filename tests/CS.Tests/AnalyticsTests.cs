/*
 * Checks that the analytics helper refuses use before Init, and that after Init its custom events
 * and exceptions reach the in-memory lists of the analysis service on AppManager.Current.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using BrabeRio;
using Torlavex.AppBase;
using Xunit;

namespace CS.Tests
{
    public class AnalyticsTests
    {
        [Fact]
        public void BrabeRioHelper_RefusesBeforeInit_AndReportsAfter()
        {
            // Reading the instance before Init is expected to throw, which holds only if nothing
            // earlier in the test run has called Init.
            Assert.Throws<ArgumentNullException>(() => BrabeRioHelper.brabeRioHelper);

            BrabeRioHelper.Init();
            var pairs = new List<KeyValuePair<string, object>>
            {
                new KeyValuePair<string, object>("Location", "home"),
                new KeyValuePair<string, object>("count", 2),
            };
            BrabeRioHelper.brabeRioHelper.ReportCustomEvent("cs_tests_event", pairs);
            // A null pair list is expected to arrive as an empty Params dictionary, not as null.
            BrabeRioHelper.brabeRioHelper.ReportCustomEvent("cs_tests_bare", null);
            var error = new InvalidOperationException("cs tests");
            BrabeRioHelper.brabeRioHelper.ReportException(error);

            var analysis = AppManager.Current.Analysis;
            // The lists on the one shared AppManager keep every event sent in the run, so each
            // event is looked up by its own unique name.
            var sent = analysis.Events.Single(e => e.EventName == "cs_tests_event");
            Assert.Equal("home", sent.Params["Location"]);
            Assert.Equal(2, sent.Params["count"]);
            Assert.Empty(analysis.Events.Single(e => e.EventName == "cs_tests_bare").Params);
            Assert.Contains(error, analysis.Exceptions);
        }
    }
}
