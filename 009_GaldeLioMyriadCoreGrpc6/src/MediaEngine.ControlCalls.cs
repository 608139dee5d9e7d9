#pragma warning disable 0414, 1591, 8981
#region Designer generated code

using grpc = global::Grpc.Core;

namespace GaldeLio.MyriadCoreGrpc6 {
#region Services
/// <summary>
/// The MediaEngine calls whose messages are in MediaEngineControl.proto: the same service name and
/// helpers as the calls in MediaEngine.Service.cs, written the way grpc_csharp_plugin writes them.
/// </summary>
public static partial class MediaEngine
{
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.GetEncodersStateResult> __Marshaller_mediaengine_GetEncodersStateResult = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.GetEncodersStateResult.Parser));
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.MuteRequest> __Marshaller_mediaengine_MuteRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.MuteRequest.Parser));
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.UnMuteRequest> __Marshaller_mediaengine_UnMuteRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.UnMuteRequest.Parser));
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.PlayNextListItemRequest> __Marshaller_mediaengine_PlayNextListItemRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.PlayNextListItemRequest.Parser));
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Marshaller<global::GaldeLio.MyriadCoreGrpc6.SetDuckedRequest> __Marshaller_mediaengine_SetDuckedRequest = grpc::Marshallers.Create(__Helper_SerializeMessage, context => __Helper_DeserializeMessage(context, global::GaldeLio.MyriadCoreGrpc6.SetDuckedRequest.Parser));

  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GetEncodersStateResult> __Method_GetEncodersState = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.NoArgs, global::GaldeLio.MyriadCoreGrpc6.GetEncodersStateResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "GetEncodersState",
      __Marshaller_mediaengine_NoArgs,
      __Marshaller_mediaengine_GetEncodersStateResult);

  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.MuteRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_Mute = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.MuteRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "Mute",
      __Marshaller_mediaengine_MuteRequest,
      __Marshaller_mediaengine_GBooleanResult);

  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.UnMuteRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_UnMute = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.UnMuteRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "UnMute",
      __Marshaller_mediaengine_UnMuteRequest,
      __Marshaller_mediaengine_GBooleanResult);

  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayNextListItemRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_PlayNextListItem = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.PlayNextListItemRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "PlayNextListItem",
      __Marshaller_mediaengine_PlayNextListItemRequest,
      __Marshaller_mediaengine_GBooleanResult);

  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
  static readonly grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SetDuckedRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> __Method_SetPlayerIsDucked = new grpc::Method<global::GaldeLio.MyriadCoreGrpc6.SetDuckedRequest, global::GaldeLio.MyriadCoreGrpc6.GBooleanResult>(
      grpc::MethodType.Unary,
      __ServiceName,
      "SetPlayerIsDucked",
      __Marshaller_mediaengine_SetDuckedRequest,
      __Marshaller_mediaengine_GBooleanResult);

  /// <summary>Client for MediaEngine</summary>
  public partial class MediaEngineClient
  {
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GetEncodersStateResult GetEncodersState(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetEncodersState(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GetEncodersStateResult GetEncodersState(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      return CallInvoker.BlockingUnaryCall(__Method_GetEncodersState, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GetEncodersStateResult> GetEncodersStateAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return GetEncodersStateAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GetEncodersStateResult> GetEncodersStateAsync(global::GaldeLio.MyriadCoreGrpc6.NoArgs request, grpc::CallOptions options)
    {
      return CallInvoker.AsyncUnaryCall(__Method_GetEncodersState, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult Mute(global::GaldeLio.MyriadCoreGrpc6.MuteRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return Mute(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult Mute(global::GaldeLio.MyriadCoreGrpc6.MuteRequest request, grpc::CallOptions options)
    {
      return CallInvoker.BlockingUnaryCall(__Method_Mute, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> MuteAsync(global::GaldeLio.MyriadCoreGrpc6.MuteRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return MuteAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> MuteAsync(global::GaldeLio.MyriadCoreGrpc6.MuteRequest request, grpc::CallOptions options)
    {
      return CallInvoker.AsyncUnaryCall(__Method_Mute, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult UnMute(global::GaldeLio.MyriadCoreGrpc6.UnMuteRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return UnMute(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult UnMute(global::GaldeLio.MyriadCoreGrpc6.UnMuteRequest request, grpc::CallOptions options)
    {
      return CallInvoker.BlockingUnaryCall(__Method_UnMute, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> UnMuteAsync(global::GaldeLio.MyriadCoreGrpc6.UnMuteRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return UnMuteAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> UnMuteAsync(global::GaldeLio.MyriadCoreGrpc6.UnMuteRequest request, grpc::CallOptions options)
    {
      return CallInvoker.AsyncUnaryCall(__Method_UnMute, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult PlayNextListItem(global::GaldeLio.MyriadCoreGrpc6.PlayNextListItemRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return PlayNextListItem(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult PlayNextListItem(global::GaldeLio.MyriadCoreGrpc6.PlayNextListItemRequest request, grpc::CallOptions options)
    {
      return CallInvoker.BlockingUnaryCall(__Method_PlayNextListItem, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> PlayNextListItemAsync(global::GaldeLio.MyriadCoreGrpc6.PlayNextListItemRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return PlayNextListItemAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> PlayNextListItemAsync(global::GaldeLio.MyriadCoreGrpc6.PlayNextListItemRequest request, grpc::CallOptions options)
    {
      return CallInvoker.AsyncUnaryCall(__Method_PlayNextListItem, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SetPlayerIsDucked(global::GaldeLio.MyriadCoreGrpc6.SetDuckedRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SetPlayerIsDucked(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual global::GaldeLio.MyriadCoreGrpc6.GBooleanResult SetPlayerIsDucked(global::GaldeLio.MyriadCoreGrpc6.SetDuckedRequest request, grpc::CallOptions options)
    {
      return CallInvoker.BlockingUnaryCall(__Method_SetPlayerIsDucked, null, options, request);
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetPlayerIsDuckedAsync(global::GaldeLio.MyriadCoreGrpc6.SetDuckedRequest request, grpc::Metadata headers = null, global::System.DateTime? deadline = null, global::System.Threading.CancellationToken cancellationToken = default(global::System.Threading.CancellationToken))
    {
      return SetPlayerIsDuckedAsync(request, new grpc::CallOptions(headers, deadline, cancellationToken));
    }
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("grpc_csharp_plugin", null)]
    public virtual grpc::AsyncUnaryCall<global::GaldeLio.MyriadCoreGrpc6.GBooleanResult> SetPlayerIsDuckedAsync(global::GaldeLio.MyriadCoreGrpc6.SetDuckedRequest request, grpc::CallOptions options)
    {
      return CallInvoker.AsyncUnaryCall(__Method_SetPlayerIsDucked, null, options, request);
    }
  }
}
#endregion
}
#endregion
