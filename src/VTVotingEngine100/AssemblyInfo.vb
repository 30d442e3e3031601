' The ARM2 R3 probe and the engine types it reads (Friend) are tried by this library's tests.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("VTVotingEngine100.Tests")>
