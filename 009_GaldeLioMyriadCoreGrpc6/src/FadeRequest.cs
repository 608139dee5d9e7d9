/*
 * Holds a fade request of five scalar fields (a player reference and a change reference as 32-bit
 * integers, and a start time, duration and notify volume as doubles) and converts it to and from
 * the protocol buffer wire format. Output runs from WriteTo through the library's raw-message
 * writer into InternalWriteTo, which emits only non-zero fields in field-number order. Input runs
 * from MergeFrom(CodedInputStream) into InternalMergeFrom, which dispatches on each wire tag.
 * Unrecognised tags are kept in _unknownFields, so they carry through a read, copy, merge and
 * re-write. Equality, hashing, writing, sizing and merging all treat zero as the unset value.
 */
#pragma warning disable 1591, 0612, 3021, 8981
#region Designer generated code

using pb = global::Google.Protobuf;
using pbc = global::Google.Protobuf.Collections;
using pbr = global::Google.Protobuf.Reflection;
using scg = global::System.Collections.Generic;
namespace GaldeLio.MyriadCoreGrpc6 {
#region Messages
public sealed class FadeRequest : pb::IMessage<FadeRequest>
    , pb::IBufferMessage
{
  /// <summary>
  /// Shared parser whose factory hands each parse a new, empty FadeRequest to fill.
  /// </summary>
  private static readonly pb::MessageParser<FadeRequest> _parser = new pb::MessageParser<FadeRequest>(() => new FadeRequest());
  /// <summary>
  /// Null until an unrecognised tag is read or a merge brings in unknown fields; GetHashCode,
  /// InternalWriteTo and CalculateSize skip it while it is null.
  /// </summary>
  private pb::UnknownFieldSet _unknownFields;
  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public static pb::MessageParser<FadeRequest> Parser { get { return _parser; } }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public static pbr::MessageDescriptor Descriptor {
    // Takes the schema at position 40 of the reflection descriptor's message list, so that
    // position must match where this message sits in the schema's message order.
    get { return global::GaldeLio.MyriadCoreGrpc6.MediaEngineReflection.Descriptor.MessageTypes[40]; }
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  pbr::MessageDescriptor pb::IMessage.Descriptor {
    get { return Descriptor; }
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public FadeRequest() {
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public FadeRequest(FadeRequest other) : this() {
    // All five fields are value types, so plain assignment gives an independent copy; only the
    // unknown-field set is cloned, so the two objects do not share it.
    playerReference_ = other.playerReference_;
    startTimeSeconds_ = other.startTimeSeconds_;
    durationSeconds_ = other.durationSeconds_;
    notifyVolume_ = other.notifyVolume_;
    changeReference_ = other.changeReference_;
    _unknownFields = pb::UnknownFieldSet.Clone(other._unknownFields);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public FadeRequest Clone() {
    return new FadeRequest(this);
  }

  /// <summary>Field number for the "player_reference" field.</summary>
  public const int PlayerReferenceFieldNumber = 1;
  private int playerReference_;
  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public int PlayerReference {
    get { return playerReference_; }
    set {
      playerReference_ = value;
    }
  }

  /// <summary>Field number for the "start_time_seconds" field.</summary>
  public const int StartTimeSecondsFieldNumber = 2;
  private double startTimeSeconds_;
  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public double StartTimeSeconds {
    get { return startTimeSeconds_; }
    set {
      startTimeSeconds_ = value;
    }
  }

  /// <summary>Field number for the "duration_seconds" field.</summary>
  public const int DurationSecondsFieldNumber = 3;
  private double durationSeconds_;
  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public double DurationSeconds {
    get { return durationSeconds_; }
    set {
      durationSeconds_ = value;
    }
  }

  /// <summary>Field number for the "notify_volume" field.</summary>
  public const int NotifyVolumeFieldNumber = 4;
  private double notifyVolume_;
  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public double NotifyVolume {
    get { return notifyVolume_; }
    set {
      notifyVolume_ = value;
    }
  }

  /// <summary>Field number for the "change_reference" field.</summary>
  public const int ChangeReferenceFieldNumber = 5;
  private int changeReference_;
  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public int ChangeReference {
    get { return changeReference_; }
    set {
      changeReference_ = value;
    }
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public override bool Equals(object other) {
    // A null or non-FadeRequest argument becomes null through the as cast, which the typed
    // overload answers with false.
    return Equals(other as FadeRequest);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public bool Equals(FadeRequest other) {
    if (ReferenceEquals(other, null)) {
      return false;
    }
    if (ReferenceEquals(other, this)) {
      return true;
    }
    if (PlayerReference != other.PlayerReference) return false;
    // Doubles are compared by bit pattern rather than with ==, so two NaN values count as equal,
    // which keeps Equals in step with the bitwise hash used in GetHashCode.
    if (!pbc::ProtobufEqualityComparers.BitwiseDoubleEqualityComparer.Equals(StartTimeSeconds, other.StartTimeSeconds)) return false;
    if (!pbc::ProtobufEqualityComparers.BitwiseDoubleEqualityComparer.Equals(DurationSeconds, other.DurationSeconds)) return false;
    if (!pbc::ProtobufEqualityComparers.BitwiseDoubleEqualityComparer.Equals(NotifyVolume, other.NotifyVolume)) return false;
    if (ChangeReference != other.ChangeReference) return false;
    return Equals(_unknownFields, other._unknownFields);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public override int GetHashCode() {
    // Starts at 1 and XORs in only non-zero fields, so a zero field adds nothing; for example
    // PlayerReference 5 with everything else zero gives 1 ^ 5 = 4, since an int hashes to its own
    // value.
    int hash = 1;
    if (PlayerReference != 0) hash ^= PlayerReference.GetHashCode();
    if (StartTimeSeconds != 0D) hash ^= pbc::ProtobufEqualityComparers.BitwiseDoubleEqualityComparer.GetHashCode(StartTimeSeconds);
    if (DurationSeconds != 0D) hash ^= pbc::ProtobufEqualityComparers.BitwiseDoubleEqualityComparer.GetHashCode(DurationSeconds);
    if (NotifyVolume != 0D) hash ^= pbc::ProtobufEqualityComparers.BitwiseDoubleEqualityComparer.GetHashCode(NotifyVolume);
    if (ChangeReference != 0) hash ^= ChangeReference.GetHashCode();
    if (_unknownFields != null) {
      hash ^= _unknownFields.GetHashCode();
    }
    return hash;
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public override string ToString() {
    return pb::JsonFormatter.ToDiagnosticString(this);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public void WriteTo(pb::CodedOutputStream output) {
    output.WriteRawMessage(this);
  }
  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  void pb::IBufferMessage.InternalWriteTo(ref pb::WriteContext output) {
    // Zero values are not written, so a reader cannot tell an absent field from a zero one. Tag 8
    // is the field number shifted left three bits joined with wire type 0 (varint): (1 << 3) | 0 =
    // 8.
    if (PlayerReference != 0) {
      output.WriteRawTag(8);
      output.WriteInt32(PlayerReference);
    }
    if (StartTimeSeconds != 0D) {
      // Tag 17 is (2 << 3) | 1, wire type 1 being a fixed 64-bit value, which is how each double
      // is sent; 25 and 33 follow the same rule for fields 3 and 4.
      output.WriteRawTag(17);
      output.WriteDouble(StartTimeSeconds);
    }
    if (DurationSeconds != 0D) {
      output.WriteRawTag(25);
      output.WriteDouble(DurationSeconds);
    }
    if (NotifyVolume != 0D) {
      output.WriteRawTag(33);
      output.WriteDouble(NotifyVolume);
    }
    if (ChangeReference != 0) {
      // Tag 40 is (5 << 3) | 0, a varint like field 1.
      output.WriteRawTag(40);
      output.WriteInt32(ChangeReference);
    }
    // Unknown fields are appended after all known fields.
    if (_unknownFields != null) {
      _unknownFields.WriteTo(ref output);
    }
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public int CalculateSize() {
    // Uses the same non-zero tests as InternalWriteTo, so the count matches what is written; each
    // tag costs 1 byte because every field number is below 16.
    int size = 0;
    if (PlayerReference != 0) {
      // An int32 varint takes 1 to 5 bytes when non-negative and 10 when negative, because
      // negatives are sign-extended; for example 300 costs 1 + 2 = 3 bytes and -1 costs 1 + 10 =
      // 11.
      size += 1 + pb::CodedOutputStream.ComputeInt32Size(PlayerReference);
    }
    if (StartTimeSeconds != 0D) {
      // A double always costs a 1-byte tag plus 8 fixed bytes, whatever its value.
      size += 1 + 8;
    }
    if (DurationSeconds != 0D) {
      size += 1 + 8;
    }
    if (NotifyVolume != 0D) {
      size += 1 + 8;
    }
    if (ChangeReference != 0) {
      size += 1 + pb::CodedOutputStream.ComputeInt32Size(ChangeReference);
    }
    if (_unknownFields != null) {
      size += _unknownFields.CalculateSize();
    }
    return size;
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public void MergeFrom(FadeRequest other) {
    // Merging null leaves this message unchanged.
    if (other == null) {
      return;
    }
    // Only non-zero source fields overwrite, so a merge can set a field but never reset it to
    // zero; merging a source with DurationSeconds 0 into a target holding 2.5 leaves 2.5.
    if (other.PlayerReference != 0) {
      PlayerReference = other.PlayerReference;
    }
    if (other.StartTimeSeconds != 0D) {
      StartTimeSeconds = other.StartTimeSeconds;
    }
    if (other.DurationSeconds != 0D) {
      DurationSeconds = other.DurationSeconds;
    }
    if (other.NotifyVolume != 0D) {
      NotifyVolume = other.NotifyVolume;
    }
    if (other.ChangeReference != 0) {
      ChangeReference = other.ChangeReference;
    }
    // Unknown fields from both messages are combined rather than replaced.
    _unknownFields = pb::UnknownFieldSet.MergeFrom(_unknownFields, other._unknownFields);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public void MergeFrom(pb::CodedInputStream input) {
    input.ReadRawMessage(this);
  }
  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  void pb::IBufferMessage.InternalMergeFrom(ref pb::ParseContext input) {
    uint tag;
    // ReadTag returns 0 at the end of the input, which ends the loop. A field that appears more
    // than once is assigned each time, so the last occurrence wins.
    while ((tag = input.ReadTag()) != 0) {
      switch(tag) {
          default:
            // Any tag not listed below is stored in _unknownFields rather than dropped. This
            // includes other field numbers and known numbers sent with a different wire type, such
            // as 9 for field 1.
            _unknownFields = pb::UnknownFieldSet.MergeFieldFrom(_unknownFields, ref input);
            break;
          case 8: {
            PlayerReference = input.ReadInt32();
            break;
          }
          case 17: {
            StartTimeSeconds = input.ReadDouble();
            break;
          }
          case 25: {
            DurationSeconds = input.ReadDouble();
            break;
          }
          case 33: {
            NotifyVolume = input.ReadDouble();
            break;
          }
          case 40: {
            ChangeReference = input.ReadInt32();
            break;
          }
        }
    }
  }
}
#endregion
}
#endregion Designer generated code
