' The Friend classes (the alert dialog, the Elite account settings) are tried by this library's tests.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("VTBrokerageEngine100.Tests")>
