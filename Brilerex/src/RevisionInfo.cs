/// <summary>
/// Holds the version and revision numbers as compile-time string constants.
/// </summary>
static class RevisionInfo {
	public const string Version = "1.0.0";
	public const string Revision = "1090";
}
