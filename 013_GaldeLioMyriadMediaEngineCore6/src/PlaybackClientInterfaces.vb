' The client roles that IPlaybackClient2 joins: segmentation, Myriad content and SmoothStream.
' Nothing in the program calls a member through them, so they declare none.
Public Interface ISegmentationClient
End Interface

Public Interface IMyriadContentClient
End Interface

Public Interface ISSClient
End Interface
