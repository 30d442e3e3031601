' modGeneral's helpers (in a Friend module) are tried by this library's tests.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("VTLoadSave100.Tests")>
