''' <summary>
''' Fixed integer codes for sound class, library item type, path type and source location, each
''' numbered consecutively from zero.
''' </summary>
Public Enum SoundClass
    Background = 0
    Foreground = 1
End Enum

Public Enum LibraryItemType
    SourceFile = 0
    Partition = 1
    WallFinish = 2
End Enum

Public Enum PathType
    Partition = 0
    Distance = 1
    DiffuseInRoom = 2
End Enum

Public Enum SourceLocation
    PointInRoom = 0
    DiffuseInRoom = 1
    AdjacentRoom = 2
    External = 3

End Enum
