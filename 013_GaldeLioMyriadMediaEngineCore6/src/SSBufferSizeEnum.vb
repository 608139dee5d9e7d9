' Lists three buffer sizes, each tagged with a Description attribute holding its display text.
Imports GaldeLio.MyriadMediaEngineCore6.MediaPlayerState
Imports system.ComponentModel

Public Enum SSBufferSizeEnum
	<Description("Standard buffers")> Standard
	<Description("Extended buffers")> Extended
	<Description("Large buffers")> Large
End Enum
