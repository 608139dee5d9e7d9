/*
 * A protobuf message that carries an int32 player reference and a JSON text field, and supplies
 * the runtime's hooks for parsing, writing, sizing, merging, comparing and cloning it. Parsing
 * goes through the static parser, which makes a blank instance and fills it in InternalMergeFrom.
 * WriteTo goes through InternalWriteTo, and CalculateSize must give exactly the byte count that
 * InternalWriteTo emits. Fields left at zero or empty are left off the wire and skipped by merge
 * and hashing, while unrecognised fields are kept and carried through every path.
 */
#pragma warning disable 1591, 0612, 3021, 8981
#region Designer generated code

using pb = global::Google.Protobuf;
using pbc = global::Google.Protobuf.Collections;
using pbr = global::Google.Protobuf.Reflection;
using scg = global::System.Collections.Generic;
namespace GaldeLio.MyriadCoreGrpc6 {

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
  public sealed class AddPositionNotificationRequest : pb::IMessage<AddPositionNotificationRequest>
      , pb::IBufferMessage
  {
    /// <summary>
    /// The factory yields an empty message, and parsing merges the input into it, so absent fields
    /// keep their defaults.
    /// </summary>
    private static readonly pb::MessageParser<AddPositionNotificationRequest> _parser = new pb::MessageParser<AddPositionNotificationRequest>(() => new AddPositionNotificationRequest());
    /// <summary>
    /// Stays null until an unknown tag is read or merged in, which is why every use first checks
    /// for null.
    /// </summary>
    private pb::UnknownFieldSet _unknownFields;

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
    public static pb::MessageParser<AddPositionNotificationRequest> Parser { get { return _parser; } }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
    public static pbr::MessageDescriptor Descriptor {
      // The descriptor is picked by position in the reflection class's message list, so this index
      // has to match that list's order.
      get { return global::GaldeLio.MyriadCoreGrpc6.MediaEngineReflection.Descriptor.MessageTypes[42]; }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
    pbr::MessageDescriptor pb::IMessage.Descriptor {
      get { return Descriptor; }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
    public AddPositionNotificationRequest() {
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
    public AddPositionNotificationRequest(AddPositionNotificationRequest other) : this() {
      // The string is shared by reference, which is harmless because strings are immutable. The
      // unknown fields are cloned so that later merges into either message leave the other
      // unchanged.
      playerReference_ = other.playerReference_;
      positionNotificationJson_ = other.positionNotificationJson_;
      _unknownFields = pb::UnknownFieldSet.Clone(other._unknownFields);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
    public AddPositionNotificationRequest Clone() {
      return new AddPositionNotificationRequest(this);
    }

    /// <summary>Field number for the "player_reference" field.</summary>
    public const int PlayerReferenceFieldNumber = 1;
    private int playerReference_;
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
    public int PlayerReference {
      get { return playerReference_; }
      set {
        playerReference_ = value;
      }
    }

    /// <summary>Field number for the "position_notification_json" field.</summary>
    public const int PositionNotificationJsonFieldNumber = 2;
    /// <summary>
    /// It starts as empty rather than null, and the setter refuses null, so the Length checks below
    /// cannot throw.
    /// </summary>
    private string positionNotificationJson_ = "";
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
    public string PositionNotificationJson {
      get { return positionNotificationJson_; }
      set {
        positionNotificationJson_ = pb::ProtoPreconditions.CheckNotNull(value, "value");
      }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
    public override bool Equals(object other) {
      return Equals(other as AddPositionNotificationRequest);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
    public bool Equals(AddPositionNotificationRequest other) {
      if (ReferenceEquals(other, null)) {
        return false;
      }
      if (ReferenceEquals(other, this)) {
        return true;
      }
      // The string comparison below is ordinal and case-sensitive.
      if (PlayerReference != other.PlayerReference) return false;
      if (PositionNotificationJson != other.PositionNotificationJson) return false;
      // The static Equals treats two null sets as equal and a null set against a non-null set as
      // unequal.
      return Equals(_unknownFields, other._unknownFields);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
    public override int GetHashCode() {
      // Default-valued fields add nothing, so equal messages hash alike. A message with every
      // field at default hashes to 1.
      int hash = 1;
      if (PlayerReference != 0) hash ^= PlayerReference.GetHashCode();
      if (PositionNotificationJson.Length != 0) hash ^= PositionNotificationJson.GetHashCode();
      if (_unknownFields != null) {
        hash ^= _unknownFields.GetHashCode();
      }
      return hash;
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
    public override string ToString() {
      return pb::JsonFormatter.ToDiagnosticString(this);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
    public void WriteTo(pb::CodedOutputStream output) {
      output.WriteRawMessage(this);
    }
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
    void pb::IBufferMessage.InternalWriteTo(ref pb::WriteContext output) {
      if (PlayerReference != 0) {
        // Tag 8 is field 1 shifted left three bits with wire type 0 (varint): (1 << 3) | 0.
        output.WriteRawTag(8);
        output.WriteInt32(PlayerReference);
      }
      if (PositionNotificationJson.Length != 0) {
        // Tag 18 is (2 << 3) | 2, the length-delimited type, so a length prefix comes before the
        // UTF-8 bytes.
        output.WriteRawTag(18);
        output.WriteString(PositionNotificationJson);
      }
      if (_unknownFields != null) {
        // Unknown fields are written after the known ones.
        _unknownFields.WriteTo(ref output);
      }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
    public int CalculateSize() {
      int size = 0;
      if (PlayerReference != 0) {
        // Worked example: PlayerReference 5 gives 1 tag byte plus 1 varint byte, 2 in all. A JSON
        // text "ab" adds 1 tag byte, 1 length byte and 2 data bytes, 4 in all, so the total is 6.
        // A negative int32 takes ten varint bytes.
        size += 1 + pb::CodedOutputStream.ComputeInt32Size(PlayerReference);
      }
      if (PositionNotificationJson.Length != 0) {
        size += 1 + pb::CodedOutputStream.ComputeStringSize(PositionNotificationJson);
      }
      if (_unknownFields != null) {
        size += _unknownFields.CalculateSize();
      }
      return size;
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
    public void MergeFrom(AddPositionNotificationRequest other) {
      if (other == null) {
        return;
      }
      // Only non-default values are copied, so merging in a zero or an empty string can never
      // clear a value already set here.
      if (other.PlayerReference != 0) {
        PlayerReference = other.PlayerReference;
      }
      if (other.PositionNotificationJson.Length != 0) {
        PositionNotificationJson = other.PositionNotificationJson;
      }
      _unknownFields = pb::UnknownFieldSet.MergeFrom(_unknownFields, other._unknownFields);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
    public void MergeFrom(pb::CodedInputStream input) {
      input.ReadRawMessage(this);
    }
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", "5.28.2")]
    void pb::IBufferMessage.InternalMergeFrom(ref pb::ParseContext input) {
      uint tag;
      // ReadTag returns 0 at the end of the input, which ends the loop. If a field appears more
      // than once, the last value read wins.
      while ((tag = input.ReadTag()) != 0) {
      switch(tag) {
          default:
            // Unrecognised tags are stored as raw data, so writing the message again keeps them.
            _unknownFields = pb::UnknownFieldSet.MergeFieldFrom(_unknownFields, ref input);
            break;
          case 8: {
            PlayerReference = input.ReadInt32();
            break;
          }
          case 18: {
            // ReadString decodes the length-delimited UTF-8 payload that tag 18 introduces.
            PositionNotificationJson = input.ReadString();
            break;
          }
        }
      }
    }
  }
}

#endregion Designer generated code
