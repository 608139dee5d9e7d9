// Stand-in for Mindscape.Raygun4Net's RaygunClient: the crash-reporting service cannot be reached
// here, so a report is written to the trace listeners instead of being sent. Only the members the
// suite calls: the constructor taking the API key, User, and Send with tags and custom data.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Text;

namespace Mindscape.Raygun4Net
{
    public class RaygunClient
    {
        private readonly string _apiKey;

        public RaygunClient(string apiKey)
        {
            if (string.IsNullOrEmpty(apiKey)) throw new ArgumentException("An API key is required.", nameof(apiKey));
            _apiKey = apiKey;
        }

        /// <summary>The user the reports are attributed to.</summary>
        public string User { get; set; }

        public void Send(Exception exception)
        {
            Send(exception, null, null);
        }

        public void Send(Exception exception, IList<string> tags)
        {
            Send(exception, tags, null);
        }

        public void Send(Exception exception, IList<string> tags, IDictionary userCustomData)
        {
            if (exception == null) return;
            var report = new StringBuilder("Crash report");
            if (!string.IsNullOrEmpty(User)) report.Append(" for ").Append(User);
            report.Append(": ").Append(exception.GetType().FullName).Append(": ").Append(exception.Message);
            if (tags != null && tags.Count > 0) report.Append(" [").Append(string.Join(", ", tags)).Append(']');
            if (userCustomData != null)
            {
                foreach (DictionaryEntry entry in userCustomData)
                    report.AppendLine().Append("  ").Append(entry.Key).Append(" = ").Append(entry.Value);
            }
            Trace.WriteLine(report.ToString(), "Raygun");
        }
    }
}
