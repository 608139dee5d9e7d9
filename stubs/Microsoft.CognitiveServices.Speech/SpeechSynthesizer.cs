// Stand-in for the Azure Speech SDK's synthesis (Microsoft.CognitiveServices.Speech), which is not
// served as a package here: the Azure speech service cannot be reached from here, so listing
// voices and speaking fail with an HttpRequestException, as an unreachable service does. Only the
// members the suite calls: the configuration on a subscription key and region, the synthesizer,
// its results and its bookmark event.
using System;
using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;
using Microsoft.CognitiveServices.Speech.Audio;

namespace Microsoft.CognitiveServices.Speech
{
    public enum SpeechSynthesisOutputFormat
    {
        Riff16Khz16BitMonoPcm = 2,
        Riff24Khz16BitMonoPcm = 11,
        Riff48Khz16BitMonoPcm = 21
    }

    public enum ResultReason
    {
        Canceled = 1,
        SynthesizingAudioCompleted = 10,
        VoicesListRetrieved = 23
    }

    public sealed class SpeechConfig
    {
        private SpeechConfig(string subscriptionKey, string region)
        {
            SubscriptionKey = subscriptionKey;
            Region = region;
        }

        public static SpeechConfig FromSubscription(string subscriptionKey, string region)
        {
            if (string.IsNullOrWhiteSpace(subscriptionKey)) throw new ArgumentNullException(nameof(subscriptionKey));
            if (string.IsNullOrWhiteSpace(region)) throw new ArgumentNullException(nameof(region));
            return new SpeechConfig(subscriptionKey, region);
        }

        public string SubscriptionKey { get; }

        public string Region { get; }

        public SpeechSynthesisOutputFormat OutputFormat { get; private set; } = SpeechSynthesisOutputFormat.Riff16Khz16BitMonoPcm;

        public void SetSpeechSynthesisOutputFormat(SpeechSynthesisOutputFormat format) => OutputFormat = format;
    }

    public sealed class SynthesisVoicesResult
    {
        public ResultReason Reason { get; internal set; }

        public IReadOnlyCollection<VoiceInfo> Voices { get; internal set; } = new List<VoiceInfo>();

        public string ErrorDetails { get; internal set; } = "";
    }

    public sealed class SpeechSynthesisResult
    {
        public ResultReason Reason { get; internal set; }

        public byte[] AudioData { get; internal set; } = new byte[0];
    }

    public sealed class SpeechSynthesisBookmarkEventArgs : EventArgs
    {
        public SpeechSynthesisBookmarkEventArgs(ulong audioOffset, string text)
        {
            AudioOffset = audioOffset;
            Text = text;
        }

        /// <summary>The position in the audio, in ticks of 100 ns.</summary>
        public ulong AudioOffset { get; }

        public string Text { get; }
    }

    public sealed class SpeechSynthesizer : IDisposable
    {
        private readonly SpeechConfig _config;

        public SpeechSynthesizer(SpeechConfig config, AudioConfig audioConfig)
        {
            _config = config ?? throw new ArgumentNullException(nameof(config));
        }

        public event EventHandler<SpeechSynthesisBookmarkEventArgs> BookmarkReached;

        public Task<SynthesisVoicesResult> GetVoicesAsync(string locale = "") => Unreachable<SynthesisVoicesResult>();

        public Task<SpeechSynthesisResult> SpeakSsmlAsync(string ssml) => Unreachable<SpeechSynthesisResult>();

        private Task<T> Unreachable<T>()
        {
            var tcs = new TaskCompletionSource<T>();
            tcs.SetException(new HttpRequestException($"The Azure speech service in {_config.Region} cannot be reached."));
            return tcs.Task;
        }

        public void Dispose()
        {
            BookmarkReached = null;
        }
    }
}

namespace Microsoft.CognitiveServices.Speech.Audio
{
    public sealed class AudioConfig
    {
        private AudioConfig() { }
    }
}
