''' <summary>The coordinate scales of a chart picture: device units, or device units snapped to whole pixels.</summary>
Public Enum enuScaleTypes
    enuScaleDevice = 0
    enuScaleEvenPixels = 1
End Enum
