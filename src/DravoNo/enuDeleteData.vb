Imports System.Runtime.InteropServices
<Guid("B2157A23-3744-4C33-B35A-F5A75785F694")> _
Public Enum enuDeleteData
    ''' <summary>
    ''' NRecords is 0 and the default for an unset field.
    ''' </summary>
    enuDeleteNRecords
    enuDeletePastDate
    enuDeleteAll 'VT-4664, Remove all data from the data cache and reloads it from the history server
End Enum
