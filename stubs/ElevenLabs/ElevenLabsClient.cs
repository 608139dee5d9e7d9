// Stand-in for the ElevenLabs .NET client library (not served as a package here): the ElevenLabs
// service cannot be reached from here, so every endpoint call fails with an HttpRequestException,
// as an unreachable service does. Only the members the suite calls: the client on an API key, its
// models, voices and text-to-speech endpoints, and the model, voice and voice settings types.
using System;
using System.Collections.Generic;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;
using ElevenLabs.Models;
using ElevenLabs.Voices;

namespace ElevenLabs
{
    public sealed class ElevenLabsClient
    {
        public ElevenLabsClient(string apiKey = null)
        {
            ApiKey = apiKey;
            ModelsEndpoint = new ModelsEndpoint(this);
            VoicesEndpoint = new VoicesEndpoint(this);
            TextToSpeechEndpoint = new TextToSpeechEndpoint(this);
        }

        internal string ApiKey { get; }

        public ModelsEndpoint ModelsEndpoint { get; }

        public VoicesEndpoint VoicesEndpoint { get; }

        public TextToSpeechEndpoint TextToSpeechEndpoint { get; }

        internal Task<T> SendAsync<T>()
        {
            if (string.IsNullOrWhiteSpace(ApiKey))
                throw new InvalidOperationException("No ElevenLabs API key is set.");
            var tcs = new TaskCompletionSource<T>();
            tcs.SetException(new HttpRequestException("The ElevenLabs service cannot be reached."));
            return tcs.Task;
        }
    }

    public sealed class TextToSpeechEndpoint
    {
        private readonly ElevenLabsClient _client;

        internal TextToSpeechEndpoint(ElevenLabsClient client) { _client = client; }

        /// <summary>Renders text in a voice to an audio file in saveDirectory; returns the file's path.</summary>
        public Task<string> TextToSpeechAsync(string text, Voice voice, VoiceSettings voiceSettings = null, Model model = null,
                                              string saveDirectory = null, bool deleteCachedFile = false,
                                              CancellationToken cancellationToken = default(CancellationToken))
        {
            if (string.IsNullOrWhiteSpace(text)) throw new ArgumentNullException(nameof(text));
            if (voice == null) throw new ArgumentNullException(nameof(voice));
            return _client.SendAsync<string>();
        }
    }
}

namespace ElevenLabs.Models
{
    public sealed class Model
    {
        public Model(string id, string name = null, string description = null)
        {
            Id = id;
            Name = name;
            Description = description;
        }

        public string Id { get; }

        public string Name { get; }

        public string Description { get; }

        public static Model MonoLingualV1 { get; } = new Model("eleven_monolingual_v1");

        public static Model MultiLingualV1 { get; } = new Model("eleven_multilingual_v1");
    }

    public sealed class ModelsEndpoint
    {
        private readonly ElevenLabsClient _client;

        internal ModelsEndpoint(ElevenLabsClient client) { _client = client; }

        public Task<IReadOnlyList<Model>> GetModelsAsync() => _client.SendAsync<IReadOnlyList<Model>>();
    }
}

namespace ElevenLabs.Voices
{
    public sealed class VoiceSettings
    {
        public VoiceSettings(float stability = 0.5f, float similarityBoost = 0.75f, float style = 0f, bool speakerBoost = true, float speed = 1f)
        {
            Stability = stability;
            SimilarityBoost = similarityBoost;
            Style = style;
            SpeakerBoost = speakerBoost;
            Speed = speed;
        }

        /// <summary>0 to 1.</summary>
        public float Stability { get; set; }

        /// <summary>0 to 1.</summary>
        public float SimilarityBoost { get; set; }

        /// <summary>0 to 1.</summary>
        public float Style { get; set; }

        public bool SpeakerBoost { get; set; }

        public float Speed { get; set; }
    }

    public sealed class Voice
    {
        public Voice(string id, string name = null, IReadOnlyDictionary<string, string> labels = null,
                     IReadOnlyList<string> highQualityBaseModelIds = null, VoiceSettings settings = null)
        {
            Id = id;
            Name = name;
            Labels = labels;
            HighQualityBaseModelIds = highQualityBaseModelIds;
            Settings = settings;
        }

        public string Id { get; }

        public string Name { get; }

        public IReadOnlyDictionary<string, string> Labels { get; }

        public IReadOnlyList<string> HighQualityBaseModelIds { get; }

        public VoiceSettings Settings { get; }
    }

    public sealed class VoicesEndpoint
    {
        private readonly ElevenLabsClient _client;

        internal VoicesEndpoint(ElevenLabsClient client) { _client = client; }

        public Task<IReadOnlyList<Voice>> GetAllVoicesAsync() => _client.SendAsync<IReadOnlyList<Voice>>();

        public Task<Voice> GetVoiceAsync(string voiceId, bool withSettings = true)
        {
            if (string.IsNullOrWhiteSpace(voiceId)) throw new ArgumentNullException(nameof(voiceId));
            return _client.SendAsync<Voice>();
        }

        public Task<VoiceSettings> GetVoiceSettingsAsync(string voiceId)
        {
            if (string.IsNullOrWhiteSpace(voiceId)) throw new ArgumentNullException(nameof(voiceId));
            return _client.SendAsync<VoiceSettings>();
        }

        public Task<VoiceSettings> GetDefaultVoiceSettingsAsync() => _client.SendAsync<VoiceSettings>();
    }
}
