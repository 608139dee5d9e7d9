/*
 * Carries a list of strings, player_state_jsons, in protobuf form. It uses the same write path
 * (WriteTo, WriteRawMessage, InternalWriteTo) and read path (MergeFrom, ReadRawMessage,
 * InternalMergeFrom) as the other messages here. The list belongs to the instance and the property
 * has only a getter, so callers edit its items but cannot replace it. Field 1 is repeated, so both
 * decoding and MergeFrom append rather than overwrite. One shared codec ties together the tag used
 * for writing, sizing and reading. Unknown tags are preserved in _unknownFields.
 */
#pragma warning disable 1591, 0612, 3021, 8981
#region Designer generated code

using pb = global::Google.Protobuf;
using pbc = global::Google.Protobuf.Collections;
using pbr = global::Google.Protobuf.Reflection;
using scg = global::System.Collections.Generic;
namespace GaldeLio.MyriadCoreGrpc6 {

#region Messages
public sealed class GetPlayersStateResult : pb::IMessage<GetPlayersStateResult>
    , pb::IBufferMessage
{
    private static readonly pb::MessageParser<GetPlayersStateResult> _parser = new pb::MessageParser<GetPlayersStateResult>(() => new GetPlayersStateResult());
    private pb::UnknownFieldSet _unknownFields;

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public GetPlayersStateResult() {
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public GetPlayersStateResult(GetPlayersStateResult other) : this() {
      // RepeatedField.Clone makes a new list, so later edits to either message's list leave the
      // other alone; the string items themselves are immutable.
      playerStateJsons_ = other.playerStateJsons_.Clone();
      _unknownFields = pb::UnknownFieldSet.Clone(other._unknownFields);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public GetPlayersStateResult Clone() {
      return new GetPlayersStateResult(this);
    }

    /// <summary>Field number for the "player_state_jsons" field.</summary>
    public const int PlayerStateJsonsFieldNumber = 1;
    /// <summary>
    /// Built for tag 10, which is field 1 with the length-delimited wire type. WriteTo,
    /// CalculateSize and AddEntriesFrom all use it, so each item goes out and comes in as its own
    /// tag-plus-length record.
    /// </summary>
    private static readonly pb::FieldCodec<string> _repeated_playerStateJsons_codec
        = pb::FieldCodec.ForString(10);
    /// <summary>
    /// Readonly and created with the instance, so it is never null, and an empty list means the
    /// field is absent.
    /// </summary>
    private readonly pbc::RepeatedField<string> playerStateJsons_ = new pbc::RepeatedField<string>();
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public pbc::RepeatedField<string> PlayerStateJsons {
      get { return playerStateJsons_; }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public override bool Equals(object other) {
      return Equals(other as GetPlayersStateResult);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public bool Equals(GetPlayersStateResult other) {
      if (ReferenceEquals(other, null)) {
        return false;
      }
      if (ReferenceEquals(other, this)) {
        return true;
      }
      // List equality compares the count and then the items in order, so the same strings in
      // another order make the messages unequal.
      if(!playerStateJsons_.Equals(other.playerStateJsons_)) return false;
      return Equals(_unknownFields, other._unknownFields);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public override int GetHashCode() {
      int hash = 1;
      // Hashed even when empty, unlike scalar fields; equal lists give equal hashes, which keeps
      // GetHashCode consistent with Equals.
      hash ^= playerStateJsons_.GetHashCode();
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
      // Writes nothing for an empty list; for ["a","bc"] it emits 10,1,'a' and then 10,2,'b','c',
      // seven bytes in all.
      playerStateJsons_.WriteTo(ref output, _repeated_playerStateJsons_codec);
      if (_unknownFields != null) {
        _unknownFields.WriteTo(ref output);
      }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public int CalculateSize() {
      int size = 0;
      // Must agree with InternalWriteTo; for the same two items this returns (1+1+1) + (1+1+2) =
      // 7.
      size += playerStateJsons_.CalculateSize(_repeated_playerStateJsons_codec);
      if (_unknownFields != null) {
        size += _unknownFields.CalculateSize();
      }
      return size;
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public void MergeFrom(GetPlayersStateResult other) {
      if (other == null) {
        return;
      }
      // Appends the other list's items after the current ones, so merging two replies with two
      // states each gives four, duplicates included.
      playerStateJsons_.Add(other.playerStateJsons_);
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
      // Loops until ReadTag gives 0 at the end of the message; unknown tags fall to the default
      // branch and are kept.
      while ((tag = input.ReadTag()) != 0) {
        switch(tag) {
          default:
            _unknownFields = pb::UnknownFieldSet.MergeFieldFrom(_unknownFields, ref input);
            break;
          case 10: {
            // Reads the item for this tag and any items that follow directly with the same tag,
            // appending them in wire order; items separated by other tags are picked up on later
            // passes of the loop.
            playerStateJsons_.AddEntriesFrom(ref input, _repeated_playerStateJsons_codec);
            break;
          }
        }
      }
    }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public static pb::MessageParser<GetPlayersStateResult> Parser { get { return _parser; } }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public static pbr::MessageDescriptor Descriptor {
    // Finds the descriptor by position in the file's message list; ToString and reflection rely on
    // it.
    get { return global::GaldeLio.MyriadCoreGrpc6.MediaEngineReflection.Descriptor.MessageTypes[21]; }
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
