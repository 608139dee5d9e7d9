/*
 * A request message holding an integer player reference and an ActionSourceEnum value, encoded as
 * varint protobuf fields 1 and 2. Serialization runs from WriteTo through WriteRawMessage into
 * InternalWriteTo. Parsing runs from MergeFrom(CodedInputStream) through ReadRawMessage into
 * InternalMergeFrom, and CalculateSize must match the bytes the writer emits. Both fields follow
 * proto3 defaults: zero is never written and is skipped in hashing and merging, so it cannot be
 * told apart from an unset field. Unrecognized tags are kept in _unknownFields and written back.
 */
#pragma warning disable 1591, 0612, 3021, 8981
#region Designer generated code

using pb = global::Google.Protobuf;
using pbc = global::Google.Protobuf.Collections;
using pbr = global::Google.Protobuf.Reflection;
using scg = global::System.Collections.Generic;
namespace GaldeLio.MyriadCoreGrpc6 {

#region Messages
public sealed class PlayerBasicRequest : pb::IMessage<PlayerBasicRequest>
    , pb::IBufferMessage
{
    private static readonly pb::MessageParser<PlayerBasicRequest> _parser = new pb::MessageParser<PlayerBasicRequest>(() => new PlayerBasicRequest());
    private pb::UnknownFieldSet _unknownFields;

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public PlayerBasicRequest() {
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public PlayerBasicRequest(PlayerBasicRequest other) : this() {
      // Both fields are value types, so plain assignment copies them; only the unknown field set
      // needs a separate clone.
      playerReference_ = other.playerReference_;
      actionSource_ = other.actionSource_;
      _unknownFields = pb::UnknownFieldSet.Clone(other._unknownFields);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public PlayerBasicRequest Clone() {
      return new PlayerBasicRequest(this);
    }

    /// <summary>Field number for the "player_reference" field.</summary>
    public const int PlayerReferenceFieldNumber = 1;
    /// <summary>
    /// Zero is the default and also means "not set", so a value of 0 produces no bytes for this
    /// field on the wire.
    /// </summary>
    private int playerReference_;
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public int PlayerReference {
      get { return playerReference_; }
      set {
        playerReference_ = value;
      }
    }

    /// <summary>Field number for the "action_source" field.</summary>
    public const int ActionSourceFieldNumber = 2;
    /// <summary>
    /// Starts at the enum's zero value. Any int can end up here, including numbers with no named
    /// member, because C# enum casts do not validate.
    /// </summary>
    private global::GaldeLio.MyriadCoreGrpc6.ActionSourceEnum actionSource_ = 0;
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public global::GaldeLio.MyriadCoreGrpc6.ActionSourceEnum ActionSource {
      get { return actionSource_; }
      set {
        actionSource_ = value;
      }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public override bool Equals(object other) {
      return Equals(other as PlayerBasicRequest);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public bool Equals(PlayerBasicRequest other) {
      if (ReferenceEquals(other, null)) {
        return false;
      }
      if (ReferenceEquals(other, this)) {
        return true;
      }
      if (PlayerReference != other.PlayerReference) return false;
      if (ActionSource != other.ActionSource) return false;
      // Messages with the same fields but different unknown fields are unequal; two null sets
      // count as equal.
      return Equals(_unknownFields, other._unknownFields);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public override int GetHashCode() {
      int hash = 1;
      // Zero values are left out, so a default request with no unknown fields hashes to 1,
      // matching how Equals treats defaults.
      if (PlayerReference != 0) hash ^= PlayerReference.GetHashCode();
      if (ActionSource != 0) hash ^= ActionSource.GetHashCode();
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
      if (PlayerReference != 0) {
        // Tag 8 is field 1 (1 << 3 = 8) with wire type 0, the varint type.
        output.WriteRawTag(8);
        // WriteInt32 sign-extends negative values, so a negative reference takes ten bytes on the
        // wire, while 5 takes one.
        output.WriteInt32(PlayerReference);
      }
      if (ActionSource != 0) {
        // Tag 16 is field 2 (2 << 3 = 16) with wire type 0; the enum goes out as its integer
        // value.
        output.WriteRawTag(16);
        output.WriteEnum((int) ActionSource);
      }
      if (_unknownFields != null) {
        _unknownFields.WriteTo(ref output);
      }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public int CalculateSize() {
      int size = 0;
      if (PlayerReference != 0) {
        // One tag byte plus the varint: 5 gives 1 + 1 = 2, 300 gives 1 + 2 = 3, and any negative
        // value gives 1 + 10 = 11.
        size += 1 + pb::CodedOutputStream.ComputeInt32Size(PlayerReference);
      }
      if (ActionSource != 0) {
        // The same rule applies to the enum's integer value, so this must stay in step with
        // WriteEnum above.
        size += 1 + pb::CodedOutputStream.ComputeEnumSize((int) ActionSource);
      }
      if (_unknownFields != null) {
        size += _unknownFields.CalculateSize();
      }
      return size;
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public void MergeFrom(PlayerBasicRequest other) {
      if (other == null) {
        return;
      }
      if (other.PlayerReference != 0) {
        // Only non-zero values overwrite, so merging cannot reset a set reference back to 0.
        PlayerReference = other.PlayerReference;
      }
      if (other.ActionSource != 0) {
        ActionSource = other.ActionSource;
      }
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
      // Reads tags until 0 marks the end of the message; a field repeated on the wire is
      // overwritten each time, so its last occurrence wins.
      while ((tag = input.ReadTag()) != 0) {
        switch(tag) {
          default:
            // Unknown tags, and fields 1 and 2 sent with another wire type, are kept raw for
            // re-serialization.
            _unknownFields = pb::UnknownFieldSet.MergeFieldFrom(_unknownFields, ref input);
            break;
          case 8: {
            PlayerReference = input.ReadInt32();
            break;
          }
          case 16: {
            // ReadEnum gives the raw int and the cast keeps it unchanged, so a number with no
            // named member survives a round trip.
            ActionSource = (global::GaldeLio.MyriadCoreGrpc6.ActionSourceEnum) input.ReadEnum();
            break;
          }
        }
      }
    }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public static pb::MessageParser<PlayerBasicRequest> Parser { get { return _parser; } }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public static pbr::MessageDescriptor Descriptor {
    // Finds this type's descriptor by its position in the file's message list, for use by
    // reflection and ToString.
    get { return global::GaldeLio.MyriadCoreGrpc6.MediaEngineReflection.Descriptor.MessageTypes[22]; }
  }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  pbr::MessageDescriptor pb::IMessage.Descriptor {
    get { return Descriptor; }
  }
}

#endregion

}

#endregion Designer generated code
