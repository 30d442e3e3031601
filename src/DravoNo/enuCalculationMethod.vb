' Commission calculation method: 0 for net amounts, 1 for percentages.
Imports System.Runtime.InteropServices
<Guid("FD5696CF-44FB-48BA-AD10-334BA899033C")> _
Public Enum enuCalculationMethod
    enuCalculationMethodNet = 0
    enuCalculationMethodPercent = 1
End Enum
