''' <summary>
''' Three error flags: DuplicatdLineName, MissingLineName and InvalidInStop.
''' </summary>
Public Enum enumErrorFlag
    DuplicatdLineName
    MissingLineName
    InvalidInStop
End Enum
