/// <summary>
/// Holds a project name and two GUID strings as compile-time constants.
/// </summary>
internal static class modGUIDs
{
    public const string PROJECT_NAME = "OTStrategyRunnerAPI2014";
    public const string ASSEMBLY_GUID = "1EA0CC01-0625-4E8F-9044-92C5B8E63998";
    public const string STRATEGYRUNNERAPI_GUID = "1E033B58-66BC-4FEB-8681-123F3F62DFF3";
}
