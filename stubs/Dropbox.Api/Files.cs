// Stand-in for the Dropbox .NET SDK's Dropbox.Api.Files types (not served as a package here): the
// arguments the suite builds for listing, deleting, downloading and uploading, and the metadata the
// service would return. Every route fails as an unreachable service does.
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading.Tasks;
using Dropbox.Api.Stone;

namespace Dropbox.Api.Files
{
    public class Metadata
    {
        protected Metadata(string name, string pathLower, string pathDisplay)
        {
            Name = name;
            PathLower = pathLower;
            PathDisplay = pathDisplay;
        }

        public string Name { get; }

        public string PathLower { get; }

        public string PathDisplay { get; }

        public bool IsFile => this is FileMetadata;

        public FileMetadata AsFile => this as FileMetadata;

        public bool IsFolder => this is FolderMetadata;

        public FolderMetadata AsFolder => this as FolderMetadata;
    }

    public class FileMetadata : Metadata
    {
        public FileMetadata(string name, string pathLower, string pathDisplay, DateTime clientModified, DateTime serverModified, ulong size)
            : base(name, pathLower, pathDisplay)
        {
            ClientModified = clientModified;
            ServerModified = serverModified;
            Size = size;
        }

        public DateTime ClientModified { get; }

        public DateTime ServerModified { get; }

        public ulong Size { get; }
    }

    public class FolderSharingInfo
    {
        public FolderSharingInfo(bool readOnly, bool traverseOnly, bool noAccess)
        {
            ReadOnly = readOnly;
            TraverseOnly = traverseOnly;
            NoAccess = noAccess;
        }

        public bool ReadOnly { get; }

        public bool TraverseOnly { get; }

        public bool NoAccess { get; }
    }

    public class FolderMetadata : Metadata
    {
        public FolderMetadata(string name, string pathLower, string pathDisplay, string sharedFolderId, string parentSharedFolderId, FolderSharingInfo sharingInfo)
            : base(name, pathLower, pathDisplay)
        {
            SharedFolderId = sharedFolderId;
            ParentSharedFolderId = parentSharedFolderId;
            SharingInfo = sharingInfo;
        }

        public string SharedFolderId { get; }

        public string ParentSharedFolderId { get; }

        public FolderSharingInfo SharingInfo { get; }
    }

    public class ListFolderArg
    {
        public ListFolderArg(string path, bool recursive = false, bool includeMediaInfo = false, bool includeDeleted = false,
                             bool includeHasExplicitSharedMembers = false, bool includeMountedFolders = true, uint? limit = null,
                             object sharedLink = null, object includePropertyGroups = null, bool includeNonDownloadableFiles = true)
        {
            Path = path;
            Recursive = recursive;
            IncludeMediaInfo = includeMediaInfo;
            IncludeDeleted = includeDeleted;
            IncludeHasExplicitSharedMembers = includeHasExplicitSharedMembers;
            IncludeMountedFolders = includeMountedFolders;
            Limit = limit;
            IncludeNonDownloadableFiles = includeNonDownloadableFiles;
        }

        public string Path { get; }
        public bool Recursive { get; }
        public bool IncludeMediaInfo { get; }
        public bool IncludeDeleted { get; }
        public bool IncludeHasExplicitSharedMembers { get; }
        public bool IncludeMountedFolders { get; }
        public uint? Limit { get; }
        public bool IncludeNonDownloadableFiles { get; }
    }

    public class ListFolderContinueArg
    {
        public ListFolderContinueArg(string cursor) { Cursor = cursor; }

        public string Cursor { get; }
    }

    public class ListFolderResult
    {
        public ListFolderResult(IList<Metadata> entries, string cursor, bool hasMore)
        {
            Entries = entries;
            Cursor = cursor;
            HasMore = hasMore;
        }

        public IList<Metadata> Entries { get; }

        public string Cursor { get; }

        public bool HasMore { get; }
    }

    public class DeleteArg
    {
        public DeleteArg(string path, string parentRev = null)
        {
            Path = path;
            ParentRev = parentRev;
        }

        public string Path { get; }

        public string ParentRev { get; }
    }

    public class DeleteResult
    {
        public DeleteResult(Metadata metadata) { Metadata = metadata; }

        public Metadata Metadata { get; }
    }

    public class DownloadArg
    {
        public DownloadArg(string path, string rev = null)
        {
            Path = path;
            Rev = rev;
        }

        public string Path { get; }

        public string Rev { get; }
    }

