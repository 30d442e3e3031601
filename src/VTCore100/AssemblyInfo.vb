' The forms' controls (Friend) are tried by this library's tests.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("VTCore100.Tests")>
