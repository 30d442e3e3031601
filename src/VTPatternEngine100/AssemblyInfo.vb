<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("VTPatternEngine100.Tests")>
