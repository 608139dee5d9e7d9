/*
 * Holds one string field, settings_json, and moves it to and from the protobuf wire format.
 * Writing runs from WriteTo through the library's WriteRawMessage into InternalWriteTo. Reading
 * runs from MergeFrom(CodedInputStream) through ReadRawMessage into InternalMergeFrom, so both
 * public entry points share one encoder and one decoder. CalculateSize must report exactly the
 * bytes InternalWriteTo emits, because the library uses it to size length prefixes and buffers.
 * Tags this type does not define are kept in _unknownFields and written back out, so a message
 * passed through keeps them.
 */
#pragma warning disable 1591, 0612, 3021, 8981
#region Designer generated code

using pb = global::Google.Protobuf;
using pbc = global::Google.Protobuf.Collections;
using pbr = global::Google.Protobuf.Reflection;
using scg = global::System.Collections.Generic;
namespace GaldeLio.MyriadCoreGrpc6 {

#region Messages
public sealed class GetMediaEngineSettingsResult : pb::IMessage<GetMediaEngineSettingsResult>
    , pb::IBufferMessage
{
    /// <summary>
    /// One parser serves the whole type, and its factory builds a fresh empty instance for every
    /// parse, which InternalMergeFrom then fills.
    /// </summary>
    private static readonly pb::MessageParser<GetMediaEngineSettingsResult> _parser = new pb::MessageParser<GetMediaEngineSettingsResult>(() => new GetMediaEngineSettingsResult());
    /// <summary>
    /// Stays null until an unrecognized tag is read or merged in; the size, write and hash paths
    /// test for null, and Equals treats two nulls as equal.
    /// </summary>
    private pb::UnknownFieldSet _unknownFields;

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public GetMediaEngineSettingsResult() {
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public GetMediaEngineSettingsResult(GetMediaEngineSettingsResult other) : this() {
      // Strings are immutable, so sharing the reference acts as a copy; only the unknown field set
      // needs cloning.
      settingsJson_ = other.settingsJson_;
      _unknownFields = pb::UnknownFieldSet.Clone(other._unknownFields);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public GetMediaEngineSettingsResult Clone() {
      return new GetMediaEngineSettingsResult(this);
    }

    /// <summary>Field number for the "settings_json" field.</summary>
    public const int SettingsJsonFieldNumber = 1;
    /// <summary>
    /// Starts empty rather than null, so the Length checks below never need a null test, and the
    /// setter keeps it non-null.
    /// </summary>
    private string settingsJson_ = "";
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public string SettingsJson {
      get { return settingsJson_; }
      set {
        // Assigning null throws instead of storing it; to clear the field, assign an empty string.
        settingsJson_ = pb::ProtoPreconditions.CheckNotNull(value, "value");
      }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public override bool Equals(object other) {
      return Equals(other as GetMediaEngineSettingsResult);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public bool Equals(GetMediaEngineSettingsResult other) {
      if (ReferenceEquals(other, null)) {
        return false;
      }
      if (ReferenceEquals(other, this)) {
        return true;
      }
      // String inequality here is ordinal and case-sensitive, so JSON texts that differ only in
      // spacing or key order compare unequal.
      if (SettingsJson != other.SettingsJson) return false;
      return Equals(_unknownFields, other._unknownFields);
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public override int GetHashCode() {
      int hash = 1;
      // An empty string is skipped, so a default message with no unknown fields hashes to 1, in
      // line with Equals treating such messages as equal.
      if (SettingsJson.Length != 0) hash ^= SettingsJson.GetHashCode();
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
      if (SettingsJson.Length != 0) {
        // Tag 10 is field number 1 shifted left three bits (8) plus wire type 2 for
        // length-delimited data; an empty string is not written at all.
        output.WriteRawTag(10);
        output.WriteString(SettingsJson);
      }
      if (_unknownFields != null) {
        _unknownFields.WriteTo(ref output);
      }
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public int CalculateSize() {
      int size = 0;
      if (SettingsJson.Length != 0) {
        // One byte for tag 10 plus the varint length prefix and the UTF-8 bytes; for "{}" that is
        // 1 + 1 + 2 = 4.
        size += 1 + pb::CodedOutputStream.ComputeStringSize(SettingsJson);
      }
      if (_unknownFields != null) {
        size += _unknownFields.CalculateSize();
      }
      return size;
    }

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
    public void MergeFrom(GetMediaEngineSettingsResult other) {
      if (other == null) {
        return;
      }
      if (other.SettingsJson.Length != 0) {
        // Only a non-empty incoming value overwrites, so merging can never clear an existing
        // string.
        SettingsJson = other.SettingsJson;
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
      // ReadTag returns 0 at the end of the current message or input, which ends the loop.
      while ((tag = input.ReadTag()) != 0) {
        switch(tag) {
          default:
            // Any other tag, including field 1 sent with a different wire type, is stored raw so
            // it survives re-serialization.
            _unknownFields = pb::UnknownFieldSet.MergeFieldFrom(_unknownFields, ref input);
            break;
          case 10: {
            // If field 1 appears more than once, each read overwrites the last, so the final
            // occurrence wins.
            SettingsJson = input.ReadString();
            break;
          }
        }
      }
    }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public static pb::MessageParser<GetMediaEngineSettingsResult> Parser { get { return _parser; } }

  [global::System.Diagnostics.DebuggerNonUserCodeAttribute]
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("protoc", null)]
  public static pbr::MessageDescriptor Descriptor {
    // Looks up this type's descriptor by its position in the file's list of message types;
    // reflection and ToString's JSON output depend on it.
    get { return global::GaldeLio.MyriadCoreGrpc6.MediaEngineReflection.Descriptor.MessageTypes[20]; }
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
