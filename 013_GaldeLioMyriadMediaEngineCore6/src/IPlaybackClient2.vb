Imports GaldeLio.Common6
Imports GaldeLio.SmoothStream6
Partial Public Interface IPlaybackClient2
    Inherits ISegmentationClient
    Inherits IMyriadContentClient
    Inherits ISSClient
End Interface
