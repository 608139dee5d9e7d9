/*
 * Defines the client and server plumbing for a gRPC service whose wire name is
 * mediaengine.MediaEngine, carrying 46 remote methods whose requests and replies are Protocol
 * Buffers messages. Two shared helpers turn any message into bytes and back, one marshaller per
 * message type wraps them, and each method descriptor pairs a request marshaller with a response
 * marshaller under the service name. MediaEngineClient sends calls through its CallInvoker using
 * those descriptors. MediaEngineBase receives calls once BindService has paired each descriptor
 * with the matching overridable handler. Every field here is static and read-only, and the
 * initializers depend on running top to bottom: service name, then marshallers, then method
 * descriptors.
 */
#pragma warning disable 0414, 1591, 8981
#region Designer generated code

using grpc = global::Grpc.Core;

namespace GaldeLio.MyriadCoreGrpc6 {
#region Services
public static partial class MediaEngine
{
  /// <summary>
  /// Every descriptor below embeds this string, and gRPC builds each call path as
  /// /mediaengine.MediaEngine/MethodName from it, so clients and servers must agree on it exactly.
  /// It is declared first because static initializers run in the order written, and the descriptors
  /// read it while they are being built.
  /// </summary>
  static readonly string __ServiceName = "mediaengine.MediaEngine";

  /// <summary>
  /// Writes one outgoing message into the call's payload and is shared by every marshaller in this
  /// class. Messages that implement IBufferMessage are written straight into the buffer writer the
  /// context supplies, which avoids an intermediate array. Any other message is first turned into a
  /// byte array. On both paths the context is completed exactly once, which tells gRPC that the
  /// payload is finished.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static void __Helper_SerializeMessage(global::Google.Protobuf.IMessage message, grpc::SerializationContext context)
  {
    // The type test runs on the runtime object at every call, unlike the deserializer, which
    // caches its equivalent test per message type.
    if (message is global::Google.Protobuf.IBufferMessage)
    {
      // The size is computed and announced before any bytes are written, so the context knows the
      // full payload length up front rather than learning it after writing.
      context.SetPayloadLength(message.CalculateSize());
      // WriteTo serializes into the IBufferWriter obtained from the context, so the bytes land in
      // gRPC's own buffers instead of a freshly allocated array.
      global::Google.Protobuf.MessageExtensions.WriteTo(message, context.GetBufferWriter());
      // Completing with no argument signals that the payload was already supplied through the
      // buffer writer above.
      context.Complete();
      // Returning here stops the fallback below from completing the context a second time with a
      // separate copy of the same bytes.
      return;
    }
    // Fallback for messages without buffer support: ToByteArray allocates an array of the full
    // serialized size, and that array becomes the whole payload handed to Complete.
    context.Complete(global::Google.Protobuf.MessageExtensions.ToByteArray(message));
  }

  /// <summary>
  /// Caches, per message type, whether that type supports parsing from buffers. Each closed generic
  /// type, such as __Helper_MessageCache&lt;NoArgs&gt;, has its own static field, so the reflection
  /// check runs once per type instead of once per received message.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static class __Helper_MessageCache<T>
  {
    /// <summary>
    /// IsAssignableFrom asks whether T implements IBufferMessage. The answer cannot change while
    /// the process runs, so a read-only static set once is enough.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public static readonly bool IsBufferMessage = global::System.Reflection.IntrospectionExtensions.GetTypeInfo(typeof(global::Google.Protobuf.IBufferMessage)).IsAssignableFrom(typeof(T));
  }

  /// <summary>
  /// Turns a received payload into a message of type T using that type's parser. The constraint
  /// ties T to IMessage&lt;T&gt;, so each marshaller's lambda must pass the matching static Parser,
  /// for example NoArgs.Parser for NoArgs. A mismatched parser would fail to compile rather than
  /// mis-parse.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static T __Helper_DeserializeMessage<T>(grpc::DeserializationContext context, global::Google.Protobuf.MessageParser<T> parser) where T : global::Google.Protobuf.IMessage<T>
  {
    // The decision depends only on T, not on the received bytes, so the cached flag is read
    // instead of inspecting the payload.
    if (__Helper_MessageCache<T>.IsBufferMessage)
    {
      // Parses directly from the received segments as a ReadOnlySequence, so a payload spread over
      // several buffers need not be copied into one contiguous array first.
      return parser.ParseFrom(context.PayloadAsReadOnlySequence());
    }
    // For other message types the payload is copied into a newly allocated byte array and parsed
    // from there. An empty payload gives an empty array, which protobuf reads as a message with
    // every field at its default.
    return parser.ParseFrom(context.PayloadAsNewBuffer());
  }

  /// <summary>
  /// Marshallers.Create joins the shared serializer with a deserializer bound to one parser, giving
  /// one marshaller per message type. These fields sit above the method descriptors on purpose: a
  /// descriptor initialized before its marshaller would capture null. This NoArgs marshaller serves
  /// as the request side of eleven methods, from GetMachineName to StopAndClearFallbackList.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.NoArgs> __Marshaller_mediaengine_NoArgs = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.NoArgs.Parser));
  /// <summary>
  /// GStringResult is the reply type of GetMachineName, GetProfileName and
  /// GetMediaEngineInstanceGuid; those three descriptors share this one marshaller instance rather
  /// than each getting its own.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.GStringResult> __Marshaller_mediaengine_GStringResult = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.GStringResult.Parser));
  /// <summary>
  /// Used only as the reply of GetApplicationInformation; it is the single descriptor that
  /// references this field.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.GetApplicationInformationResult> __Marshaller_mediaengine_GetApplicationInformationResult = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.GetApplicationInformationResult.Parser));
  /// <summary>
  /// GetVersionResponse ends in Response while most replies here end in Result; the marshaller
  /// treats both kinds alike, and it is used only by GetApplicationVersion.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.GetVersionResponse> __Marshaller_mediaengine_GetVersionResponse = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.GetVersionResponse.Parser));
  /// <summary>
  /// GIntegerResult appears only as the reply of GetNumberPlayers, so this marshaller is used by
  /// exactly one descriptor.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.GIntegerResult> __Marshaller_mediaengine_GIntegerResult = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.GIntegerResult.Parser));
  /// <summary>
  /// Reply marshaller for GetMediaEngineSettings; it decodes with
  /// GetMediaEngineSettingsResult.Parser on the client and encodes through the shared serializer on
  /// the server.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.GetMediaEngineSettingsResult> __Marshaller_mediaengine_GetMediaEngineSettingsResult = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.GetMediaEngineSettingsResult.Parser));
  /// <summary>
  /// Reply marshaller for GetPlayersState and no other descriptor.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.GetPlayersStateResult> __Marshaller_mediaengine_GetPlayersStateResult = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.GetPlayersStateResult.Parser));
  /// <summary>
  /// Request marshaller for ReloadMediaEngineSettings, the first method in this service whose
  /// request has a type of its own instead of NoArgs.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.ReloadSettingsRequest> __Marshaller_mediaengine_ReloadSettingsRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.ReloadSettingsRequest.Parser));
  /// <summary>
  /// GBooleanResult is the reply type of 32 of the 46 methods. Changing the message definition
  /// behind it changes the reply of all of them at once, which is why a single shared marshaller is
  /// enough.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Marshaller_mediaengine_GBooleanResult = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult.Parser));
  /// <summary>
  /// Encodes the one request that opens the server stream SetupCallbackEventsConnection; on a
  /// streaming call this request is sent once, before any replies arrive.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.SetupCallbackRequest> __Marshaller_mediaengine_SetupCallbackRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.SetupCallbackRequest.Parser));
  /// <summary>
  /// Used for every message of the SetupCallbackEventsConnection stream, so its deserializer runs
  /// once per streamed item rather than once per call.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.EventDataResponse> __Marshaller_mediaengine_EventDataResponse = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.EventDataResponse.Parser));
  /// <summary>
  /// PlayerBasicRequest is the request of Close, ReCue, Play, Pause and ListClearItems; all five
  /// send the same message shape and are told apart only by the method name in the call path.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest> __Marshaller_mediaengine_PlayerBasicRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest.Parser));
  /// <summary>
  /// Shared by CueItem and PlayItem, which send identical request shapes.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.PlayerItemRequest> __Marshaller_mediaengine_PlayerItemRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.PlayerItemRequest.Parser));
  /// <summary>
  /// Shared by CueItemSegment and PlayItemSegment as their request type.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.PlayerItemSegmentRequest> __Marshaller_mediaengine_PlayerItemSegmentRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.PlayerItemSegmentRequest.Parser));
  /// <summary>
  /// Request marshaller for CueList alone; ListClearItems uses PlayerBasicRequest instead.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.CueListRequest> __Marshaller_mediaengine_CueListRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.CueListRequest.Parser));
  /// <summary>
  /// Request marshaller used only by SeekItem.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.SeekItemRequest> __Marshaller_mediaengine_SeekItemRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.SeekItemRequest.Parser));
  /// <summary>
  /// Shared by SeekActualPosition and SeekPosition, which send the same request shape under
  /// different method names.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.SeekPositionRequest> __Marshaller_mediaengine_SeekPositionRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.SeekPositionRequest.Parser));
  /// <summary>
  /// Shared by SeekActualPercent and SeekPercent as their request type.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.SeekPositionPercentageRequest> __Marshaller_mediaengine_SeekPositionPercentageRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.SeekPositionPercentageRequest.Parser));
  /// <summary>
  /// Request marshaller for SetFallbackMediaList; the two fallback methods that clear or stop take
  /// NoArgs instead.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.MediaListRequest> __Marshaller_mediaengine_MediaListRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.MediaListRequest.Parser));
  /// <summary>
  /// Shared by SetCurrentVolume and SetDefaultVolume. Both send the same shape, so only the method
  /// name in the call path tells the server which handler to run.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.SetVolumeRequest> __Marshaller_mediaengine_SetVolumeRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.SetVolumeRequest.Parser));
  /// <summary>
  /// Request marshaller for AddOrUpdateVolumeChange.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.VolumeChangeRequest> __Marshaller_mediaengine_VolumeChangeRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.VolumeChangeRequest.Parser));
  /// <summary>
  /// Request marshaller for RemoveVolumeChange, a different type from the add-or-update request.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.RemoveVolumeChangeRequest> __Marshaller_mediaengine_RemoveVolumeChangeRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.RemoveVolumeChangeRequest.Parser));
  /// <summary>
  /// Request side of GetVolumeChangeReferences, one of the few methods whose request and reply both
  /// have types of their own.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesRequest> __Marshaller_mediaengine_GetVolumeChangeReferencesRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesRequest.Parser));
  /// <summary>
  /// Reply side of GetVolumeChangeReferences.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesResponse> __Marshaller_mediaengine_GetVolumeChangeReferencesResponse = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesResponse.Parser));
  /// <summary>
  /// Request side of GetVolumeChanges, distinct from the references request above.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesRequest> __Marshaller_mediaengine_GetVolumeChangesRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesRequest.Parser));
  /// <summary>
  /// Reply side of GetVolumeChanges.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesResponse> __Marshaller_mediaengine_GetVolumeChangesResponse = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesResponse.Parser));
  /// <summary>
  /// Request marshaller for Fade.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.FadeRequest> __Marshaller_mediaengine_FadeRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.FadeRequest.Parser));
  /// <summary>
  /// Request marshaller for FadeTo, a separate type from FadeRequest even though both methods reply
  /// with GBooleanResult.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.FadeToRequest> __Marshaller_mediaengine_FadeToRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.FadeToRequest.Parser));
  /// <summary>
  /// Request marshaller for AddPositionNotification.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.AddPositionNotificationRequest> __Marshaller_mediaengine_AddPositionNotificationRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.AddPositionNotificationRequest.Parser));
  /// <summary>
  /// Request marshaller for RemovePositionNotification.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.RemovePositionNotificationRequest> __Marshaller_mediaengine_RemovePositionNotificationRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.RemovePositionNotificationRequest.Parser));
  /// <summary>
  /// Request marshaller for SetPreviewMode.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.SetPreviewModeRequest> __Marshaller_mediaengine_SetPreviewModeRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.SetPreviewModeRequest.Parser));
  /// <summary>
  /// Request marshaller for CompleteActiveLoop.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.CompleteActiveLoopRequest> __Marshaller_mediaengine_CompleteActiveLoopRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.CompleteActiveLoopRequest.Parser));
  /// <summary>
  /// Request side of GetActiveLoop.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopRequest> __Marshaller_mediaengine_GetActiveLoopRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopRequest.Parser));
  /// <summary>
  /// Reply side of GetActiveLoop.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopResponse> __Marshaller_mediaengine_GetActiveLoopResponse = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopResponse.Parser));
  /// <summary>
  /// Request side of GetPlayLogs.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsRequest> __Marshaller_mediaengine_GetPlayLogsRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsRequest.Parser));
  /// <summary>
  /// Reply side of GetPlayLogs.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsResponse> __Marshaller_mediaengine_GetPlayLogsResponse = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsResponse.Parser));
  /// <summary>
  /// Request marshaller for SetBRAPIKey, used by that method alone.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.SetBRAPIKeyRequest> __Marshaller_mediaengine_SetBRAPIKeyRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.SetBRAPIKeyRequest.Parser));
  /// <summary>
  /// Request marshaller for SetNowPlayingInformation; the type name, NowPlayingInfoRequest, differs
  /// from the method name, so searching by method name will not find it.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.NowPlayingInfoRequest> __Marshaller_mediaengine_NowPlayingInfoRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.NowPlayingInfoRequest.Parser));
  /// <summary>
  /// Request marshaller for ConnectToLiveEngine.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.ConnectToLiveEngineRequest> __Marshaller_mediaengine_ConnectToLiveEngineRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.ConnectToLiveEngineRequest.Parser));
  /// <summary>
  /// GVoidResult is the reply of ConnectToLiveEngine only. As the last marshaller, it finishes the
  /// set, so every marshaller exists before the first descriptor below is initialized.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.GVoidResult> __Marshaller_mediaengine_GVoidResult = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.GVoidResult.Parser));

