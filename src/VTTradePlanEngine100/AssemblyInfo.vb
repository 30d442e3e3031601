' The library's Friend forms and controls (the template editor's, the plan views) are tried by its tests.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("VTTradePlanEngine100.Tests")>
