''' <summary>
''' attemptRemoveFile forgets newFile entries outright; other entries stay listed as deletedFile.
''' </summary>
Public Enum SystemTag
    normal
    newFile
    deletedFile
End Enum
Public Enum ActionType
    Remind
    RecycleBin
    Delete
End Enum
