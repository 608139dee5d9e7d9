''' <summary>
''' Codes are grouped in blocks of ten by failure area, as the range comments below show. A new code
''' belongs in its area's block, and reusing a number would make two failures impossible to tell
''' apart by exit code.
''' </summary>
Public Enum ExitCodesEnum
	Ok = 0      ' all is fine, OS will just terminate the process
	NoProfileSelected = 1
	ValidationFailed = 2
	ServerVersionTooOld = 8		'this is the server
	ServerVersionTooNew = 9		'this is the server
	PlayoutSettingsLoadFailed = 11
	LegacyPlayoutLoadFailed = 12
	SharedSettingsLoadFailed = 13
	SetupWizardCancelled = 14
	LoadMediaEngineFailed = 21
	NoStationSelected = 41
	InvalidStationSelected = 42
	NoStationEnabler = 43
	NoDatabasesFound = 51
	NoDatabaseSelected = 52
	DirectoryOpenFailed = 58
	DatabaseOpenFailed = 59
	DatabaseNotConfiguredForPlayout = 71
	LocationFailed = 81
    '9x-10x - Common codes shared between Playout/Engine
	LoginFailed = 91
	NotEnoughDiskSpace = 95
	Unlicensed = 97
	AlreadyRunning = 99
	OtherFailure = 100
	Cancelled = 101
    '12x = schedule update load failures
	NoActionSpecified = 121
	InvalidStartDate = 122
	InvalidEndDate = 123
	StartAfterEnd = 124
    '16x = upload exit codes
	FilenameNotSpecified = 161
	FileNotFound = 162
    '17x = metadata update exit codes
	MediaIdNotSpecified = 171
	MediaIdInvalid = 172
    ' Names the programs use: success is Ok; the failures are numbered on.
	Success = Ok
	NoError = Ok
	ProfileNotSelected = NoProfileSelected
	UserCancelled = 202
	CannotCreateDirectory = 203
	CouldntReadSharedDatabaseSettings = 204
	FailedToSaveDirectoryDatabase = 205
	CouldntLoadPlayoutSettings = 206
	CouldntLoadMediaEngine = 207
	CouldntLoadDirectoryProfileErorr = 208
	CouldntOpenThePlayoutDatabase = 209
	CouldNotRegisterSoftwareLocation = 210
	LoadDirectoryFailure = 211
	LoadDatabaseFailure = 212
	InsufficientDiskSpace = NotEnoughDiskSpace

End Enum

Public Enum FieldContentsTypeEnum
	Full
	DeLocalised
	Editing
End Enum
