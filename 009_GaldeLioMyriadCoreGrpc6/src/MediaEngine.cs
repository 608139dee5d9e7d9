/*
 * Defines three protocol buffer message types, ItemCuedRequest, ItemChangedRequest and
 * ActionRequest, each holding an integer player reference as field 1 and a string of JSON text as
 * field 2. Every class reads bytes through MergeFrom(CodedInputStream), which hands control to
 * InternalMergeFrom, and writes through WriteTo, which hands control to InternalWriteTo.
 * CalculateSize must predict exactly what InternalWriteTo emits. Each class shares one static
 * parser across all callers, while each instance keeps its own set of unrecognized fields so they
 * survive a parse-and-write round trip. Fields left at zero or the empty string are never written.
 */
#pragma warning disable 1591, 0612, 3021, 8981
#region Designer generated code

using pb = global::Google.Protobuf;
using pbc = global::Google.Protobuf.Collections;
using pbr = global::Google.Protobuf.Reflection;
using scg = global::System.Collections.Generic;
namespace GaldeLio.MyriadCoreGrpc6 {
  #region Messages

  /// <summary>
  /// Request model for the ItemCued dispatch
  /// </summary>
  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public sealed partial class ItemCuedRequest : pb::IMessage<ItemCuedRequest>
      , pb::IBufferMessage
  {
    /// <summary>
    /// One parser serves every caller of Parser; its factory builds a fresh ItemCuedRequest for
    /// each parse, so parsed messages never share state.
    /// </summary>
    private static readonly pb::MessageParser<ItemCuedRequest> _parser = new pb::MessageParser<ItemCuedRequest>(() => new ItemCuedRequest());
    /// <summary>
    /// Holds fields whose tags InternalMergeFrom has no case for, so writing the message back keeps
    /// them; it stays null until such a field arrives, which is why the hash, write and size code
    /// test it for null first.
    /// </summary>
    private pb::UnknownFieldSet _unknownFields;
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public static pb::MessageParser<ItemCuedRequest> Parser { get { return _parser; } }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public static pbr::MessageDescriptor Descriptor {
      // Index 7 in the file descriptor's message list ties this class to its schema for reflection
      // and JSON formatting, so it must stay in step with that list.
      get { return global::GaldeLio.MyriadCoreGrpc6.MediaEngineReflection.Descriptor.MessageTypes[7]; }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    pbr::MessageDescriptor pb::IMessage.Descriptor {
      get { return Descriptor; }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public ItemCuedRequest() {
      // OnConstruction is a partial method, so another part of this partial class can add setup
      // here; with no implementation the call does nothing.
      OnConstruction();
    }

    partial void OnConstruction();

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public ItemCuedRequest(ItemCuedRequest other) : this() {
      // An int is a value type and strings are immutable, so copying these two fields directly
      // already gives an independent copy.
      playerReference_ = other.playerReference_;
      infoJson_ = other.infoJson_;
      // Cloned rather than shared, so the copy does not hold the same unknown-field set object as
      // the source.
      _unknownFields = pb::UnknownFieldSet.Clone(other._unknownFields);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public ItemCuedRequest Clone() {
      // Goes through the copy constructor above, so setting fields on the clone never changes this
      // instance.
      return new ItemCuedRequest(this);
    }

    /// <summary>Field number for the "PlayerReference" field.</summary>
    public const int PlayerReferenceFieldNumber = 1;
    /// <summary>
    /// Zero is both the default and the value treated as unset: InternalWriteTo, CalculateSize and
    /// MergeFrom all skip it.
    /// </summary>
    private int playerReference_;
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public int PlayerReference {
      get { return playerReference_; }
      set {
        playerReference_ = value;
      }
    }

    /// <summary>Field number for the "InfoJson" field.</summary>
    public const int InfoJsonFieldNumber = 2;
    /// <summary>
    /// Starts as the empty string rather than null, and the setter refuses null, so the Length
    /// checks elsewhere need no null test.
    /// </summary>
    private string infoJson_ = "";
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public string InfoJson {
      get { return infoJson_; }
      set {
        // CheckNotNull throws on null, which keeps the field non-null; to clear the field, assign
        // an empty string instead.
        infoJson_ = pb::ProtoPreconditions.CheckNotNull(value, "value");
      }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public override bool Equals(object other) {
      // The as-cast yields null for any other type, which the typed Equals below reports as
      // unequal.
      return Equals(other as ItemCuedRequest);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public bool Equals(ItemCuedRequest other) {
      if (ReferenceEquals(other, null)) {
        return false;
      }
      // Same-instance shortcut that skips the field comparisons.
      if (ReferenceEquals(other, this)) {
        return true;
      }
      if (PlayerReference != other.PlayerReference) return false;
      // String == compares text, not references, so separately parsed copies of the same JSON
      // match; the JSON is not normalized, so different whitespace or key order makes them
      // unequal.
      if (InfoJson != other.InfoJson) return false;
      // Static object.Equals treats two null sets as equal, so messages that never saw unknown
      // fields still match.
      return Equals(_unknownFields, other._unknownFields);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public override int GetHashCode() {
      // Starts at 1 and XORs in the hash of each non-default field; with PlayerReference 0 and
      // empty InfoJson the result stays 1, and equal messages always produce equal hashes.
      int hash = 1;
      if (PlayerReference != 0) hash ^= PlayerReference.GetHashCode();
      if (InfoJson.Length != 0) hash ^= InfoJson.GetHashCode();
      if (_unknownFields != null) {
        hash ^= _unknownFields.GetHashCode();
      }
      return hash;
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public override string ToString() {
      // Renders the message as JSON text for logs and debugging.
      return pb::JsonFormatter.ToDiagnosticString(this);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public void WriteTo(pb::CodedOutputStream output) {
      // WriteRawMessage hands off to InternalWriteTo below, so all wire-output logic lives there.
      output.WriteRawMessage(this);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    void pb::IBufferMessage.InternalWriteTo(ref pb::WriteContext output) {
      if (PlayerReference != 0) {
        // Tag 8 is field number 1 shifted left three bits with wire type 0 (varint): 1 << 3 | 0 =
        // 8.
        output.WriteRawTag(8);
        output.WriteInt32(PlayerReference);
      }
      if (InfoJson.Length != 0) {
        // Tag 18 is field 2 with wire type 2 (length-delimited): 2 << 3 | 2 = 18; WriteString puts
        // the UTF-8 byte length before the text.
        output.WriteRawTag(18);
        output.WriteString(InfoJson);
      }
      // Unrecognized fields go out last, after the known fields, in the form they were read.
      if (_unknownFields != null) {
        _unknownFields.WriteTo(ref output);
      }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public int CalculateSize() {
      // Must count the same fields under the same conditions as InternalWriteTo; if one changes
      // without the other, the computed size no longer matches the bytes written.
      int size = 0;
      if (PlayerReference != 0) {
        // The 1 is the tag byte, since 8 fits in one varint byte; PlayerReference 5 gives 1 + 1 =
        // 2 bytes, while a negative value is written as a 10-byte varint, giving 11.
        size += 1 + pb::CodedOutputStream.ComputeInt32Size(PlayerReference);
      }
      if (InfoJson.Length != 0) {
        // ComputeStringSize counts the length prefix plus the UTF-8 bytes; InfoJson "{}" gives 1 +
        // (1 + 2) = 4 bytes.
        size += 1 + pb::CodedOutputStream.ComputeStringSize(InfoJson);
      }
      if (_unknownFields != null) {
        size += _unknownFields.CalculateSize();
      }
      return size;
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public void MergeFrom(ItemCuedRequest other) {
      // A null source is a no-op, not an error.
      if (other == null) {
        return;
      }
      // Only non-default values are copied, so a zero or empty field in other cannot clear a value
      // already set here; the merge overlays rather than replaces.
      if (other.PlayerReference != 0) {
        PlayerReference = other.PlayerReference;
      }
      if (other.InfoJson.Length != 0) {
        InfoJson = other.InfoJson;
      }
      // Unknown fields from both messages are combined rather than replaced.
      _unknownFields = pb::UnknownFieldSet.MergeFrom(_unknownFields, other._unknownFields);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public void MergeFrom(pb::CodedInputStream input) {
      // ReadRawMessage drives InternalMergeFrom below, so fields absent from the input keep their
      // current values.
      input.ReadRawMessage(this);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    void pb::IBufferMessage.InternalMergeFrom(ref pb::ParseContext input) {
      uint tag;
      // ReadTag returns 0 at the end of the input, which ends the loop; empty input leaves the
      // message unchanged.
      while ((tag = input.ReadTag()) != 0) {
        switch(tag) {
          default:
            // Any unlisted tag is kept in the unknown-field set instead of being dropped,
            // including field 1 or 2 sent with another wire type, such as tag 10.
            _unknownFields = pb::UnknownFieldSet.MergeFieldFrom(_unknownFields, ref input);
            break;
          case 8: {
            // If tag 8 appears more than once, each read overwrites the previous one, so the last
            // value wins.
            PlayerReference = input.ReadInt32();
            break;
          }
          case 18: {
            // The last occurrence wins here too, replacing any value set earlier or by a previous
            // merge.
            InfoJson = input.ReadString();
            break;
          }
        }
      }
    }

  }

  /// <summary>
  /// Request model for the ItemChanged dispatch
  /// </summary>
  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public sealed partial class ItemChangedRequest : pb::IMessage<ItemChangedRequest>
      , pb::IBufferMessage
  {
    /// <summary>
    /// Each parse through this shared parser starts from a new, empty ItemChangedRequest.
    /// </summary>
    private static readonly pb::MessageParser<ItemChangedRequest> _parser = new pb::MessageParser<ItemChangedRequest>(() => new ItemChangedRequest());
    /// <summary>
    /// Per-instance store for fields this class has no case for; null until InternalMergeFrom meets
    /// one.
    /// </summary>
    private pb::UnknownFieldSet _unknownFields;
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public static pb::MessageParser<ItemChangedRequest> Parser { get { return _parser; } }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public static pbr::MessageDescriptor Descriptor {
      // Position 8 in the same descriptor list the other two classes use; each class has its own
      // index, and a wrong one would make reflection describe a different message.
      get { return global::GaldeLio.MyriadCoreGrpc6.MediaEngineReflection.Descriptor.MessageTypes[8]; }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    pbr::MessageDescriptor pb::IMessage.Descriptor {
      get { return Descriptor; }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public ItemChangedRequest() {
      OnConstruction();
    }

    partial void OnConstruction();

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public ItemChangedRequest(ItemChangedRequest other) : this() {
      // Direct field copies give an independent copy, because int is a value type and string is
      // immutable.
      playerReference_ = other.playerReference_;
      mediaItemJson_ = other.mediaItemJson_;
      // Gives the new message its own unknown-field set instead of the source's object.
      _unknownFields = pb::UnknownFieldSet.Clone(other._unknownFields);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public ItemChangedRequest Clone() {
      return new ItemChangedRequest(this);
    }

    /// <summary>Field number for the "PlayerReference" field.</summary>
    public const int PlayerReferenceFieldNumber = 1;
    /// <summary>
    /// Uses the same field number and tag 8 as the other two classes, and field 2 shares tag 18 as
    /// well, so bytes written by any of the three parse into the others without error.
    /// </summary>
    private int playerReference_;
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public int PlayerReference {
      get { return playerReference_; }
      set {
        playerReference_ = value;
      }
    }

    /// <summary>Field number for the "MediaItemJson" field.</summary>
    public const int MediaItemJsonFieldNumber = 2;
    /// <summary>
    /// Empty by default; with the null-rejecting setter below, MediaItemJson is never null.
    /// </summary>
    private string mediaItemJson_ = "";
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public string MediaItemJson {
      get { return mediaItemJson_; }
      set {
        // Throws on null instead of storing it; an empty string is the value that means unset.
        mediaItemJson_ = pb::ProtoPreconditions.CheckNotNull(value, "value");
      }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public override bool Equals(object other) {
      return Equals(other as ItemChangedRequest);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public bool Equals(ItemChangedRequest other) {
      if (ReferenceEquals(other, null)) {
        return false;
      }
      if (ReferenceEquals(other, this)) {
        return true;
      }
      if (PlayerReference != other.PlayerReference) return false;
      // Compares the JSON as plain text, character by character; nothing here parses or reorders
      // it.
      if (MediaItemJson != other.MediaItemJson) return false;
      // Unknown fields take part in equality, so two messages with identical known fields can
      // still differ.
      return Equals(_unknownFields, other._unknownFields);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public override int GetHashCode() {
      // An int hashes to its own value, so PlayerReference 3 with empty MediaItemJson gives 1 ^ 3
      // = 2.
      int hash = 1;
      if (PlayerReference != 0) hash ^= PlayerReference.GetHashCode();
      if (MediaItemJson.Length != 0) hash ^= MediaItemJson.GetHashCode();
      if (_unknownFields != null) {
        hash ^= _unknownFields.GetHashCode();
      }
      return hash;
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public override string ToString() {
      return pb::JsonFormatter.ToDiagnosticString(this);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public void WriteTo(pb::CodedOutputStream output) {
      // Entry point for CodedOutputStream; the field-by-field work happens in InternalWriteTo.
      output.WriteRawMessage(this);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    void pb::IBufferMessage.InternalWriteTo(ref pb::WriteContext output) {
      if (PlayerReference != 0) {
        // Written only for a non-zero reference, so on the wire a zero reference looks the same as
        // an absent one.
        output.WriteRawTag(8);
        output.WriteInt32(PlayerReference);
      }
      if (MediaItemJson.Length != 0) {
        // Empty JSON is omitted entirely, so a reader sees the same empty default.
        output.WriteRawTag(18);
        output.WriteString(MediaItemJson);
      }
      if (_unknownFields != null) {
        _unknownFields.WriteTo(ref output);
      }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public int CalculateSize() {
      // Sums exactly the pieces InternalWriteTo writes, with the same default checks.
      int size = 0;
      if (PlayerReference != 0) {
        size += 1 + pb::CodedOutputStream.ComputeInt32Size(PlayerReference);
      }
      if (MediaItemJson.Length != 0) {
        // A 200-byte ASCII MediaItemJson needs a 2-byte length prefix because 200 is at least 128,
        // giving 1 + 2 + 200 = 203.
        size += 1 + pb::CodedOutputStream.ComputeStringSize(MediaItemJson);
      }
      if (_unknownFields != null) {
        size += _unknownFields.CalculateSize();
      }
      return size;
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public void MergeFrom(ItemChangedRequest other) {
      if (other == null) {
        return;
      }
      // A zero PlayerReference in other leaves the current value in place.
      if (other.PlayerReference != 0) {
        PlayerReference = other.PlayerReference;
      }
      if (other.MediaItemJson.Length != 0) {
        MediaItemJson = other.MediaItemJson;
      }
      // Merges the other message's unrecognized fields into this one's set.
      _unknownFields = pb::UnknownFieldSet.MergeFrom(_unknownFields, other._unknownFields);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public void MergeFrom(pb::CodedInputStream input) {
      // Parses on top of the current contents rather than resetting them first.
      input.ReadRawMessage(this);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    void pb::IBufferMessage.InternalMergeFrom(ref pb::ParseContext input) {
      uint tag;
      // Reads tag after tag until ReadTag gives 0 at the end of the input.
      while ((tag = input.ReadTag()) != 0) {
        switch(tag) {
          default:
            // Saved rather than skipped, so fields without a case here survive being parsed and
            // written again.
            _unknownFields = pb::UnknownFieldSet.MergeFieldFrom(_unknownFields, ref input);
            break;
          case 8: {
            // A repeated tag 8 overwrites the earlier value, so the last one read wins.
            PlayerReference = input.ReadInt32();
            break;
          }
          case 18: {
            // Likewise, a later tag 18 replaces any JSON read before it.
            MediaItemJson = input.ReadString();
            break;
          }
        }
      }
    }

  }

  /// <summary>
  /// Request to send generic action through
  /// </summary>
  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public sealed partial class ActionRequest : pb::IMessage<ActionRequest>
      , pb::IBufferMessage
  {
    /// <summary>
    /// Shared parser whose factory creates a new ActionRequest for every parse.
    /// </summary>
    private static readonly pb::MessageParser<ActionRequest> _parser = new pb::MessageParser<ActionRequest>(() => new ActionRequest());
    /// <summary>
    /// Null until an unrecognized field is read or merged in; the methods below test it or pass it
    /// to UnknownFieldSet helpers that accept it.
    /// </summary>
    private pb::UnknownFieldSet _unknownFields;
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public static pb::MessageParser<ActionRequest> Parser { get { return _parser; } }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public static pbr::MessageDescriptor Descriptor {
      // Position 9 in the file descriptor's message list; it has to match this class's place in
      // that list.
      get { return global::GaldeLio.MyriadCoreGrpc6.MediaEngineReflection.Descriptor.MessageTypes[9]; }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    pbr::MessageDescriptor pb::IMessage.Descriptor {
      get { return Descriptor; }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public ActionRequest() {
      OnConstruction();
    }

    partial void OnConstruction();

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public ActionRequest(ActionRequest other) : this() {
      // Copies the reference and JSON text as-is; string immutability keeps the copy independent.
      playerReference_ = other.playerReference_;
      playerEventArgsJson_ = other.playerEventArgsJson_;
      // The unknown fields are the only member cloned.
      _unknownFields = pb::UnknownFieldSet.Clone(other._unknownFields);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public ActionRequest Clone() {
      // Returns a new instance built by the copy constructor.
      return new ActionRequest(this);
    }

    /// <summary>Field number for the "PlayerReference" field.</summary>
    public const int PlayerReferenceFieldNumber = 1;
    /// <summary>
    /// Zero marks this field as unset for writing, sizing and merging.
    /// </summary>
    private int playerReference_;
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public int PlayerReference {
      get { return playerReference_; }
      set {
        playerReference_ = value;
      }
    }

    /// <summary>Field number for the "PlayerEventArgsJson" field.</summary>
    public const int PlayerEventArgsJsonFieldNumber = 2;
    /// <summary>
    /// Never null: it starts empty and the setter below rejects null.
    /// </summary>
    private string playerEventArgsJson_ = "";
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public string PlayerEventArgsJson {
      get { return playerEventArgsJson_; }
      set {
        // Null throws here, so code reading PlayerEventArgsJson.Length elsewhere never meets a
        // null.
        playerEventArgsJson_ = pb::ProtoPreconditions.CheckNotNull(value, "value");
      }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public override bool Equals(object other) {
      // Any other type, or null, ends up in the typed overload below and compares unequal.
      return Equals(other as ActionRequest);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public bool Equals(ActionRequest other) {
      if (ReferenceEquals(other, null)) {
        return false;
      }
      if (ReferenceEquals(other, this)) {
        return true;
      }
      if (PlayerReference != other.PlayerReference) return false;
      // Plain text comparison of the JSON, with no parsing.
      if (PlayerEventArgsJson != other.PlayerEventArgsJson) return false;
      // Equal only when the unknown-field sets also match, with both null counting as a match.
      return Equals(_unknownFields, other._unknownFields);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public override int GetHashCode() {
      int hash = 1;
      if (PlayerReference != 0) hash ^= PlayerReference.GetHashCode();
      // Skipping the empty string keeps the hash of a fresh message at 1, matching any other empty
      // ActionRequest.
      if (PlayerEventArgsJson.Length != 0) hash ^= PlayerEventArgsJson.GetHashCode();
      if (_unknownFields != null) {
        hash ^= _unknownFields.GetHashCode();
      }
      return hash;
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public override string ToString() {
      return pb::JsonFormatter.ToDiagnosticString(this);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public void WriteTo(pb::CodedOutputStream output) {
      // Hands the message to CodedOutputStream, which calls InternalWriteTo below.
      output.WriteRawMessage(this);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    void pb::IBufferMessage.InternalWriteTo(ref pb::WriteContext output) {
      if (PlayerReference != 0) {
        output.WriteRawTag(8);
        // Fields are written in field-number order, 1 before 2.
        output.WriteInt32(PlayerReference);
      }
      if (PlayerEventArgsJson.Length != 0) {
        output.WriteRawTag(18);
        // Written as a length prefix followed by the UTF-8 bytes of the JSON.
        output.WriteString(PlayerEventArgsJson);
      }
      if (_unknownFields != null) {
        // Unknown fields follow the known ones, as in the other two classes.
        _unknownFields.WriteTo(ref output);
      }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public int CalculateSize() {
      // Must agree with InternalWriteTo; an all-default message with no unknown fields has size 0
      // and writes nothing.
      int size = 0;
      if (PlayerReference != 0) {
        // PlayerReference -1 costs 1 tag byte plus a 10-byte varint, 11 bytes in all.
        size += 1 + pb::CodedOutputStream.ComputeInt32Size(PlayerReference);
      }
      if (PlayerEventArgsJson.Length != 0) {
        // An empty string is skipped above, so the smallest counted JSON, one ASCII character,
        // costs 1 + 1 + 1 = 3 bytes.
        size += 1 + pb::CodedOutputStream.ComputeStringSize(PlayerEventArgsJson);
      }
      if (_unknownFields != null) {
        size += _unknownFields.CalculateSize();
      }
      return size;
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public void MergeFrom(ActionRequest other) {
      // A null source leaves this message untouched.
      if (other == null) {
        return;
      }
      // Copies the reference only when it is non-zero.
      if (other.PlayerReference != 0) {
        PlayerReference = other.PlayerReference;
      }
      // Copies the JSON only when other's is non-empty, so an empty value never clears a set one.
      if (other.PlayerEventArgsJson.Length != 0) {
        PlayerEventArgsJson = other.PlayerEventArgsJson;
      }
      // Combines both messages' unrecognized fields into this one's set.
      _unknownFields = pb::UnknownFieldSet.MergeFrom(_unknownFields, other._unknownFields);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public void MergeFrom(pb::CodedInputStream input) {
      // Reads the stream through InternalMergeFrom, leaving fields absent from the input
      // unchanged.
      input.ReadRawMessage(this);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    void pb::IBufferMessage.InternalMergeFrom(ref pb::ParseContext input) {
      uint tag;
      // A tag of 0 means the input is exhausted and stops the loop.
      while ((tag = input.ReadTag()) != 0) {
        switch(tag) {
          default:
            // Keeps unmatched tags, including tag 10 for field 1 sent as length-delimited, in the
            // unknown-field set.
            _unknownFields = pb::UnknownFieldSet.MergeFieldFrom(_unknownFields, ref input);
            break;
          case 8: {
            // Varint field 1; a later occurrence replaces this value.
            PlayerReference = input.ReadInt32();
            break;
          }
          case 18: {
            // Length-delimited field 2; the last occurrence in the input is the one kept.
            PlayerEventArgsJson = input.ReadString();
            break;
          }
        }
      }
    }

  }

  #endregion

}

#endregion Designer generated code
