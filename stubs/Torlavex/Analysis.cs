// Stand-in for the vendor's analytics service (Torlavex SDK, not available here): events and
// exceptions are kept in memory in the order sent; nothing goes to a server.
using System;
using System.Collections.Generic;
using Torlavex.Analysis.Models;

namespace Torlavex.AppBase.Analysis
{
    public class AnalysisService
    {
        private readonly List<CustomEventData> events = new List<CustomEventData>();
        private readonly List<Exception> exceptions = new List<Exception>();

        public IReadOnlyList<CustomEventData> Events => events;
        public IReadOnlyList<Exception> Exceptions => exceptions;

        public void SendEvent(CustomEventData data)
        {
            lock (events) events.Add(data);
        }

        public void SendExceptionEvent(Exception e)
        {
            lock (exceptions) exceptions.Add(e);
        }
    }
}

namespace Torlavex.Analysis.Models
{
    public class CustomEventData
    {
        public string EventName { get; set; }
        public CustomEventParams Params { get; set; }
    }

    public class CustomEventParams : Dictionary<string, object>
    {
    }
}