    public class WriteMode
    {
        protected WriteMode() { }

        public sealed class Add : WriteMode
        {
            public static readonly Add Instance = new Add();
        }

        public sealed class Overwrite : WriteMode
        {
            public static readonly Overwrite Instance = new Overwrite();
        }
    }

    public class CommitInfo
    {
        public CommitInfo(string path, WriteMode mode = null, bool autorename = false, DateTime? clientModified = null,
                          bool mute = false, object propertyGroups = null, bool strictConflict = false)
        {
            Path = path;
            Mode = mode ?? WriteMode.Add.Instance;
            Autorename = autorename;
            ClientModified = clientModified;
            Mute = mute;
            StrictConflict = strictConflict;
        }

        public string Path { get; }
        public WriteMode Mode { get; }
        public bool Autorename { get; }
        public DateTime? ClientModified { get; }
        public bool Mute { get; }
        public bool StrictConflict { get; }
    }

    public class UploadArg : CommitInfo
    {
        public UploadArg(string path, WriteMode mode = null, bool autorename = false, DateTime? clientModified = null,
                         bool mute = false, object propertyGroups = null, bool strictConflict = false, string contentHash = null)
            : base(path, mode, autorename, clientModified, mute, propertyGroups, strictConflict)
        {
            ContentHash = contentHash;
        }

        public string ContentHash { get; }
    }

    public class UploadSessionCursor
    {
        public UploadSessionCursor(string sessionId, ulong offset)
        {
            SessionId = sessionId;
            Offset = offset;
        }

        public string SessionId { get; }

        public ulong Offset { get; }
    }

    public class UploadSessionStartResult
    {
        public UploadSessionStartResult(string sessionId) { SessionId = sessionId; }

        public string SessionId { get; }
    }

    public class UploadSessionAppendArg
    {
        public UploadSessionAppendArg(UploadSessionCursor cursor, bool close = false, string contentHash = null)
        {
            Cursor = cursor;
            Close = close;
            ContentHash = contentHash;
        }

        public UploadSessionCursor Cursor { get; }
        public bool Close { get; }
        public string ContentHash { get; }
    }

    public class UploadSessionFinishArg
    {
        public UploadSessionFinishArg(UploadSessionCursor cursor, CommitInfo commit, string contentHash = null)
        {
            Cursor = cursor;
            Commit = commit;
            ContentHash = contentHash;
        }

        public UploadSessionCursor Cursor { get; }
        public CommitInfo Commit { get; }
        public string ContentHash { get; }
    }
}

namespace Dropbox.Api.Files.Routes
{
    public class FilesUserRoutes
    {
        internal FilesUserRoutes() { }

        public Task<ListFolderResult> ListFolderAsync(ListFolderArg listFolderArg) => Unreachable.Fail<ListFolderResult>();

        public Task<ListFolderResult> ListFolderContinueAsync(ListFolderContinueArg listFolderContinueArg) => Unreachable.Fail<ListFolderResult>();

        public Task<DeleteResult> DeleteV2Async(DeleteArg deleteArg) => Unreachable.Fail<DeleteResult>();

        public Task<IDownloadResponse<FileMetadata>> DownloadAsync(DownloadArg downloadArg) => Unreachable.Fail<IDownloadResponse<FileMetadata>>();

        public Task<IDownloadResponse<FileMetadata>> DownloadAsync(string path, string rev = null) => DownloadAsync(new DownloadArg(path, rev));

        public Task<FileMetadata> UploadAsync(UploadArg uploadArg, Stream body) => Unreachable.Fail<FileMetadata>();

        public Task<UploadSessionStartResult> UploadSessionStartAsync(bool close = false, object sessionType = null, string contentHash = null, Stream body = null)
            => Unreachable.Fail<UploadSessionStartResult>();

        public Task UploadSessionAppendV2Async(UploadSessionAppendArg uploadSessionAppendArg, Stream body) => Unreachable.Fail();

        public Task<FileMetadata> UploadSessionFinishAsync(UploadSessionFinishArg uploadSessionFinishArg, Stream body) => Unreachable.Fail<FileMetadata>();
    }
}

namespace Dropbox.Api.Stone
{
    /// <summary>A downloaded file's metadata and content.</summary>
    public interface IDownloadResponse<out TResponse> : IDisposable
    {
        TResponse Response { get; }

        Task<Stream> GetContentAsStreamAsync();

        Task<byte[]> GetContentAsByteArrayAsync();
    }
}
