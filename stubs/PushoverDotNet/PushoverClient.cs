// Stand-in for the PushoverDotNet client library (not served as a package here): the Pushover
// service cannot be reached from here, so a push checks its message as the service would and then
// fails with an HttpRequestException, as an unreachable service does. Only the members the suite
// calls: the client on an application key, the message and its priorities.
using System;
using System.Net.Http;

namespace PushoverDotNet
{
    /// <summary>Pushover's message priorities, with the numbers the service uses.</summary>
    public enum MessagePriority
    {
        Lowest = -2,
        Low = -1,
        Normal = 0,
        High = 1,
        Emergency = 2
    }

    public class PushoverMessageBase
    {
        public string User { get; set; }

        public string Title { get; set; }

        public string Message { get; set; }

        public MessagePriority Priority { get; set; } = MessagePriority.Normal;

        /// <summary>Seconds between repeats of an emergency message.</summary>
        public int? Retry { get; set; }

        /// <summary>Seconds after which an emergency message stops repeating.</summary>
        public int? Expiration { get; set; }
    }

    public class PushoverClient
    {
        private readonly string _appKey;

        public PushoverClient(string appKey)
        {
            _appKey = appKey;
        }

        public void Push(PushoverMessageBase message)
        {
            if (message == null) throw new ArgumentNullException(nameof(message));
            if (string.IsNullOrWhiteSpace(_appKey)) throw new ArgumentException("No Pushover application key is set.");
            if (string.IsNullOrWhiteSpace(message.User)) throw new ArgumentException("No Pushover user key is given.");
            if (string.IsNullOrEmpty(message.Message)) throw new ArgumentException("The Pushover message is empty.");
            if (message.Priority == MessagePriority.Emergency && (message.Retry == null || message.Expiration == null))
                throw new ArgumentException("An emergency Pushover message needs a retry and an expiration.");
            throw new HttpRequestException("The Pushover service cannot be reached.");
        }
    }
}
