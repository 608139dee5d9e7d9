// Stand-in for Google's Cloud Text-to-Speech client (v1beta1), which is not served as a package here:
// the service cannot be reached from here, so listing voices and synthesizing speech fail with an
// HttpRequestException, as an unreachable service does. Only the members the suite calls: the
// client, the voice list request and response, and the synthesis input, voice, audio settings and
// response.
using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;
using Google.Protobuf;

namespace Google.Cloud.TextToSpeech.V1Beta1
{
    public enum AudioEncoding
    {
        Unspecified = 0,
        Linear16 = 1,
        Mp3 = 2
    }

    public sealed class ListVoicesRequest
    {
        public string LanguageCode { get; set; } = "";
    }

    public sealed class ListVoicesResponse
    {
        public List<Voice> Voices { get; } = new List<Voice>();
    }

    public sealed class SynthesisInput
    {
        public string Text { get; set; } = "";

        public string Ssml { get; set; } = "";
    }

    public sealed class VoiceSelectionParams
    {
        public string LanguageCode { get; set; } = "";

        public string Name { get; set; } = "";
    }

    public sealed class AudioConfig
    {
        public AudioEncoding AudioEncoding { get; set; }

        public double SpeakingRate { get; set; }

        public int SampleRateHertz { get; set; }
    }

    public sealed class SynthesizeSpeechResponse
    {
        public ByteString AudioContent { get; set; } = ByteString.Empty;
    }

    public sealed class TextToSpeechClient
    {
        private TextToSpeechClient() { }

        public static Task<TextToSpeechClient> CreateAsync() => Task.FromResult(new TextToSpeechClient());

        public Task<ListVoicesResponse> ListVoicesAsync(ListVoicesRequest request) => Unreachable<ListVoicesResponse>();

        public Task<SynthesizeSpeechResponse> SynthesizeSpeechAsync(SynthesisInput input, VoiceSelectionParams voice, AudioConfig audioConfig) => Unreachable<SynthesizeSpeechResponse>();

        private static Task<T> Unreachable<T>()
        {
            var tcs = new TaskCompletionSource<T>();
            tcs.SetException(new HttpRequestException("The Google Cloud Text-to-Speech service cannot be reached."));
            return tcs.Task;
        }
    }
}