  /// <summary>
  /// Each descriptor fixes what a call needs: its shape (unary, so one request and one reply), the
  /// service name, the method name and the two marshallers. Both sides find the handler by the path
  /// /mediaengine.MediaEngine/GetMachineName. Renaming the string breaks compatibility with peers
  /// that still use the old name, even though C# still compiles.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GStringResult> __Method_GetMachineName = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GStringResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "GetMachineName",
      __Marshaller_mediaengine_NoArgs,
      __Marshaller_mediaengine_GStringResult);

  /// <summary>
  /// Unary NoArgs to GetApplicationInformationResult; its request marshaller is the same instance
  /// used by GetMachineName.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GetApplicationInformationResult> __Method_GetApplicationInformation = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GetApplicationInformationResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "GetApplicationInformation",
      __Marshaller_mediaengine_NoArgs,
      __Marshaller_mediaengine_GetApplicationInformationResult);

  /// <summary>
  /// The C# field name and the wire name match, but the reply type is GetVersionResponse, so the
  /// client overloads below return that type.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GetVersionResponse> __Method_GetApplicationVersion = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GetVersionResponse>(
      grpc::MethodType.Unary,
      __ServiceName,
      "GetApplicationVersion",
      __Marshaller_mediaengine_NoArgs,
      __Marshaller_mediaengine_GetVersionResponse);

  /// <summary>
  /// Shares both marshallers with GetMachineName; on the wire the two calls differ only in the
  /// method-name segment of the path.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GStringResult> __Method_GetProfileName = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GStringResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "GetProfileName",
      __Marshaller_mediaengine_NoArgs,
      __Marshaller_mediaengine_GStringResult);

  /// <summary>
  /// Whatever this method returns travels inside a GStringResult; no Guid type appears anywhere in
  /// this contract, so any conversion is left to the caller.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GStringResult> __Method_GetMediaEngineInstanceGuid = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GStringResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "GetMediaEngineInstanceGuid",
      __Marshaller_mediaengine_NoArgs,
      __Marshaller_mediaengine_GStringResult);

  /// <summary>
  /// Unary call returning GIntegerResult, the only method here with that reply type.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GIntegerResult> __Method_GetNumberPlayers = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GIntegerResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "GetNumberPlayers",
      __Marshaller_mediaengine_NoArgs,
      __Marshaller_mediaengine_GIntegerResult);

  /// <summary>
  /// Unary NoArgs to GetMediaEngineSettingsResult; the reply type is used by this method alone.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GetMediaEngineSettingsResult> __Method_GetMediaEngineSettings = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GetMediaEngineSettingsResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "GetMediaEngineSettings",
      __Marshaller_mediaengine_NoArgs,
      __Marshaller_mediaengine_GetMediaEngineSettingsResult);

  /// <summary>
  /// Unary NoArgs to GetPlayersStateResult.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GetPlayersStateResult> __Method_GetPlayersState = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GetPlayersStateResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "GetPlayersState",
      __Marshaller_mediaengine_NoArgs,
      __Marshaller_mediaengine_GetPlayersStateResult);

  /// <summary>
  /// Unary ReloadSettingsRequest to GBooleanResult; it is the first descriptor listed whose request
  /// is not NoArgs.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.ReloadSettingsRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_ReloadMediaEngineSettings = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.ReloadSettingsRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "ReloadMediaEngineSettings",
      __Marshaller_mediaengine_ReloadSettingsRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// The only descriptor that is not unary. With ServerStreaming the client sends one
  /// SetupCallbackRequest and the server may write any number of EventDataResponse messages before
  /// finishing, which is why this method's client and server signatures differ from every other
  /// method's.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SetupCallbackRequest, global::GaldeLio.MyriadCoreGrpc6.EventDataResponse> __Method_SetupCallbackEventsConnection = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SetupCallbackRequest, global::GaldeLio.MyriadCoreGrpc6.EventDataResponse>(
      grpc::MethodType.ServerStreaming,
      __ServiceName,
      "SetupCallbackEventsConnection",
      __Marshaller_mediaengine_SetupCallbackRequest,
      __Marshaller_mediaengine_EventDataResponse);

  /// <summary>
  /// PlayerBasicRequest to GBooleanResult; Close shares this exact type pair with ReCue, Play,
  /// Pause and ListClearItems.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_Close = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "Close",
      __Marshaller_mediaengine_PlayerBasicRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// PlayerItemRequest to GBooleanResult, the same pair as PlayItem.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayerItemRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_CueItem = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayerItemRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "CueItem",
      __Marshaller_mediaengine_PlayerItemRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// Same request and reply types as Close; only the name string differs.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_ReCue = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "ReCue",
      __Marshaller_mediaengine_PlayerBasicRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// Identical type pair to CueItem; the server tells the two apart solely by the method name in
  /// the path.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayerItemRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_PlayItem = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayerItemRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "PlayItem",
      __Marshaller_mediaengine_PlayerItemRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// PlayerBasicRequest to GBooleanResult.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_Play = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "Play",
      __Marshaller_mediaengine_PlayerBasicRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// PlayerBasicRequest to GBooleanResult, the same pair as Play.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_Pause = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "Pause",
      __Marshaller_mediaengine_PlayerBasicRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// PlayerItemSegmentRequest to GBooleanResult, shared with PlayItemSegment.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayerItemSegmentRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_CueItemSegment = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayerItemSegmentRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "CueItemSegment",
      __Marshaller_mediaengine_PlayerItemSegmentRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// PlayerItemSegmentRequest to GBooleanResult.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayerItemSegmentRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_PlayItemSegment = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayerItemSegmentRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "PlayItemSegment",
      __Marshaller_mediaengine_PlayerItemSegmentRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// CueListRequest to GBooleanResult; CueList is the only user of CueListRequest.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.CueListRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_CueList = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.CueListRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "CueList",
      __Marshaller_mediaengine_CueListRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// Takes PlayerBasicRequest rather than CueListRequest, so it carries the same fields as Close,
  /// Play and Pause.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_ListClearItems = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "ListClearItems",
      __Marshaller_mediaengine_PlayerBasicRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// SeekItemRequest to GBooleanResult.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SeekItemRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_SeekItem = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SeekItemRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "SeekItem",
      __Marshaller_mediaengine_SeekItemRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// SeekPositionRequest to GBooleanResult, the same type pair as SeekPosition.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SeekPositionRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_SeekActualPosition = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SeekPositionRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "SeekActualPosition",
      __Marshaller_mediaengine_SeekPositionRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// SeekPositionPercentageRequest to GBooleanResult, the same type pair as SeekPercent.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SeekPositionPercentageRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_SeekActualPercent = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SeekPositionPercentageRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "SeekActualPercent",
      __Marshaller_mediaengine_SeekPositionPercentageRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// Identical types to SeekActualPosition; a server must route by method name to tell them apart.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SeekPositionRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_SeekPosition = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SeekPositionRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "SeekPosition",
      __Marshaller_mediaengine_SeekPositionRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// Identical types to SeekActualPercent.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SeekPositionPercentageRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_SeekPercent = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SeekPositionPercentageRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "SeekPercent",
      __Marshaller_mediaengine_SeekPositionPercentageRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// MediaListRequest to GBooleanResult.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.MediaListRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_SetFallbackMediaList = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.MediaListRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "SetFallbackMediaList",
      __Marshaller_mediaengine_MediaListRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// NoArgs to GBooleanResult; it sends the same empty-typed request as the information getters at
  /// the top.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_ClearFallbackMediaList = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "ClearFallbackMediaList",
      __Marshaller_mediaengine_NoArgs,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// Replies with GBooleanResult like the command methods around it, so a caller has to know per
  /// method what that boolean stands for.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_GetFallbackListRunningState = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "GetFallbackListRunningState",
      __Marshaller_mediaengine_NoArgs,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// NoArgs to GBooleanResult, the same type pair as ClearFallbackMediaList.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_StopAndClearFallbackList = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "StopAndClearFallbackList",
      __Marshaller_mediaengine_NoArgs,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// SetVolumeRequest to GBooleanResult, shared with SetDefaultVolume.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SetVolumeRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_SetCurrentVolume = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SetVolumeRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "SetCurrentVolume",
      __Marshaller_mediaengine_SetVolumeRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// Same request and reply types as SetCurrentVolume.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SetVolumeRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_SetDefaultVolume = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SetVolumeRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "SetDefaultVolume",
      __Marshaller_mediaengine_SetVolumeRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// VolumeChangeRequest to GBooleanResult.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.VolumeChangeRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_AddOrUpdateVolumeChange = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.VolumeChangeRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "AddOrUpdateVolumeChange",
      __Marshaller_mediaengine_VolumeChangeRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// RemoveVolumeChangeRequest to GBooleanResult.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.RemoveVolumeChangeRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_RemoveVolumeChange = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.RemoveVolumeChangeRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "RemoveVolumeChange",
      __Marshaller_mediaengine_RemoveVolumeChangeRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// Both sides have their own types: GetVolumeChangeReferencesRequest in,
  /// GetVolumeChangeReferencesResponse out.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesRequest, global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesResponse> __Method_GetVolumeChangeReferences = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesRequest, global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesResponse>(
      grpc::MethodType.Unary,
      __ServiceName,
      "GetVolumeChangeReferences",
      __Marshaller_mediaengine_GetVolumeChangeReferencesRequest,
      __Marshaller_mediaengine_GetVolumeChangeReferencesResponse);

  /// <summary>
  /// GetVolumeChangesRequest in, GetVolumeChangesResponse out.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesRequest, global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesResponse> __Method_GetVolumeChanges = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesRequest, global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesResponse>(
      grpc::MethodType.Unary,
      __ServiceName,
      "GetVolumeChanges",
      __Marshaller_mediaengine_GetVolumeChangesRequest,
      __Marshaller_mediaengine_GetVolumeChangesResponse);

  /// <summary>
  /// FadeRequest to GBooleanResult.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.FadeRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_Fade = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.FadeRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "Fade",
      __Marshaller_mediaengine_FadeRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// FadeToRequest to GBooleanResult; it is a separate descriptor and type from Fade.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.FadeToRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_FadeTo = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.FadeToRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "FadeTo",
      __Marshaller_mediaengine_FadeToRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// AddPositionNotificationRequest to GBooleanResult.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.AddPositionNotificationRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_AddPositionNotification = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.AddPositionNotificationRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "AddPositionNotification",
      __Marshaller_mediaengine_AddPositionNotificationRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// RemovePositionNotificationRequest to GBooleanResult.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.RemovePositionNotificationRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_RemovePositionNotification = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.RemovePositionNotificationRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "RemovePositionNotification",
      __Marshaller_mediaengine_RemovePositionNotificationRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// SetPreviewModeRequest to GBooleanResult.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SetPreviewModeRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_SetPreviewMode = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SetPreviewModeRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "SetPreviewMode",
      __Marshaller_mediaengine_SetPreviewModeRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// CompleteActiveLoopRequest to GBooleanResult.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.CompleteActiveLoopRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_CompleteActiveLoop = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.CompleteActiveLoopRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "CompleteActiveLoop",
      __Marshaller_mediaengine_CompleteActiveLoopRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// GetActiveLoopRequest in, GetActiveLoopResponse out.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopRequest, global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopResponse> __Method_GetActiveLoop = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopRequest, global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopResponse>(
      grpc::MethodType.Unary,
      __ServiceName,
      "GetActiveLoop",
      __Marshaller_mediaengine_GetActiveLoopRequest,
      __Marshaller_mediaengine_GetActiveLoopResponse);

  /// <summary>
  /// GetPlayLogsRequest in, GetPlayLogsResponse out.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsRequest, global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsResponse> __Method_GetPlayLogs = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsRequest, global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsResponse>(
      grpc::MethodType.Unary,
      __ServiceName,
      "GetPlayLogs",
      __Marshaller_mediaengine_GetPlayLogsRequest,
      __Marshaller_mediaengine_GetPlayLogsResponse);

  /// <summary>
  /// SetBRAPIKeyRequest to GBooleanResult.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SetBRAPIKeyRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_SetBRAPIKey = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SetBRAPIKeyRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "SetBRAPIKey",
      __Marshaller_mediaengine_SetBRAPIKeyRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// NowPlayingInfoRequest to GBooleanResult; the wire name is SetNowPlayingInformation, not the
  /// request type's name.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NowPlayingInfoRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_SetNowPlayingInformation = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NowPlayingInfoRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "SetNowPlayingInformation",
      __Marshaller_mediaengine_NowPlayingInfoRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>
  /// The only method replying with GVoidResult. The reply is still a full message, so a caller
  /// still waits for and receives one before the call completes.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.ConnectToLiveEngineRequest, global::GaldeLio.MyriadCoreGrpc6.GVoidResult> __Method_ConnectToLiveEngine = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.ConnectToLiveEngineRequest, global::GaldeLio.MyriadCoreGrpc6.GVoidResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "ConnectToLiveEngine",
      __Marshaller_mediaengine_ConnectToLiveEngineRequest,
      __Marshaller_mediaengine_GVoidResult);

  /// <summary>Service descriptor</summary>
  public static global::Google.Protobuf.Reflection.ServiceDescriptor Descriptor
  {
    // Reads the service list of the file descriptor held by MediaEngineReflection and takes index
    // 0, which assumes mediaengine.MediaEngine is the first service declared in that file.
    get { return global::GaldeLio.MyriadCoreGrpc6.MediaEngineReflection.Descriptor.Services[0]; }
  }

  /// <summary>Base class for server-side implementations of MediaEngine</summary>
  [grpc::BindServiceMethod(typeof(MediaEngine), "BindService")]
  public abstract class MediaEngineBase
  {
    /// <summary>
    /// Each handler in this base class has the same default body: it throws an RpcException with
    /// StatusCode.Unimplemented and an empty detail. A subclass overrides only the methods it
    /// serves, and callers of any method left alone get an UNIMPLEMENTED status. These methods are
    /// not async, so the exception is thrown during the call itself, not stored in a returned Task.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GStringResult> GetMachineName(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::ServerCallContext context)
    {
      // The default ignores both arguments; an override can read the call's deadline, cancellation
      // token and request headers from the ServerCallContext.
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to answer GetApplicationInformation; the Task must complete with a
    /// GetApplicationInformationResult.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GetApplicationInformationResult> GetApplicationInformation(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::ServerCallContext context)
    {
      // Until overridden, a client calling GetApplicationInformation receives the Unimplemented
      // status raised here.
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to answer GetApplicationVersion with a GetVersionResponse.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GetVersionResponse> GetApplicationVersion(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to answer GetProfileName; it returns the same GStringResult type as GetMachineName.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GStringResult> GetProfileName(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to answer GetMediaEngineInstanceGuid; its reply is a GStringResult, so the override
    /// fills a string message.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GStringResult> GetMediaEngineInstanceGuid(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to answer GetNumberPlayers with a GIntegerResult.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GIntegerResult> GetNumberPlayers(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to answer GetMediaEngineSettings with a GetMediaEngineSettingsResult.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GetMediaEngineSettingsResult> GetMediaEngineSettings(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to answer GetPlayersState with a GetPlayersStateResult.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GetPlayersStateResult> GetPlayersState(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle ReloadMediaEngineSettings; it receives a ReloadSettingsRequest and
    /// completes with a GBooleanResult.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> ReloadMediaEngineSettings(global::GaldeLio.MyriadCoreGrpc6.ReloadSettingsRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// The streaming handler returns a plain Task instead of a reply. An override sends each
    /// EventDataResponse through responseStream.WriteAsync, awaiting each write before starting the
    /// next because only one write may be pending at a time, and the stream ends for the client
    /// when the returned Task completes.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task SetupCallbackEventsConnection(global::GaldeLio.MyriadCoreGrpc6.SetupCallbackRequest request, grpc::IServerStreamWriter<global::GaldeLio.MyriadCoreGrpc6.EventDataResponse> responseStream, grpc::ServerCallContext context)
    {
      // Thrown before anything is written, so the client's stream ends at once with the
      // Unimplemented status and no events.
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle Close, which receives a PlayerBasicRequest like ReCue, Play, Pause and
    /// ListClearItems.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> Close(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle CueItem; it shares PlayerItemRequest with PlayItem.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> CueItem(global::GaldeLio.MyriadCoreGrpc6.PlayerItemRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle ReCue, which takes a PlayerBasicRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> ReCue(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle PlayItem, which takes a PlayerItemRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> PlayItem(global::GaldeLio.MyriadCoreGrpc6.PlayerItemRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle Play; BindService wires the descriptor named Play to this method.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> Play(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle Pause, which takes a PlayerBasicRequest and replies with a
    /// GBooleanResult.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> Pause(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle CueItemSegment, which takes a PlayerItemSegmentRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> CueItemSegment(global::GaldeLio.MyriadCoreGrpc6.PlayerItemSegmentRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle PlayItemSegment; its request type matches CueItemSegment's.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> PlayItemSegment(global::GaldeLio.MyriadCoreGrpc6.PlayerItemSegmentRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle CueList, the one handler receiving a CueListRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> CueList(global::GaldeLio.MyriadCoreGrpc6.CueListRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle ListClearItems, which receives a PlayerBasicRequest rather than a
    /// list-typed request.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> ListClearItems(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle SeekItem, which receives a SeekItemRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SeekItem(global::GaldeLio.MyriadCoreGrpc6.SeekItemRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle SeekActualPosition; it receives the same SeekPositionRequest as
    /// SeekPosition.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SeekActualPosition(global::GaldeLio.MyriadCoreGrpc6.SeekPositionRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle SeekActualPercent, which receives a SeekPositionPercentageRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SeekActualPercent(global::GaldeLio.MyriadCoreGrpc6.SeekPositionPercentageRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle SeekPosition; this handler and SeekActualPosition are reached through
    /// different call paths.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SeekPosition(global::GaldeLio.MyriadCoreGrpc6.SeekPositionRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle SeekPercent, the partner of SeekActualPercent with the same request type.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SeekPercent(global::GaldeLio.MyriadCoreGrpc6.SeekPositionPercentageRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle SetFallbackMediaList, which receives a MediaListRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetFallbackMediaList(global::GaldeLio.MyriadCoreGrpc6.MediaListRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle ClearFallbackMediaList; its request is NoArgs.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> ClearFallbackMediaList(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle GetFallbackListRunningState; the reply is a GBooleanResult.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> GetFallbackListRunningState(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle StopAndClearFallbackList, which takes NoArgs.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> StopAndClearFallbackList(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle SetCurrentVolume, which receives a SetVolumeRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetCurrentVolume(global::GaldeLio.MyriadCoreGrpc6.SetVolumeRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle SetDefaultVolume; it receives the same SetVolumeRequest type as
    /// SetCurrentVolume.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetDefaultVolume(global::GaldeLio.MyriadCoreGrpc6.SetVolumeRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle AddOrUpdateVolumeChange, which receives a VolumeChangeRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> AddOrUpdateVolumeChange(global::GaldeLio.MyriadCoreGrpc6.VolumeChangeRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle RemoveVolumeChange, which receives a RemoveVolumeChangeRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> RemoveVolumeChange(global::GaldeLio.MyriadCoreGrpc6.RemoveVolumeChangeRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle GetVolumeChangeReferences; it must complete with a
    /// GetVolumeChangeReferencesResponse.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesResponse> GetVolumeChangeReferences(global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle GetVolumeChanges; it must complete with a GetVolumeChangesResponse.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesResponse> GetVolumeChanges(global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle Fade, which receives a FadeRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> Fade(global::GaldeLio.MyriadCoreGrpc6.FadeRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle FadeTo, which receives a FadeToRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> FadeTo(global::GaldeLio.MyriadCoreGrpc6.FadeToRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle AddPositionNotification.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> AddPositionNotification(global::GaldeLio.MyriadCoreGrpc6.AddPositionNotificationRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle RemovePositionNotification.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> RemovePositionNotification(global::GaldeLio.MyriadCoreGrpc6.RemovePositionNotificationRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle SetPreviewMode, which receives a SetPreviewModeRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetPreviewMode(global::GaldeLio.MyriadCoreGrpc6.SetPreviewModeRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle CompleteActiveLoop, which receives a CompleteActiveLoopRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> CompleteActiveLoop(global::GaldeLio.MyriadCoreGrpc6.CompleteActiveLoopRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle GetActiveLoop; it must complete with a GetActiveLoopResponse.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopResponse> GetActiveLoop(global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle GetPlayLogs; it must complete with a GetPlayLogsResponse.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsResponse> GetPlayLogs(global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle SetBRAPIKey, which receives a SetBRAPIKeyRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetBRAPIKey(global::GaldeLio.MyriadCoreGrpc6.SetBRAPIKeyRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle SetNowPlayingInformation, which receives a NowPlayingInfoRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetNowPlayingInformation(global::GaldeLio.MyriadCoreGrpc6.NowPlayingInfoRequest request, grpc::ServerCallContext context)
    {
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

    /// <summary>
    /// Override to handle ConnectToLiveEngine. The Task still has to complete with a GVoidResult
    /// message, because the reply is marshalled like any other.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::System.Threading.Tasks.Task<global::GaldeLio.MyriadCoreGrpc6.GVoidResult> ConnectToLiveEngine(global::GaldeLio.MyriadCoreGrpc6.ConnectToLiveEngineRequest request, grpc::ServerCallContext context)
    {
      // This is the last default handler; like the others, it reports Unimplemented instead of
      // returning a reply.
      throw new grpc::RpcException(new grpc::Status(grpc::StatusCode.Unimplemented, ""));
    }

  }

  /// <summary>Client for MediaEngine</summary>
  public partial class MediaEngineClient : grpc::ClientBase<MediaEngineClient>
  {
    /// <summary>Creates a new client for MediaEngine</summary>
    /// <param name="channel">The channel to use to make remote calls.</param>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public MediaEngineClient(grpc::ChannelBase channel) : base(channel)
    {
    }
    /// <summary>Creates a new client for MediaEngine that uses a custom <c>CallInvoker</c>.</summary>
    /// <param name="callInvoker">The callInvoker to use to make remote calls.</param>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public MediaEngineClient(grpc::CallInvoker callInvoker) : base(callInvoker)
    {
    }
    /// <summary>Protected parameterless constructor to allow creation of test doubles.</summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    protected MediaEngineClient() : base()
    {
    }
    /// <summary>Protected constructor to allow creation of configured clients.</summary>
    /// <param name="configuration">The client configuration.</param>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    protected MediaEngineClient(ClientBaseConfiguration configuration) : base(configuration)
    {
    }

    /// <summary>
    /// Each remote method gets four client overloads: blocking and async, each taking either loose
    /// headers, deadline and token, or a ready CallOptions. The loose form only packs its arguments
    /// and forwards, so behaviour lives in the CallOptions overloads. With the defaults, no headers
    /// are sent, the null deadline means the call has none, and the default token never cancels.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GStringResult GetMachineName(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      // Forwards through the virtual CallOptions overload, so a subclass that overrides only that
      // overload also changes what this one does.
      return GetMachineName(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    /// <summary>
    /// Blocking form: the calling thread waits until the reply arrives or the call fails. A failure
    /// surfaces as an RpcException carrying the status, such as Unimplemented from a handler nobody
    /// overrode.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GStringResult GetMachineName(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // The null argument is the host; leaving it null makes the call go to the target the channel
      // was created for.
      return CallInvoker.BlockingUnaryCall(__Method_GetMachineName, null, options, request);
    }
    /// <summary>
    /// Async form with loose arguments. Metadata keys are sent as request headers, and a key ending
    /// in -bin carries a binary value instead of text.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GStringResult> GetMachineNameAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      // Packs the three loose arguments into a CallOptions value and forwards, so the two async
      // overloads always behave the same.
      return GetMachineNameAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    /// <summary>
    /// Async form taking CallOptions directly, for callers that build the options once and reuse
    /// them.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GStringResult> GetMachineNameAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Returns as soon as the call starts. The AsyncUnaryCall can be awaited for the reply and
      // also exposes the response headers and final status, and disposing it before completion
      // cancels the call.
      return CallInvoker.AsyncUnaryCall(__Method_GetMachineName, null, options, request);
    }
    /// <summary>
    /// Four overloads for GetApplicationInformation, all using the same descriptor. For example, a
    /// deadline of DateTime.UtcNow.AddSeconds(5) ends the call with DeadlineExceeded if no reply
    /// has arrived within five seconds.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GetApplicationInformationResult GetApplicationInformation(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetApplicationInformation(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GetApplicationInformationResult GetApplicationInformation(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Blocks until a GetApplicationInformationResult arrives or an RpcException is thrown.
      return CallInvoker.BlockingUnaryCall(__Method_GetApplicationInformation, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GetApplicationInformationResult> GetApplicationInformationAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetApplicationInformationAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GetApplicationInformationResult> GetApplicationInformationAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Starts GetApplicationInformation without blocking; await the returned call to get the
      // reply.
      return CallInvoker.AsyncUnaryCall(__Method_GetApplicationInformation, null, options, request);
    }
    /// <summary>
    /// Four overloads for GetApplicationVersion, whose reply type is GetVersionResponse rather than
    /// a Result type.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GetVersionResponse GetApplicationVersion(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetApplicationVersion(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GetVersionResponse GetApplicationVersion(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Blocks the calling thread for the duration of the call; use the Async variant to avoid
      // tying up the thread.
      return CallInvoker.BlockingUnaryCall(__Method_GetApplicationVersion, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GetVersionResponse> GetApplicationVersionAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetApplicationVersionAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GetVersionResponse> GetApplicationVersionAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // The reply type parameter is GetVersionResponse, matching the descriptor's response
      // marshaller.
      return CallInvoker.AsyncUnaryCall(__Method_GetApplicationVersion, null, options, request);
    }
    /// <summary>
    /// Four overloads for GetProfileName, which returns a GStringResult like GetMachineName.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GStringResult GetProfileName(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetProfileName(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GStringResult GetProfileName(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Uses the GetProfileName descriptor; passing the GetMachineName descriptor here would call
      // a different server handler despite the identical types.
      return CallInvoker.BlockingUnaryCall(__Method_GetProfileName, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GStringResult> GetProfileNameAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetProfileNameAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GStringResult> GetProfileNameAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Async start of GetProfileName; cancelling the token passed in the options ends the call
      // with StatusCode.Cancelled.
      return CallInvoker.AsyncUnaryCall(__Method_GetProfileName, null, options, request);
    }
    /// <summary>
    /// Four overloads for GetMediaEngineInstanceGuid; each returns its value wrapped in a
    /// GStringResult.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GStringResult GetMediaEngineInstanceGuid(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetMediaEngineInstanceGuid(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GStringResult GetMediaEngineInstanceGuid(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Blocking call; the string inside the reply is handed back unchanged, with no conversion to
      // any Guid type.
      return CallInvoker.BlockingUnaryCall(__Method_GetMediaEngineInstanceGuid, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GStringResult> GetMediaEngineInstanceGuidAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetMediaEngineInstanceGuidAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GStringResult> GetMediaEngineInstanceGuidAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Async form of GetMediaEngineInstanceGuid.
      return CallInvoker.AsyncUnaryCall(__Method_GetMediaEngineInstanceGuid, null, options, request);
    }
    /// <summary>
    /// Four overloads for GetNumberPlayers, the only method whose reply is a GIntegerResult.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GIntegerResult GetNumberPlayers(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetNumberPlayers(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GIntegerResult GetNumberPlayers(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Blocks until the GIntegerResult arrives.
      return CallInvoker.BlockingUnaryCall(__Method_GetNumberPlayers, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GIntegerResult> GetNumberPlayersAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetNumberPlayersAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GIntegerResult> GetNumberPlayersAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Async form of GetNumberPlayers.
      return CallInvoker.AsyncUnaryCall(__Method_GetNumberPlayers, null, options, request);
    }
    /// <summary>
    /// Four overloads for GetMediaEngineSettings.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GetMediaEngineSettingsResult GetMediaEngineSettings(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetMediaEngineSettings(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GetMediaEngineSettingsResult GetMediaEngineSettings(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Blocking call that returns the decoded GetMediaEngineSettingsResult.
      return CallInvoker.BlockingUnaryCall(__Method_GetMediaEngineSettings, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GetMediaEngineSettingsResult> GetMediaEngineSettingsAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetMediaEngineSettingsAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GetMediaEngineSettingsResult> GetMediaEngineSettingsAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Async form of GetMediaEngineSettings.
      return CallInvoker.AsyncUnaryCall(__Method_GetMediaEngineSettings, null, options, request);
    }
    /// <summary>
    /// Four overloads for GetPlayersState.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GetPlayersStateResult GetPlayersState(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetPlayersState(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GetPlayersStateResult GetPlayersState(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Blocking call returning a GetPlayersStateResult.
      return CallInvoker.BlockingUnaryCall(__Method_GetPlayersState, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GetPlayersStateResult> GetPlayersStateAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetPlayersStateAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GetPlayersStateResult> GetPlayersStateAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Async form of GetPlayersState.
      return CallInvoker.AsyncUnaryCall(__Method_GetPlayersState, null, options, request);
    }
    /// <summary>
    /// Four overloads for ReloadMediaEngineSettings, the first client method here whose request
    /// type is not NoArgs.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult ReloadMediaEngineSettings(global::GaldeLio.MyriadCoreGrpc6.ReloadSettingsRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return ReloadMediaEngineSettings(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult ReloadMediaEngineSettings(global::GaldeLio.MyriadCoreGrpc6.ReloadSettingsRequest request, grpc::CallOptions options)
    {
      // Sends the ReloadSettingsRequest and blocks for the GBooleanResult.
      return CallInvoker.BlockingUnaryCall(__Method_ReloadMediaEngineSettings, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> ReloadMediaEngineSettingsAsync(global::GaldeLio.MyriadCoreGrpc6.ReloadSettingsRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return ReloadMediaEngineSettingsAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> ReloadMediaEngineSettingsAsync(global::GaldeLio.MyriadCoreGrpc6.ReloadSettingsRequest request, grpc::CallOptions options)
    {
      // Async form of ReloadMediaEngineSettings.
      return CallInvoker.AsyncUnaryCall(__Method_ReloadMediaEngineSettings, null, options, request);
    }
    /// <summary>
    /// Server-streaming call, so unlike the unary methods there is no blocking overload: both
    /// overloads return an AsyncServerStreamingCall at once. The caller reads EventDataResponse
    /// items from its ResponseStream with MoveNext and Current until MoveNext returns false.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncServerStreamingCall<global::GaldeLio.MyriadCoreGrpc6.EventDataResponse> SetupCallbackEventsConnection(global::GaldeLio.MyriadCoreGrpc6.SetupCallbackRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      // Packs the loose arguments into CallOptions. The deadline, if given, limits the whole
      // stream, not each message.
      return SetupCallbackEventsConnection(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    /// <summary>
    /// Streaming form taking CallOptions; disposing the returned call before the stream ends
    /// cancels it.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncServerStreamingCall<global::GaldeLio.MyriadCoreGrpc6.EventDataResponse> SetupCallbackEventsConnection(global::GaldeLio.MyriadCoreGrpc6.SetupCallbackRequest request, grpc::CallOptions options)
    {
      // AsyncServerStreamingCall sends the single SetupCallbackRequest and leaves reading the
      // replies to the caller.
      return CallInvoker.AsyncServerStreamingCall(__Method_SetupCallbackEventsConnection, null, options, request);
    }
    /// <summary>
    /// Four overloads for Close, taking a PlayerBasicRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult Close(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return Close(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult Close(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::CallOptions options)
    {
      // Blocks until Close's GBooleanResult arrives.
      return CallInvoker.BlockingUnaryCall(__Method_Close, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> CloseAsync(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return CloseAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> CloseAsync(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::CallOptions options)
    {
      // Async form of Close.
      return CallInvoker.AsyncUnaryCall(__Method_Close, null, options, request);
    }
    /// <summary>
    /// Four overloads for CueItem, taking a PlayerItemRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult CueItem(global::GaldeLio.MyriadCoreGrpc6.PlayerItemRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return CueItem(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult CueItem(global::GaldeLio.MyriadCoreGrpc6.PlayerItemRequest request, grpc::CallOptions options)
    {
      // Blocking CueItem call through the CueItem descriptor.
      return CallInvoker.BlockingUnaryCall(__Method_CueItem, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> CueItemAsync(global::GaldeLio.MyriadCoreGrpc6.PlayerItemRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return CueItemAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> CueItemAsync(global::GaldeLio.MyriadCoreGrpc6.PlayerItemRequest request, grpc::CallOptions options)
    {
      // Async form of CueItem.
      return CallInvoker.AsyncUnaryCall(__Method_CueItem, null, options, request);
    }
    /// <summary>
    /// Four overloads for ReCue, taking the same PlayerBasicRequest type as Close.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult ReCue(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return ReCue(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult ReCue(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::CallOptions options)
    {
      // Blocking ReCue call.
      return CallInvoker.BlockingUnaryCall(__Method_ReCue, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> ReCueAsync(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return ReCueAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> ReCueAsync(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::CallOptions options)
    {
      // Async form of ReCue.
      return CallInvoker.AsyncUnaryCall(__Method_ReCue, null, options, request);
    }
    /// <summary>
    /// Four overloads for PlayItem. Its argument type matches CueItem's, so the compiler will not
    /// catch a call to the wrong one of the two.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult PlayItem(global::GaldeLio.MyriadCoreGrpc6.PlayerItemRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return PlayItem(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult PlayItem(global::GaldeLio.MyriadCoreGrpc6.PlayerItemRequest request, grpc::CallOptions options)
    {
      // Blocking PlayItem call.
      return CallInvoker.BlockingUnaryCall(__Method_PlayItem, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> PlayItemAsync(global::GaldeLio.MyriadCoreGrpc6.PlayerItemRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return PlayItemAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> PlayItemAsync(global::GaldeLio.MyriadCoreGrpc6.PlayerItemRequest request, grpc::CallOptions options)
    {
      // Async form of PlayItem.
      return CallInvoker.AsyncUnaryCall(__Method_PlayItem, null, options, request);
    }
    /// <summary>
    /// Four overloads for Play, taking a PlayerBasicRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult Play(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return Play(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult Play(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::CallOptions options)
    {
      // Blocking Play call.
      return CallInvoker.BlockingUnaryCall(__Method_Play, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> PlayAsync(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return PlayAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> PlayAsync(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::CallOptions options)
    {
      // Async form of Play.
      return CallInvoker.AsyncUnaryCall(__Method_Play, null, options, request);
    }
    /// <summary>
    /// Four overloads for Pause, taking a PlayerBasicRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult Pause(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return Pause(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult Pause(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::CallOptions options)
    {
      // Blocking Pause call.
      return CallInvoker.BlockingUnaryCall(__Method_Pause, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> PauseAsync(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return PauseAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> PauseAsync(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::CallOptions options)
    {
      // Async form of Pause.
      return CallInvoker.AsyncUnaryCall(__Method_Pause, null, options, request);
    }
    /// <summary>
    /// Four overloads for CueItemSegment, taking a PlayerItemSegmentRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult CueItemSegment(global::GaldeLio.MyriadCoreGrpc6.PlayerItemSegmentRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return CueItemSegment(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult CueItemSegment(global::GaldeLio.MyriadCoreGrpc6.PlayerItemSegmentRequest request, grpc::CallOptions options)
    {
      // Blocking CueItemSegment call.
      return CallInvoker.BlockingUnaryCall(__Method_CueItemSegment, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> CueItemSegmentAsync(global::GaldeLio.MyriadCoreGrpc6.PlayerItemSegmentRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return CueItemSegmentAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> CueItemSegmentAsync(global::GaldeLio.MyriadCoreGrpc6.PlayerItemSegmentRequest request, grpc::CallOptions options)
    {
      // Async form of CueItemSegment.
      return CallInvoker.AsyncUnaryCall(__Method_CueItemSegment, null, options, request);
    }
    /// <summary>
    /// Four overloads for PlayItemSegment, sharing its request type with CueItemSegment.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult PlayItemSegment(global::GaldeLio.MyriadCoreGrpc6.PlayerItemSegmentRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return PlayItemSegment(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult PlayItemSegment(global::GaldeLio.MyriadCoreGrpc6.PlayerItemSegmentRequest request, grpc::CallOptions options)
    {
      // Blocking PlayItemSegment call.
      return CallInvoker.BlockingUnaryCall(__Method_PlayItemSegment, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> PlayItemSegmentAsync(global::GaldeLio.MyriadCoreGrpc6.PlayerItemSegmentRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return PlayItemSegmentAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> PlayItemSegmentAsync(global::GaldeLio.MyriadCoreGrpc6.PlayerItemSegmentRequest request, grpc::CallOptions options)
    {
      // Async form of PlayItemSegment.
      return CallInvoker.AsyncUnaryCall(__Method_PlayItemSegment, null, options, request);
    }
    /// <summary>
    /// Four overloads for CueList, the only client method taking a CueListRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult CueList(global::GaldeLio.MyriadCoreGrpc6.CueListRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return CueList(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult CueList(global::GaldeLio.MyriadCoreGrpc6.CueListRequest request, grpc::CallOptions options)
    {
      // Blocking CueList call.
      return CallInvoker.BlockingUnaryCall(__Method_CueList, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> CueListAsync(global::GaldeLio.MyriadCoreGrpc6.CueListRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return CueListAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> CueListAsync(global::GaldeLio.MyriadCoreGrpc6.CueListRequest request, grpc::CallOptions options)
    {
      // Async form of CueList.
      return CallInvoker.AsyncUnaryCall(__Method_CueList, null, options, request);
    }
    /// <summary>
    /// Four overloads for ListClearItems, which takes a PlayerBasicRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult ListClearItems(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return ListClearItems(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult ListClearItems(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::CallOptions options)
    {
      // Blocking ListClearItems call.
      return CallInvoker.BlockingUnaryCall(__Method_ListClearItems, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> ListClearItemsAsync(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return ListClearItemsAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> ListClearItemsAsync(global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest request, grpc::CallOptions options)
    {
      // Async form of ListClearItems.
      return CallInvoker.AsyncUnaryCall(__Method_ListClearItems, null, options, request);
    }
    /// <summary>
    /// Four overloads for SeekItem, taking a SeekItemRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SeekItem(global::GaldeLio.MyriadCoreGrpc6.SeekItemRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SeekItem(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SeekItem(global::GaldeLio.MyriadCoreGrpc6.SeekItemRequest request, grpc::CallOptions options)
    {
      // Blocking SeekItem call.
      return CallInvoker.BlockingUnaryCall(__Method_SeekItem, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SeekItemAsync(global::GaldeLio.MyriadCoreGrpc6.SeekItemRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SeekItemAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SeekItemAsync(global::GaldeLio.MyriadCoreGrpc6.SeekItemRequest request, grpc::CallOptions options)
    {
      // Async form of SeekItem.
      return CallInvoker.AsyncUnaryCall(__Method_SeekItem, null, options, request);
    }
    /// <summary>
    /// Four overloads for SeekActualPosition. They accept the same SeekPositionRequest as
    /// SeekPosition but go to a different handler.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SeekActualPosition(global::GaldeLio.MyriadCoreGrpc6.SeekPositionRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SeekActualPosition(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SeekActualPosition(global::GaldeLio.MyriadCoreGrpc6.SeekPositionRequest request, grpc::CallOptions options)
    {
      // Blocking SeekActualPosition call.
      return CallInvoker.BlockingUnaryCall(__Method_SeekActualPosition, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SeekActualPositionAsync(global::GaldeLio.MyriadCoreGrpc6.SeekPositionRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SeekActualPositionAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SeekActualPositionAsync(global::GaldeLio.MyriadCoreGrpc6.SeekPositionRequest request, grpc::CallOptions options)
    {
      // Async form of SeekActualPosition.
      return CallInvoker.AsyncUnaryCall(__Method_SeekActualPosition, null, options, request);
    }
    /// <summary>
    /// Four overloads for SeekActualPercent, taking a SeekPositionPercentageRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SeekActualPercent(global::GaldeLio.MyriadCoreGrpc6.SeekPositionPercentageRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SeekActualPercent(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SeekActualPercent(global::GaldeLio.MyriadCoreGrpc6.SeekPositionPercentageRequest request, grpc::CallOptions options)
    {
      // Blocking SeekActualPercent call.
      return CallInvoker.BlockingUnaryCall(__Method_SeekActualPercent, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SeekActualPercentAsync(global::GaldeLio.MyriadCoreGrpc6.SeekPositionPercentageRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SeekActualPercentAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SeekActualPercentAsync(global::GaldeLio.MyriadCoreGrpc6.SeekPositionPercentageRequest request, grpc::CallOptions options)
    {
      // Async form of SeekActualPercent.
      return CallInvoker.AsyncUnaryCall(__Method_SeekActualPercent, null, options, request);
    }
    /// <summary>
    /// Four overloads for SeekPosition, routed through __Method_SeekPosition, not the
    /// SeekActualPosition descriptor.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SeekPosition(global::GaldeLio.MyriadCoreGrpc6.SeekPositionRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SeekPosition(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SeekPosition(global::GaldeLio.MyriadCoreGrpc6.SeekPositionRequest request, grpc::CallOptions options)
    {
      // Blocking SeekPosition call.
      return CallInvoker.BlockingUnaryCall(__Method_SeekPosition, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SeekPositionAsync(global::GaldeLio.MyriadCoreGrpc6.SeekPositionRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SeekPositionAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SeekPositionAsync(global::GaldeLio.MyriadCoreGrpc6.SeekPositionRequest request, grpc::CallOptions options)
    {
      // Async form of SeekPosition.
      return CallInvoker.AsyncUnaryCall(__Method_SeekPosition, null, options, request);
    }
    /// <summary>
    /// Four overloads for SeekPercent, routed through __Method_SeekPercent.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SeekPercent(global::GaldeLio.MyriadCoreGrpc6.SeekPositionPercentageRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SeekPercent(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SeekPercent(global::GaldeLio.MyriadCoreGrpc6.SeekPositionPercentageRequest request, grpc::CallOptions options)
    {
      // Blocking SeekPercent call.
      return CallInvoker.BlockingUnaryCall(__Method_SeekPercent, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SeekPercentAsync(global::GaldeLio.MyriadCoreGrpc6.SeekPositionPercentageRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SeekPercentAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SeekPercentAsync(global::GaldeLio.MyriadCoreGrpc6.SeekPositionPercentageRequest request, grpc::CallOptions options)
    {
      // Async form of SeekPercent.
      return CallInvoker.AsyncUnaryCall(__Method_SeekPercent, null, options, request);
    }
    /// <summary>
    /// Four overloads for SetFallbackMediaList, taking a MediaListRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SetFallbackMediaList(global::GaldeLio.MyriadCoreGrpc6.MediaListRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SetFallbackMediaList(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SetFallbackMediaList(global::GaldeLio.MyriadCoreGrpc6.MediaListRequest request, grpc::CallOptions options)
    {
      // Blocking SetFallbackMediaList call.
      return CallInvoker.BlockingUnaryCall(__Method_SetFallbackMediaList, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetFallbackMediaListAsync(global::GaldeLio.MyriadCoreGrpc6.MediaListRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SetFallbackMediaListAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetFallbackMediaListAsync(global::GaldeLio.MyriadCoreGrpc6.MediaListRequest request, grpc::CallOptions options)
    {
      // Async form of SetFallbackMediaList.
      return CallInvoker.AsyncUnaryCall(__Method_SetFallbackMediaList, null, options, request);
    }
    /// <summary>
    /// Four overloads for ClearFallbackMediaList. A NoArgs instance must still be passed, because
    /// every unary call sends exactly one request message.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult ClearFallbackMediaList(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return ClearFallbackMediaList(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult ClearFallbackMediaList(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Blocking ClearFallbackMediaList call.
      return CallInvoker.BlockingUnaryCall(__Method_ClearFallbackMediaList, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> ClearFallbackMediaListAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return ClearFallbackMediaListAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> ClearFallbackMediaListAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Async form of ClearFallbackMediaList.
      return CallInvoker.AsyncUnaryCall(__Method_ClearFallbackMediaList, null, options, request);
    }
    /// <summary>
    /// Four overloads for GetFallbackListRunningState, which sends NoArgs and returns a
    /// GBooleanResult.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult GetFallbackListRunningState(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetFallbackListRunningState(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult GetFallbackListRunningState(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Blocking GetFallbackListRunningState call.
      return CallInvoker.BlockingUnaryCall(__Method_GetFallbackListRunningState, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> GetFallbackListRunningStateAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetFallbackListRunningStateAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> GetFallbackListRunningStateAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Async form of GetFallbackListRunningState.
      return CallInvoker.AsyncUnaryCall(__Method_GetFallbackListRunningState, null, options, request);
    }
    /// <summary>
    /// Four overloads for StopAndClearFallbackList, taking NoArgs.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult StopAndClearFallbackList(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return StopAndClearFallbackList(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult StopAndClearFallbackList(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Blocking StopAndClearFallbackList call.
      return CallInvoker.BlockingUnaryCall(__Method_StopAndClearFallbackList, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> StopAndClearFallbackListAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return StopAndClearFallbackListAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> StopAndClearFallbackListAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      // Async form of StopAndClearFallbackList.
      return CallInvoker.AsyncUnaryCall(__Method_StopAndClearFallbackList, null, options, request);
    }
    /// <summary>
    /// Four overloads for SetCurrentVolume, taking a SetVolumeRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SetCurrentVolume(global::GaldeLio.MyriadCoreGrpc6.SetVolumeRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SetCurrentVolume(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SetCurrentVolume(global::GaldeLio.MyriadCoreGrpc6.SetVolumeRequest request, grpc::CallOptions options)
    {
      // Blocking SetCurrentVolume call.
      return CallInvoker.BlockingUnaryCall(__Method_SetCurrentVolume, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetCurrentVolumeAsync(global::GaldeLio.MyriadCoreGrpc6.SetVolumeRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SetCurrentVolumeAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetCurrentVolumeAsync(global::GaldeLio.MyriadCoreGrpc6.SetVolumeRequest request, grpc::CallOptions options)
    {
      // Async form of SetCurrentVolume.
      return CallInvoker.AsyncUnaryCall(__Method_SetCurrentVolume, null, options, request);
    }
    /// <summary>
    /// Four overloads for SetDefaultVolume. The same SetVolumeRequest is accepted here, so the
    /// method chosen, not the message, decides which handler runs.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SetDefaultVolume(global::GaldeLio.MyriadCoreGrpc6.SetVolumeRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SetDefaultVolume(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SetDefaultVolume(global::GaldeLio.MyriadCoreGrpc6.SetVolumeRequest request, grpc::CallOptions options)
    {
      // Blocking SetDefaultVolume call.
      return CallInvoker.BlockingUnaryCall(__Method_SetDefaultVolume, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetDefaultVolumeAsync(global::GaldeLio.MyriadCoreGrpc6.SetVolumeRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SetDefaultVolumeAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetDefaultVolumeAsync(global::GaldeLio.MyriadCoreGrpc6.SetVolumeRequest request, grpc::CallOptions options)
    {
      // Async form of SetDefaultVolume.
      return CallInvoker.AsyncUnaryCall(__Method_SetDefaultVolume, null, options, request);
    }
    /// <summary>
    /// Four overloads for AddOrUpdateVolumeChange, taking a VolumeChangeRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult AddOrUpdateVolumeChange(global::GaldeLio.MyriadCoreGrpc6.VolumeChangeRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return AddOrUpdateVolumeChange(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult AddOrUpdateVolumeChange(global::GaldeLio.MyriadCoreGrpc6.VolumeChangeRequest request, grpc::CallOptions options)
    {
      // Blocking AddOrUpdateVolumeChange call.
      return CallInvoker.BlockingUnaryCall(__Method_AddOrUpdateVolumeChange, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> AddOrUpdateVolumeChangeAsync(global::GaldeLio.MyriadCoreGrpc6.VolumeChangeRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return AddOrUpdateVolumeChangeAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> AddOrUpdateVolumeChangeAsync(global::GaldeLio.MyriadCoreGrpc6.VolumeChangeRequest request, grpc::CallOptions options)
    {
      // Async form of AddOrUpdateVolumeChange.
      return CallInvoker.AsyncUnaryCall(__Method_AddOrUpdateVolumeChange, null, options, request);
    }
    /// <summary>
    /// Four overloads for RemoveVolumeChange, taking a RemoveVolumeChangeRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult RemoveVolumeChange(global::GaldeLio.MyriadCoreGrpc6.RemoveVolumeChangeRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return RemoveVolumeChange(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult RemoveVolumeChange(global::GaldeLio.MyriadCoreGrpc6.RemoveVolumeChangeRequest request, grpc::CallOptions options)
    {
      // Blocking RemoveVolumeChange call.
      return CallInvoker.BlockingUnaryCall(__Method_RemoveVolumeChange, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> RemoveVolumeChangeAsync(global::GaldeLio.MyriadCoreGrpc6.RemoveVolumeChangeRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return RemoveVolumeChangeAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> RemoveVolumeChangeAsync(global::GaldeLio.MyriadCoreGrpc6.RemoveVolumeChangeRequest request, grpc::CallOptions options)
    {
      // Async form of RemoveVolumeChange.
      return CallInvoker.AsyncUnaryCall(__Method_RemoveVolumeChange, null, options, request);
    }
    /// <summary>
    /// Four overloads for GetVolumeChangeReferences, returning a GetVolumeChangeReferencesResponse.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesResponse GetVolumeChangeReferences(global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetVolumeChangeReferences(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesResponse GetVolumeChangeReferences(global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesRequest request, grpc::CallOptions options)
    {
      // Blocking GetVolumeChangeReferences call.
      return CallInvoker.BlockingUnaryCall(__Method_GetVolumeChangeReferences, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesResponse> GetVolumeChangeReferencesAsync(global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetVolumeChangeReferencesAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesResponse> GetVolumeChangeReferencesAsync(global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesRequest request, grpc::CallOptions options)
    {
      // Async form of GetVolumeChangeReferences.
      return CallInvoker.AsyncUnaryCall(__Method_GetVolumeChangeReferences, null, options, request);
    }
    /// <summary>
    /// Four overloads for GetVolumeChanges, returning a GetVolumeChangesResponse.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesResponse GetVolumeChanges(global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetVolumeChanges(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesResponse GetVolumeChanges(global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesRequest request, grpc::CallOptions options)
    {
      // Blocking GetVolumeChanges call.
      return CallInvoker.BlockingUnaryCall(__Method_GetVolumeChanges, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesResponse> GetVolumeChangesAsync(global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetVolumeChangesAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesResponse> GetVolumeChangesAsync(global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesRequest request, grpc::CallOptions options)
    {
      // Async form of GetVolumeChanges.
      return CallInvoker.AsyncUnaryCall(__Method_GetVolumeChanges, null, options, request);
    }
    /// <summary>
    /// Four overloads for Fade, taking a FadeRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult Fade(global::GaldeLio.MyriadCoreGrpc6.FadeRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return Fade(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult Fade(global::GaldeLio.MyriadCoreGrpc6.FadeRequest request, grpc::CallOptions options)
    {
      // Blocking Fade call; it returns once the server has sent its GBooleanResult.
      return CallInvoker.BlockingUnaryCall(__Method_Fade, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> FadeAsync(global::GaldeLio.MyriadCoreGrpc6.FadeRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return FadeAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> FadeAsync(global::GaldeLio.MyriadCoreGrpc6.FadeRequest request, grpc::CallOptions options)
    {
      // Async form of Fade.
      return CallInvoker.AsyncUnaryCall(__Method_Fade, null, options, request);
    }
    /// <summary>
    /// Four overloads for FadeTo, taking a FadeToRequest instead of a FadeRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult FadeTo(global::GaldeLio.MyriadCoreGrpc6.FadeToRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return FadeTo(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult FadeTo(global::GaldeLio.MyriadCoreGrpc6.FadeToRequest request, grpc::CallOptions options)
    {
      // Blocking FadeTo call.
      return CallInvoker.BlockingUnaryCall(__Method_FadeTo, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> FadeToAsync(global::GaldeLio.MyriadCoreGrpc6.FadeToRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return FadeToAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> FadeToAsync(global::GaldeLio.MyriadCoreGrpc6.FadeToRequest request, grpc::CallOptions options)
    {
      // Async form of FadeTo.
      return CallInvoker.AsyncUnaryCall(__Method_FadeTo, null, options, request);
    }
    /// <summary>
    /// Four overloads for AddPositionNotification.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult AddPositionNotification(global::GaldeLio.MyriadCoreGrpc6.AddPositionNotificationRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return AddPositionNotification(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult AddPositionNotification(global::GaldeLio.MyriadCoreGrpc6.AddPositionNotificationRequest request, grpc::CallOptions options)
    {
      // Blocking AddPositionNotification call.
      return CallInvoker.BlockingUnaryCall(__Method_AddPositionNotification, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> AddPositionNotificationAsync(global::GaldeLio.MyriadCoreGrpc6.AddPositionNotificationRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return AddPositionNotificationAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> AddPositionNotificationAsync(global::GaldeLio.MyriadCoreGrpc6.AddPositionNotificationRequest request, grpc::CallOptions options)
    {
      // Async form of AddPositionNotification.
      return CallInvoker.AsyncUnaryCall(__Method_AddPositionNotification, null, options, request);
    }
    /// <summary>
    /// Four overloads for RemovePositionNotification.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult RemovePositionNotification(global::GaldeLio.MyriadCoreGrpc6.RemovePositionNotificationRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return RemovePositionNotification(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult RemovePositionNotification(global::GaldeLio.MyriadCoreGrpc6.RemovePositionNotificationRequest request, grpc::CallOptions options)
    {
      // Blocking RemovePositionNotification call.
      return CallInvoker.BlockingUnaryCall(__Method_RemovePositionNotification, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> RemovePositionNotificationAsync(global::GaldeLio.MyriadCoreGrpc6.RemovePositionNotificationRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return RemovePositionNotificationAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> RemovePositionNotificationAsync(global::GaldeLio.MyriadCoreGrpc6.RemovePositionNotificationRequest request, grpc::CallOptions options)
    {
      // Async form of RemovePositionNotification.
      return CallInvoker.AsyncUnaryCall(__Method_RemovePositionNotification, null, options, request);
    }
    /// <summary>
    /// Four overloads for SetPreviewMode, taking a SetPreviewModeRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SetPreviewMode(global::GaldeLio.MyriadCoreGrpc6.SetPreviewModeRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SetPreviewMode(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SetPreviewMode(global::GaldeLio.MyriadCoreGrpc6.SetPreviewModeRequest request, grpc::CallOptions options)
    {
      // Blocking SetPreviewMode call.
      return CallInvoker.BlockingUnaryCall(__Method_SetPreviewMode, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetPreviewModeAsync(global::GaldeLio.MyriadCoreGrpc6.SetPreviewModeRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SetPreviewModeAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetPreviewModeAsync(global::GaldeLio.MyriadCoreGrpc6.SetPreviewModeRequest request, grpc::CallOptions options)
    {
      // Async form of SetPreviewMode.
      return CallInvoker.AsyncUnaryCall(__Method_SetPreviewMode, null, options, request);
    }
    /// <summary>
    /// Four overloads for CompleteActiveLoop, taking a CompleteActiveLoopRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult CompleteActiveLoop(global::GaldeLio.MyriadCoreGrpc6.CompleteActiveLoopRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return CompleteActiveLoop(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult CompleteActiveLoop(global::GaldeLio.MyriadCoreGrpc6.CompleteActiveLoopRequest request, grpc::CallOptions options)
    {
      // Blocking CompleteActiveLoop call.
      return CallInvoker.BlockingUnaryCall(__Method_CompleteActiveLoop, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> CompleteActiveLoopAsync(global::GaldeLio.MyriadCoreGrpc6.CompleteActiveLoopRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return CompleteActiveLoopAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> CompleteActiveLoopAsync(global::GaldeLio.MyriadCoreGrpc6.CompleteActiveLoopRequest request, grpc::CallOptions options)
    {
      // Async form of CompleteActiveLoop.
      return CallInvoker.AsyncUnaryCall(__Method_CompleteActiveLoop, null, options, request);
    }
    /// <summary>
    /// Four overloads for GetActiveLoop, returning a GetActiveLoopResponse.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopResponse GetActiveLoop(global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetActiveLoop(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopResponse GetActiveLoop(global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopRequest request, grpc::CallOptions options)
    {
      // Blocking GetActiveLoop call.
      return CallInvoker.BlockingUnaryCall(__Method_GetActiveLoop, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopResponse> GetActiveLoopAsync(global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetActiveLoopAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopResponse> GetActiveLoopAsync(global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopRequest request, grpc::CallOptions options)
    {
      // Async form of GetActiveLoop.
      return CallInvoker.AsyncUnaryCall(__Method_GetActiveLoop, null, options, request);
    }
    /// <summary>
    /// Four overloads for GetPlayLogs, returning a GetPlayLogsResponse.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsResponse GetPlayLogs(global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetPlayLogs(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsResponse GetPlayLogs(global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsRequest request, grpc::CallOptions options)
    {
      // Blocking GetPlayLogs call; the whole reply arrives as one message, not as a stream.
      return CallInvoker.BlockingUnaryCall(__Method_GetPlayLogs, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsResponse> GetPlayLogsAsync(global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetPlayLogsAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsResponse> GetPlayLogsAsync(global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsRequest request, grpc::CallOptions options)
    {
      // Async form of GetPlayLogs.
      return CallInvoker.AsyncUnaryCall(__Method_GetPlayLogs, null, options, request);
    }
    /// <summary>
    /// Four overloads for SetBRAPIKey, taking a SetBRAPIKeyRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SetBRAPIKey(global::GaldeLio.MyriadCoreGrpc6.SetBRAPIKeyRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SetBRAPIKey(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SetBRAPIKey(global::GaldeLio.MyriadCoreGrpc6.SetBRAPIKeyRequest request, grpc::CallOptions options)
    {
      // Blocking SetBRAPIKey call.
      return CallInvoker.BlockingUnaryCall(__Method_SetBRAPIKey, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetBRAPIKeyAsync(global::GaldeLio.MyriadCoreGrpc6.SetBRAPIKeyRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SetBRAPIKeyAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetBRAPIKeyAsync(global::GaldeLio.MyriadCoreGrpc6.SetBRAPIKeyRequest request, grpc::CallOptions options)
    {
      // Async form of SetBRAPIKey.
      return CallInvoker.AsyncUnaryCall(__Method_SetBRAPIKey, null, options, request);
    }
    /// <summary>
    /// Four overloads for SetNowPlayingInformation, taking a NowPlayingInfoRequest.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SetNowPlayingInformation(global::GaldeLio.MyriadCoreGrpc6.NowPlayingInfoRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SetNowPlayingInformation(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SetNowPlayingInformation(global::GaldeLio.MyriadCoreGrpc6.NowPlayingInfoRequest request, grpc::CallOptions options)
    {
      // Blocking SetNowPlayingInformation call.
      return CallInvoker.BlockingUnaryCall(__Method_SetNowPlayingInformation, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetNowPlayingInformationAsync(global::GaldeLio.MyriadCoreGrpc6.NowPlayingInfoRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SetNowPlayingInformationAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetNowPlayingInformationAsync(global::GaldeLio.MyriadCoreGrpc6.NowPlayingInfoRequest request, grpc::CallOptions options)
    {
      // Async form of SetNowPlayingInformation.
      return CallInvoker.AsyncUnaryCall(__Method_SetNowPlayingInformation, null, options, request);
    }
    /// <summary>
    /// Four overloads for ConnectToLiveEngine, the only method whose reply is a GVoidResult.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GVoidResult ConnectToLiveEngine(global::GaldeLio.MyriadCoreGrpc6.ConnectToLiveEngineRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return ConnectToLiveEngine(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GVoidResult ConnectToLiveEngine(global::GaldeLio.MyriadCoreGrpc6.ConnectToLiveEngineRequest request, grpc::CallOptions options)
    {
      // Blocks until the GVoidResult arrives, so the caller learns the call finished even though
      // the reply carries no result type of its own.
      return CallInvoker.BlockingUnaryCall(__Method_ConnectToLiveEngine, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GVoidResult> ConnectToLiveEngineAsync(global::GaldeLio.MyriadCoreGrpc6.ConnectToLiveEngineRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return ConnectToLiveEngineAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GVoidResult> ConnectToLiveEngineAsync(global::GaldeLio.MyriadCoreGrpc6.ConnectToLiveEngineRequest request, grpc::CallOptions options)
    {
      // Async form of ConnectToLiveEngine; awaiting it yields the GVoidResult.
      return CallInvoker.AsyncUnaryCall(__Method_ConnectToLiveEngine, null, options, request);
    }
    /// <summary>
    /// ClientBase calls this when it needs a copy of the client with a changed configuration, such
    /// as through WithHost. Returning a MediaEngineClient keeps the copy's typed methods.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    protected override MediaEngineClient NewInstance(ClientBaseConfiguration configuration)
    {
      // Uses the protected configuration constructor, so the copy shares the same invoker setup
      // with the requested changes applied.
      return new MediaEngineClient(configuration);
    }
  }

  /// <summary>Creates service definition that can be registered with a server</summary>
  /// <param name="serviceImpl">An object implementing the server-side handling logic.</param>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  public static grpc::ServerServiceDefinition BindService(MediaEngineBase serviceImpl)
  {
    // Builds an immutable service definition by pairing each descriptor with the matching handler
    // of serviceImpl, and Build freezes it for registration with a server. Each serviceImpl.X is
    // turned into a delegate bound to that instance, so serviceImpl must not be null here. Because
    // the handlers are virtual, the subclass's override is what gets bound.
    return grpc::ServerServiceDefinition.CreateBuilder()
        .AddMethod(__Method_GetMachineName, serviceImpl.GetMachineName)
        .AddMethod(__Method_GetApplicationInformation, serviceImpl.GetApplicationInformation)
        .AddMethod(__Method_GetApplicationVersion, serviceImpl.GetApplicationVersion)
        .AddMethod(__Method_GetProfileName, serviceImpl.GetProfileName)
        .AddMethod(__Method_GetMediaEngineInstanceGuid, serviceImpl.GetMediaEngineInstanceGuid)
        .AddMethod(__Method_GetNumberPlayers, serviceImpl.GetNumberPlayers)
        .AddMethod(__Method_GetMediaEngineSettings, serviceImpl.GetMediaEngineSettings)
        .AddMethod(__Method_GetPlayersState, serviceImpl.GetPlayersState)
        .AddMethod(__Method_ReloadMediaEngineSettings, serviceImpl.ReloadMediaEngineSettings)
        .AddMethod(__Method_SetupCallbackEventsConnection, serviceImpl.SetupCallbackEventsConnection)
        .AddMethod(__Method_Close, serviceImpl.Close)
        .AddMethod(__Method_CueItem, serviceImpl.CueItem)
        .AddMethod(__Method_ReCue, serviceImpl.ReCue)
        .AddMethod(__Method_PlayItem, serviceImpl.PlayItem)
        .AddMethod(__Method_Play, serviceImpl.Play)
        .AddMethod(__Method_Pause, serviceImpl.Pause)
        .AddMethod(__Method_CueItemSegment, serviceImpl.CueItemSegment)
        .AddMethod(__Method_PlayItemSegment, serviceImpl.PlayItemSegment)
        .AddMethod(__Method_CueList, serviceImpl.CueList)
        .AddMethod(__Method_ListClearItems, serviceImpl.ListClearItems)
        .AddMethod(__Method_SeekItem, serviceImpl.SeekItem)
        .AddMethod(__Method_SeekActualPosition, serviceImpl.SeekActualPosition)
        .AddMethod(__Method_SeekActualPercent, serviceImpl.SeekActualPercent)
        .AddMethod(__Method_SeekPosition, serviceImpl.SeekPosition)
        .AddMethod(__Method_SeekPercent, serviceImpl.SeekPercent)
        .AddMethod(__Method_SetFallbackMediaList, serviceImpl.SetFallbackMediaList)
        .AddMethod(__Method_ClearFallbackMediaList, serviceImpl.ClearFallbackMediaList)
        .AddMethod(__Method_GetFallbackListRunningState, serviceImpl.GetFallbackListRunningState)
        .AddMethod(__Method_StopAndClearFallbackList, serviceImpl.StopAndClearFallbackList)
        .AddMethod(__Method_SetCurrentVolume, serviceImpl.SetCurrentVolume)
        .AddMethod(__Method_SetDefaultVolume, serviceImpl.SetDefaultVolume)
        .AddMethod(__Method_AddOrUpdateVolumeChange, serviceImpl.AddOrUpdateVolumeChange)
        .AddMethod(__Method_RemoveVolumeChange, serviceImpl.RemoveVolumeChange)
        .AddMethod(__Method_GetVolumeChangeReferences, serviceImpl.GetVolumeChangeReferences)
        .AddMethod(__Method_GetVolumeChanges, serviceImpl.GetVolumeChanges)
        .AddMethod(__Method_Fade, serviceImpl.Fade)
        .AddMethod(__Method_FadeTo, serviceImpl.FadeTo)
        .AddMethod(__Method_AddPositionNotification, serviceImpl.AddPositionNotification)
        .AddMethod(__Method_RemovePositionNotification, serviceImpl.RemovePositionNotification)
        .AddMethod(__Method_SetPreviewMode, serviceImpl.SetPreviewMode)
        .AddMethod(__Method_CompleteActiveLoop, serviceImpl.CompleteActiveLoop)
        .AddMethod(__Method_GetActiveLoop, serviceImpl.GetActiveLoop)
        .AddMethod(__Method_GetPlayLogs, serviceImpl.GetPlayLogs)
        .AddMethod(__Method_SetBRAPIKey, serviceImpl.SetBRAPIKey)
        .AddMethod(__Method_SetNowPlayingInformation, serviceImpl.SetNowPlayingInformation)
        .AddMethod(__Method_ConnectToLiveEngine, serviceImpl.ConnectToLiveEngine).Build();
  }

  /// <summary>Register service method with a service binder with or without implementation. Useful when customizing the service binding logic.
  /// Note: this method is part of an experimental API that can change or be removed without any prior notice.</summary>
  /// <param name="serviceBinder">Service methods will be bound by calling <c>AddMethod</c> on this object.</param>
  /// <param name="serviceImpl">An object implementing the server-side handling logic.</param>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  public static void BindService(grpc::ServiceBinderBase serviceBinder, MediaEngineBase serviceImpl)
  {
    // Unlike the builder overload, this one accepts a null serviceImpl: each method is then
    // registered with a null handler, which lets a binder collect the descriptors alone. When
    // serviceImpl is present, each handler is wrapped in the delegate type for its call shape,
    // here UnaryServerMethod for a NoArgs request and a GStringResult reply.
    serviceBinder.AddMethod(__Method_GetMachineName, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GStringResult>(serviceImpl.GetMachineName));
    // Wraps the handler in the delegate type whose type arguments must match the descriptor's
    // request and response types, NoArgs and GetApplicationInformationResult.
    serviceBinder.AddMethod(__Method_GetApplicationInformation, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GetApplicationInformationResult>(serviceImpl.GetApplicationInformation));
    serviceBinder.AddMethod(__Method_GetApplicationVersion, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GetVersionResponse>(serviceImpl.GetApplicationVersion));
    serviceBinder.AddMethod(__Method_GetProfileName, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GStringResult>(serviceImpl.GetProfileName));
    serviceBinder.AddMethod(__Method_GetMediaEngineInstanceGuid, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GStringResult>(serviceImpl.GetMediaEngineInstanceGuid));
    serviceBinder.AddMethod(__Method_GetNumberPlayers, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GIntegerResult>(serviceImpl.GetNumberPlayers));
    serviceBinder.AddMethod(__Method_GetMediaEngineSettings, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GetMediaEngineSettingsResult>(serviceImpl.GetMediaEngineSettings));
    // The null check is repeated on every line, so a null serviceImpl never causes a dereference
    // anywhere in this method.
    serviceBinder.AddMethod(__Method_GetPlayersState, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GetPlayersStateResult>(serviceImpl.GetPlayersState));
    // The first registration whose request type is not NoArgs; the delegate's type arguments
    // follow the descriptor, ReloadSettingsRequest and GBooleanResult.
    serviceBinder.AddMethod(__Method_ReloadMediaEngineSettings, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.ReloadSettingsRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.ReloadMediaEngineSettings));
    // The only registration using ServerStreamingServerMethod, whose handler takes the request, a
    // response stream writer and the context, matching the streaming signature in MediaEngineBase.
    serviceBinder.AddMethod(__Method_SetupCallbackEventsConnection, serviceImpl == null ? null : new grpc::ServerStreamingServerMethod<global::GaldeLio.MyriadCoreGrpc6.SetupCallbackRequest, global::GaldeLio.MyriadCoreGrpc6.EventDataResponse>(serviceImpl.SetupCallbackEventsConnection));
    // From here the remaining registrations are all unary, and most use GBooleanResult as the
    // response type argument.
    serviceBinder.AddMethod(__Method_Close, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.Close));
    serviceBinder.AddMethod(__Method_CueItem, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.PlayerItemRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.CueItem));
    serviceBinder.AddMethod(__Method_ReCue, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.ReCue));
    serviceBinder.AddMethod(__Method_PlayItem, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.PlayerItemRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.PlayItem));
    serviceBinder.AddMethod(__Method_Play, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.Play));
    serviceBinder.AddMethod(__Method_Pause, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.Pause));
    serviceBinder.AddMethod(__Method_CueItemSegment, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.PlayerItemSegmentRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.CueItemSegment));
    serviceBinder.AddMethod(__Method_PlayItemSegment, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.PlayerItemSegmentRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.PlayItemSegment));
    serviceBinder.AddMethod(__Method_CueList, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.CueListRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.CueList));
    serviceBinder.AddMethod(__Method_ListClearItems, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.PlayerBasicRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.ListClearItems));
    serviceBinder.AddMethod(__Method_SeekItem, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.SeekItemRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.SeekItem));
    serviceBinder.AddMethod(__Method_SeekActualPosition, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.SeekPositionRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.SeekActualPosition));
    serviceBinder.AddMethod(__Method_SeekActualPercent, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.SeekPositionPercentageRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.SeekActualPercent));
    serviceBinder.AddMethod(__Method_SeekPosition, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.SeekPositionRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.SeekPosition));
    serviceBinder.AddMethod(__Method_SeekPercent, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.SeekPositionPercentageRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.SeekPercent));
    serviceBinder.AddMethod(__Method_SetFallbackMediaList, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.MediaListRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.SetFallbackMediaList));
    // ClearFallbackMediaList is registered with NoArgs as its request type, the same as the
    // information getters at the top of this method.
    serviceBinder.AddMethod(__Method_ClearFallbackMediaList, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.ClearFallbackMediaList));
    serviceBinder.AddMethod(__Method_GetFallbackListRunningState, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.GetFallbackListRunningState));
    serviceBinder.AddMethod(__Method_StopAndClearFallbackList, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.StopAndClearFallbackList));
    serviceBinder.AddMethod(__Method_SetCurrentVolume, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.SetVolumeRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.SetCurrentVolume));
    serviceBinder.AddMethod(__Method_SetDefaultVolume, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.SetVolumeRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.SetDefaultVolume));
    serviceBinder.AddMethod(__Method_AddOrUpdateVolumeChange, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.VolumeChangeRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.AddOrUpdateVolumeChange));
    serviceBinder.AddMethod(__Method_RemoveVolumeChange, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.RemoveVolumeChangeRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.RemoveVolumeChange));
    // One of the registrations where both type arguments are types of their own,
    // GetVolumeChangeReferencesRequest and GetVolumeChangeReferencesResponse.
    serviceBinder.AddMethod(__Method_GetVolumeChangeReferences, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesRequest, global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangeReferencesResponse>(serviceImpl.GetVolumeChangeReferences));
    serviceBinder.AddMethod(__Method_GetVolumeChanges, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesRequest, global::GaldeLio.MyriadCoreGrpc6.GetVolumeChangesResponse>(serviceImpl.GetVolumeChanges));
    serviceBinder.AddMethod(__Method_Fade, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.FadeRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.Fade));
    serviceBinder.AddMethod(__Method_FadeTo, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.FadeToRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.FadeTo));
    serviceBinder.AddMethod(__Method_AddPositionNotification, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.AddPositionNotificationRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.AddPositionNotification));
    serviceBinder.AddMethod(__Method_RemovePositionNotification, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.RemovePositionNotificationRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.RemovePositionNotification));
    serviceBinder.AddMethod(__Method_SetPreviewMode, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.SetPreviewModeRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.SetPreviewMode));
    serviceBinder.AddMethod(__Method_CompleteActiveLoop, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.CompleteActiveLoopRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.CompleteActiveLoop));
    serviceBinder.AddMethod(__Method_GetActiveLoop, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopRequest, global::GaldeLio.MyriadCoreGrpc6.GetActiveLoopResponse>(serviceImpl.GetActiveLoop));
    serviceBinder.AddMethod(__Method_GetPlayLogs, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsRequest, global::GaldeLio.MyriadCoreGrpc6.GetPlayLogsResponse>(serviceImpl.GetPlayLogs));
    serviceBinder.AddMethod(__Method_SetBRAPIKey, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.SetBRAPIKeyRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.SetBRAPIKey));
    serviceBinder.AddMethod(__Method_SetNowPlayingInformation, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.NowPlayingInfoRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(serviceImpl.SetNowPlayingInformation));
    // The last registration; ConnectToLiveEngine is bound with GVoidResult as its response type,
    // so it covers the only method not replying with one of the other result types.
    serviceBinder.AddMethod(__Method_ConnectToLiveEngine, serviceImpl == null ? null : new grpc::UnaryServerMethod<global::GaldeLio.MyriadCoreGrpc6.ConnectToLiveEngineRequest, global::GaldeLio.MyriadCoreGrpc6.GVoidResult>(serviceImpl.ConnectToLiveEngine));
  }

}
#endregion
}
#endregion
