' GetMZLevels (Friend) is tried by this library's tests.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("VTMoneyZoneTwo100.Tests")>
