/*
 * Defines two Protocol Buffers message types for media-engine replies: one carries a list of
 * 32-bit integers and the other a list of strings, each in field 1. The static Parser creates an
 * empty instance and fills it through InternalMergeFrom. WriteTo and CalculateSize walk that same
 * single field, followed by any unknown fields kept from input. Both types keep fields they do not
 * recognise in _unknownFields, so parsing and then writing a message carries those fields through.
 * Descriptor looks each type up by its position in MediaEngineReflection's message list, so that
 * index must match the schema's message order.
 */
#pragma warning disable 1591, 0612, 3021
#region Designer generated code

using pb = global::Google.Protobuf;
using pbc = global::Google.Protobuf.Collections;
using pbr = global::Google.Protobuf.Reflection;
using scg = global::System.Collections.Generic;
namespace GaldeLio.MyriadCoreGrpc6 {

#region Messages
public sealed partial class GetVolumeChangeReferencesResponse : pb::IMessage<GetVolumeChangeReferencesResponse>
    , pb::IBufferMessage
{
  /// <summary>
  /// Shared parser whose factory supplies a fresh empty message for each parse, so parsed instances
  /// never share list or unknown-field state.
  /// </summary>
  private static readonly pb::MessageParser<GetVolumeChangeReferencesResponse> _parser = new pb::MessageParser<GetVolumeChangeReferencesResponse>(() => new GetVolumeChangeReferencesResponse());
  /// <summary>
  /// Holds fields with unrecognised tags read during parsing; it stays null until one is seen,
  /// which is why each use below checks for null first.
  /// </summary>
  private pb::UnknownFieldSet _unknownFields;

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public static pb::MessageParser<GetVolumeChangeReferencesResponse> Parser { get { return _parser; } }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public static pbr::MessageDescriptor Descriptor {
    // Position 37 in the file descriptor's message list; if the schema's message order changes,
    // this index must follow or reflection reports the wrong type.
    get { return global::GaldeLio.MyriadCoreGrpc6.MediaEngineReflection.Descriptor.MessageTypes[37]; }
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  pbr::MessageDescriptor pb::IMessage.Descriptor {
    get { return Descriptor; }
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public GetVolumeChangeReferencesResponse() {
    // OnConstruction is a partial method; with no implementing part the call is removed, so
    // construction does nothing beyond the field initialisers.
    OnConstruction();
  }

  partial void OnConstruction();

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public GetVolumeChangeReferencesResponse(GetVolumeChangeReferencesResponse other) : this() {
    // Clones the list so the copy and the source can be changed independently afterwards.
    references_ = other.references_.Clone();
    _unknownFields = pb::UnknownFieldSet.Clone(other._unknownFields);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public GetVolumeChangeReferencesResponse Clone() {
    return new GetVolumeChangeReferencesResponse(this);
  }

  /// <summary>Field number for the "references" field.</summary>
  public const int ReferencesFieldNumber = 1;
  /// <summary>
  /// Codec for tag 10, which is field 1 with wire type 2 ((1 &lt;&lt; 3) | 2), so the list is
  /// written packed: one tag, one length, then every value as a varint.
  /// </summary>
  private static readonly pb::FieldCodec<int> _repeated_references_codec
      = pb::FieldCodec.ForInt32(10);
  private readonly pbc::RepeatedField<int> references_ = new pbc::RepeatedField<int>();
  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public pbc::RepeatedField<int> References {
    get { return references_; }
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public override bool Equals(object other) {
    return Equals(other as GetVolumeChangeReferencesResponse);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public bool Equals(GetVolumeChangeReferencesResponse other) {
    if (ReferenceEquals(other, null)) {
      return false;
    }
    if (ReferenceEquals(other, this)) {
      return true;
    }
    // Compares the lists element by element in order, so the same numbers in a different order
    // make the messages unequal.
    if(!references_.Equals(other.references_)) return false;
    return Equals(_unknownFields, other._unknownFields);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public override int GetHashCode() {
    int hash = 1;
    // Starts from 1 and XORs in the list and unknown-field hashes; messages equal under Equals
    // hash equally because both methods use the same parts.
    hash ^= references_.GetHashCode();
    if (_unknownFields != null) {
      hash ^= _unknownFields.GetHashCode();
    }
    return hash;
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public override string ToString() {
    // Produces JSON text of the current contents for diagnostics and logging.
    return pb::JsonFormatter.ToDiagnosticString(this);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public void WriteTo(pb::CodedOutputStream output) {
    // Hands off to the stream, which calls back into InternalWriteTo below.
    output.WriteRawMessage(this);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  void pb::IBufferMessage.InternalWriteTo(ref pb::WriteContext output) {
    // Writes field 1 first, then any kept unknown fields; an empty list writes nothing, so an
    // empty message with no unknown fields encodes to zero bytes.
    references_.WriteTo(ref output, _repeated_references_codec);
    if (_unknownFields != null) {
      _unknownFields.WriteTo(ref output);
    }
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public int CalculateSize() {
    int size = 0;
    // Example: References [1, 300] packs as one tag byte, one length byte, 1 byte for 1 and 2
    // bytes for 300, giving 5; a negative value costs 10 bytes as a varint.
    size += references_.CalculateSize(_repeated_references_codec);
    if (_unknownFields != null) {
      size += _unknownFields.CalculateSize();
    }
    return size;
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public void MergeFrom(GetVolumeChangeReferencesResponse other) {
    // A null source is ignored and this message is left unchanged.
    if (other == null) {
      return;
    }
    // Appends rather than replaces: merging [3] into [1, 2] yields [1, 2, 3], and duplicate values
    // are kept.
    references_.Add(other.references_);
    _unknownFields = pb::UnknownFieldSet.MergeFrom(_unknownFields, other._unknownFields);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public void MergeFrom(pb::CodedInputStream input) {
    // Parses into this instance without clearing it first, so values read are added after any
    // already in References.
    input.ReadRawMessage(this);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  void pb::IBufferMessage.InternalMergeFrom(ref pb::ParseContext input) {
    uint tag;
    // ReadTag returns 0 at the end of the input, which ends the loop.
    while ((tag = input.ReadTag()) != 0) {
    switch(tag) {
        default:
          // Unrecognised tags are stored rather than dropped, so InternalWriteTo writes them back
          // out after the known field.
          _unknownFields = pb::UnknownFieldSet.MergeFieldFrom(_unknownFields, ref input);
          break;
        // Tag 8 is field 1 as a single unpacked varint ((1 << 3) | 0) and tag 10 is the packed
        // form; accepting both lets either encoding of the list parse into the same result.
        case 8:
        case 10: {
          references_.AddEntriesFrom(ref input, _repeated_references_codec);
          break;
        }
      }
    }
  }

}

public sealed partial class GetVolumeChangesResponse : pb::IMessage<GetVolumeChangesResponse>
    , pb::IBufferMessage
{
  private static readonly pb::MessageParser<GetVolumeChangesResponse> _parser = new pb::MessageParser<GetVolumeChangesResponse>(() => new GetVolumeChangesResponse());
  private pb::UnknownFieldSet _unknownFields;

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public static pb::MessageParser<GetVolumeChangesResponse> Parser { get { return _parser; } }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public static pbr::MessageDescriptor Descriptor {
    // Position 39 in the same message list; it must stay in step with the schema just like the
    // index in the other type.
    get { return global::GaldeLio.MyriadCoreGrpc6.MediaEngineReflection.Descriptor.MessageTypes[39]; }
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  pbr::MessageDescriptor pb::IMessage.Descriptor {
    get { return Descriptor; }
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public GetVolumeChangesResponse() {
    OnConstruction();
  }

  partial void OnConstruction();

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public GetVolumeChangesResponse(GetVolumeChangesResponse other) : this() {
    // Clones the list so later additions or removals on either message do not affect the other.
    volumeChangesJsons_ = other.volumeChangesJsons_.Clone();
    _unknownFields = pb::UnknownFieldSet.Clone(other._unknownFields);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public GetVolumeChangesResponse Clone() {
    return new GetVolumeChangesResponse(this);
  }

  /// <summary>Field number for the "volume_changes_jsons" field.</summary>
  public const int VolumeChangesJsonsFieldNumber = 1;
  /// <summary>
  /// Tag 10 is field 1 with the length-delimited wire type; strings are never packed, so each entry
  /// is written as its own tag, length and UTF-8 bytes.
  /// </summary>
  private static readonly pb::FieldCodec<string> _repeated_volumeChangesJsons_codec
      = pb::FieldCodec.ForString(10);
  private readonly pbc::RepeatedField<string> volumeChangesJsons_ = new pbc::RepeatedField<string>();
  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public pbc::RepeatedField<string> VolumeChangesJsons {
    get { return volumeChangesJsons_; }
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public override bool Equals(object other) {
    // A non-null object of another type becomes null through the cast and so compares unequal.
    return Equals(other as GetVolumeChangesResponse);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public bool Equals(GetVolumeChangesResponse other) {
    if (ReferenceEquals(other, null)) {
      return false;
    }
    if (ReferenceEquals(other, this)) {
      return true;
    }
    // Compares the strings ordinally in list order, so a reordered or differently cased entry
    // makes the messages unequal.
    if(!volumeChangesJsons_.Equals(other.volumeChangesJsons_)) return false;
    return Equals(_unknownFields, other._unknownFields);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public override int GetHashCode() {
    int hash = 1;
    hash ^= volumeChangesJsons_.GetHashCode();
    if (_unknownFields != null) {
      hash ^= _unknownFields.GetHashCode();
    }
    return hash;
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public override string ToString() {
    return pb::JsonFormatter.ToDiagnosticString(this);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public void WriteTo(pb::CodedOutputStream output) {
    output.WriteRawMessage(this);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  void pb::IBufferMessage.InternalWriteTo(ref pb::WriteContext output) {
    // Writes each string as a separate field-1 entry in list order, then any kept unknown fields.
    volumeChangesJsons_.WriteTo(ref output, _repeated_volumeChangesJsons_codec);
    if (_unknownFields != null) {
      _unknownFields.WriteTo(ref output);
    }
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public int CalculateSize() {
    int size = 0;
    // Example: VolumeChangesJsons ["ab", ""] costs 1 + 1 + 2 for the first entry and 1 + 1 + 0 for
    // the empty one, giving 6 bytes.
    size += volumeChangesJsons_.CalculateSize(_repeated_volumeChangesJsons_codec);
    if (_unknownFields != null) {
      size += _unknownFields.CalculateSize();
    }
    return size;
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public void MergeFrom(GetVolumeChangesResponse other) {
    if (other == null) {
      return;
    }
    // Appends the other message's strings after this one's, keeping their order and any
    // duplicates.
    volumeChangesJsons_.Add(other.volumeChangesJsons_);
    _unknownFields = pb::UnknownFieldSet.MergeFrom(_unknownFields, other._unknownFields);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public void MergeFrom(pb::CodedInputStream input) {
    // Parses into this instance without clearing it, so strings read are appended after existing
    // entries.
    input.ReadRawMessage(this);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGenerated]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  void pb::IBufferMessage.InternalMergeFrom(ref pb::ParseContext input) {
    uint tag;
    while ((tag = input.ReadTag()) != 0) {
    switch(tag) {
        default:
          _unknownFields = pb::UnknownFieldSet.MergeFieldFrom(_unknownFields, ref input);
          break;
        // Only tag 10 is matched because strings always use the length-delimited wire type; a
        // field-1 entry arriving with tag 8 falls to default and is kept as an unknown field.
        case 10: {
          volumeChangesJsons_.AddEntriesFrom(ref input, _repeated_volumeChangesJsons_codec);
          break;
        }
      }
    }
  }

}

#endregion

}

#endregion Designer generated code
