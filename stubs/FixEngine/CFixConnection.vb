''' <summary>
''' Stands in for the FIX engine's connection (session) to the counterparty, which is not in the
''' repository; QuickFIXn.Core 1.14.1 from NuGet targets only net8.0/net10.0, so it does not load on
''' .NET Framework 4.8 under Mono. A CFixWorkMsg carries it; nothing calls a member of it yet.
''' </summary>
Public Class CFixConnection
End Class
