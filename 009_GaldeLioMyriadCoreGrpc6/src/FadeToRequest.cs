/*
 * Holds a fade-to request of six scalar fields (player and change references as 32-bit integers,
 * and start time, duration, target volume and notify volume as doubles) and converts it to and
 * from the protocol buffer wire format. ToVolume takes field 4, so NotifyVolume is field 5 and
 * ChangeReference is field 6, and each wire tag is built from those numbers. Output runs WriteTo →
 * InternalWriteTo and input runs MergeFrom(CodedInputStream) → InternalMergeFrom, with
 * unrecognised tags held in _unknownFields so they pass through a read, copy, merge and re-write.
 * Zero counts as unset throughout: it is never written, hashed or merged.
 */
#pragma warning disable 1591, 0612, 3021, 8981
#region Designer generated code

using pb = global::Google.Protobuf;
using pbc = global::Google.Protobuf.Collections;
using pbr = global::Google.Protobuf.Reflection;
using scg = global::System.Collections.Generic;
namespace GaldeLio.MyriadCoreGrpc6 {
#region Messages
public sealed class FadeToRequest : pb::IMessage<FadeToRequest>
    , pb::IBufferMessage
{
  /// <summary>
  /// Shared parser whose factory gives each parse a new, empty FadeToRequest to fill.
  /// </summary>
  private static readonly pb::MessageParser<FadeToRequest> _parser = new pb::MessageParser<FadeToRequest>(() => new FadeToRequest());
  /// <summary>
  /// Null until an unknown tag is read or merged in; hashing, writing and sizing skip it while it
  /// is null.
  /// </summary>
  private pb::UnknownFieldSet _unknownFields;
  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public static pb::MessageParser<FadeToRequest> Parser { get { return _parser; } }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public static pbr::MessageDescriptor Descriptor {
    // Takes the schema at position 41 of the reflection descriptor's message list, so that
    // position must match this message's place in the schema's message order.
    get { return global::GaldeLio.MyriadCoreGrpc6.MediaEngineReflection.Descriptor.MessageTypes[41]; }
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  pbr::MessageDescriptor pb::IMessage.Descriptor {
    get { return Descriptor; }
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public FadeToRequest() {
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public FadeToRequest(FadeToRequest other) : this() {
    // Six value-type fields copy by assignment; only the unknown-field set is cloned, so the copy
    // does not share it with the source.
    playerReference_ = other.playerReference_;
    startTimeSeconds_ = other.startTimeSeconds_;
    durationSeconds_ = other.durationSeconds_;
    toVolume_ = other.toVolume_;
    notifyVolume_ = other.notifyVolume_;
    changeReference_ = other.changeReference_;
    _unknownFields = pb::UnknownFieldSet.Clone(other._unknownFields);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public FadeToRequest Clone() {
    return new FadeToRequest(this);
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

  /// <summary>Field number for the "to_volume" field.</summary>
  public const int ToVolumeFieldNumber = 4;
  private double toVolume_;
  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public double ToVolume {
    get { return toVolume_; }
    set {
      toVolume_ = value;
    }
  }

  /// <summary>Field number for the "notify_volume" field.</summary>
  public const int NotifyVolumeFieldNumber = 5;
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
  public const int ChangeReferenceFieldNumber = 6;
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
    // The as cast turns null or any other type into null, which the typed overload rejects.
    return Equals(other as FadeToRequest);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public bool Equals(FadeToRequest other) {
    if (ReferenceEquals(other, null)) {
      return false;
    }
    if (ReferenceEquals(other, this)) {
      return true;
    }
    if (PlayerReference != other.PlayerReference) return false;
    if (!pbc::ProtobufEqualityComparers.BitwiseDoubleEqualityComparer.Equals(StartTimeSeconds, other.StartTimeSeconds)) return false;
    if (!pbc::ProtobufEqualityComparers.BitwiseDoubleEqualityComparer.Equals(DurationSeconds, other.DurationSeconds)) return false;
    // ToVolume and NotifyVolume are compared by bit pattern, so a NaN volume equals a NaN volume
    // in the other message, matching the bitwise hash below.
    if (!pbc::ProtobufEqualityComparers.BitwiseDoubleEqualityComparer.Equals(ToVolume, other.ToVolume)) return false;
    if (!pbc::ProtobufEqualityComparers.BitwiseDoubleEqualityComparer.Equals(NotifyVolume, other.NotifyVolume)) return false;
    if (ChangeReference != other.ChangeReference) return false;
    return Equals(_unknownFields, other._unknownFields);
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public override int GetHashCode() {
    // XORs only non-zero fields into a start value of 1, so messages that are equal under Equals
    // hash alike; for example ChangeReference 6 alone gives 1 ^ 6 = 7.
    int hash = 1;
    if (PlayerReference != 0) hash ^= PlayerReference.GetHashCode();
    if (StartTimeSeconds != 0D) hash ^= pbc::ProtobufEqualityComparers.BitwiseDoubleEqualityComparer.GetHashCode(StartTimeSeconds);
    if (DurationSeconds != 0D) hash ^= pbc::ProtobufEqualityComparers.BitwiseDoubleEqualityComparer.GetHashCode(DurationSeconds);
    if (ToVolume != 0D) hash ^= pbc::ProtobufEqualityComparers.BitwiseDoubleEqualityComparer.GetHashCode(ToVolume);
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
    // Each field is written only when non-zero, in field-number order. Tag 8 is (1 << 3) | 0:
    // field 1 as a varint.
    if (PlayerReference != 0) {
      output.WriteRawTag(8);
      output.WriteInt32(PlayerReference);
    }
    if (StartTimeSeconds != 0D) {
      // Tag 17 is (2 << 3) | 1: field 2 as a fixed 64-bit value, the wire type used for every
      // double here.
      output.WriteRawTag(17);
      output.WriteDouble(StartTimeSeconds);
    }
    if (DurationSeconds != 0D) {
      output.WriteRawTag(25);
      output.WriteDouble(DurationSeconds);
    }
    if (ToVolume != 0D) {
      // Tag 33 is (4 << 3) | 1: ToVolume as field 4, fixed 64-bit.
      output.WriteRawTag(33);
      output.WriteDouble(ToVolume);
    }
    if (NotifyVolume != 0D) {
      // NotifyVolume is field 5, so its tag is (5 << 3) | 1 = 41.
      output.WriteRawTag(41);
      output.WriteDouble(NotifyVolume);
    }
    if (ChangeReference != 0) {
      // ChangeReference is field 6 as a varint, so its tag is (6 << 3) | 0 = 48.
      output.WriteRawTag(48);
      output.WriteInt32(ChangeReference);
    }
    // Unknown fields go after all known fields.
    if (_unknownFields != null) {
      _unknownFields.WriteTo(ref output);
    }
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public int CalculateSize() {
    // Uses the same non-zero tests as InternalWriteTo so the count matches the bytes written. With
    // every field set, PlayerReference 1 and ChangeReference 1 cost 1 + 1 each, and the four
    // doubles cost 1 + 8 each, for 2 + 36 + 2 = 40 bytes.
    int size = 0;
    if (PlayerReference != 0) {
      size += 1 + pb::CodedOutputStream.ComputeInt32Size(PlayerReference);
    }
    if (StartTimeSeconds != 0D) {
      size += 1 + 8;
    }
    if (DurationSeconds != 0D) {
      size += 1 + 8;
    }
    if (ToVolume != 0D) {
      size += 1 + 8;
    }
    if (NotifyVolume != 0D) {
      size += 1 + 8;
    }
    if (ChangeReference != 0) {
      // A negative ChangeReference is sign-extended to a 10-byte varint, so -1 costs 1 + 10 = 11
      // bytes.
      size += 1 + pb::CodedOutputStream.ComputeInt32Size(ChangeReference);
    }
    if (_unknownFields != null) {
      size += _unknownFields.CalculateSize();
    }
    return size;
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public void MergeFrom(FadeToRequest other) {
    // Merging null changes nothing.
    if (other == null) {
      return;
    }
    if (other.PlayerReference != 0) {
      PlayerReference = other.PlayerReference;
    }
    if (other.StartTimeSeconds != 0D) {
      StartTimeSeconds = other.StartTimeSeconds;
    }
    if (other.DurationSeconds != 0D) {
      DurationSeconds = other.DurationSeconds;
    }
    // A source ToVolume of 0 cannot be told from unset, so a merge never lowers the target to 0; a
    // target of 0.8 merged with a source of 0 stays 0.8.
    if (other.ToVolume != 0D) {
      ToVolume = other.ToVolume;
    }
    if (other.NotifyVolume != 0D) {
      NotifyVolume = other.NotifyVolume;
    }
    if (other.ChangeReference != 0) {
      ChangeReference = other.ChangeReference;
    }
    // Unknown fields from both messages are combined, not replaced.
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
    // ReadTag returns 0 at the end of the input. Repeated tags reassign the field, so the last
    // value read wins.
    while ((tag = input.ReadTag()) != 0) {
      switch(tag) {
          default:
            // Unlisted tags go to _unknownFields. Tag 40, for example, is (5 << 3) | 0, field 5 as
            // a varint; it does not match NotifyVolume's fixed 64-bit tag 41, so it is kept as
            // unknown.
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
            ToVolume = input.ReadDouble();
            break;
          }
          // Field 5, wire type 1: the NotifyVolume double.
          case 41: {
            NotifyVolume = input.ReadDouble();
            break;
          }
          // Field 6, wire type 0: the ChangeReference varint.
          case 48: {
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
