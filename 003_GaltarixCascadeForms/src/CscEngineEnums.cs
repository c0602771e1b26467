namespace Galtarix.Cascade.Forms
{
	// Engine enums passed across the interop boundary; their values are the engine's own.
	public enum CscResultType
	{
	}

	public enum CscCheckedOMRBoxes
	{
	}

	public enum CscXDocInfoInitMode
	{
	}

	public enum CscXFolderAccessPermissions
	{
	}

	public enum CscXDocModuleStatistic
	{
	}
}
