namespace Galtarix.Cascade.Forms
{
	using System.Runtime.InteropServices;

	/// <summary>
	/// Coclass interface of CscDebugInfoClass: `new CscDebugInfo()` creates the native object.
	/// </summary>
	[ComImport]
	[Guid("8CFBDEF0-ADB7-4C02-9574-37DB39C63E25")]
	[CoClass(typeof(CscDebugInfoClass))]
	public interface CscDebugInfo : ICscDebugInfo
	{
	}

	/// <summary>
	/// Coclass interface of CscFieldDetectionClass: `new CscFieldDetection()` creates the native object.
	/// </summary>
	[ComImport]
	[Guid("BC1E88CC-60E4-422E-AAF9-AC7DE7C1D5FC")]
	[CoClass(typeof(CscFieldDetectionClass))]
	public interface CscFieldDetection : ICscFieldDetection
	{
	}

	/// <summary>
	/// Coclass interface of CscLinePatternFinderClass: `new CscLinePatternFinder()` creates the native object.
	/// </summary>
	[ComImport]
	[Guid("76604131-3956-4816-83C5-1F40960E5BEC")]
	[CoClass(typeof(CscLinePatternFinderClass))]
	public interface CscLinePatternFinder : ICscLinePatternFinder
	{
	}

	/// <summary>
	/// Coclass interface of CscLinePatternInfoClass: `new CscLinePatternInfo()` creates the native object.
	/// </summary>
	[ComImport]
	[Guid("66AE4E5B-1255-4A7C-81D2-BC5881911D69")]
	[CoClass(typeof(CscLinePatternInfoClass))]
	public interface CscLinePatternInfo : ICscLinePatternInfo
	{
	}

	/// <summary>
	/// Coclass interface of CscLinesDetectionClass: `new CscLinesDetection()` creates the native object.
	/// </summary>
	[ComImport]
	[Guid("18101C59-E16E-4D32-8F52-C38075F0F906")]
	[CoClass(typeof(CscLinesDetectionClass))]
	public interface CscLinesDetection : ICscLinesDetection
	{
	}

	/// <summary>
	/// Coclass interface of CscMatchResultClass: `new CscMatchResult()` creates the native object.
	/// </summary>
	[ComImport]
	[Guid("C75535FE-1030-4127-A6B1-D9D7B3B72224")]
	[CoClass(typeof(CscMatchResultClass))]
	public interface CscMatchResult : ICscMatchResult
	{
	}

	/// <summary>
	/// Coclass interface of CscOMRFieldClass: `new CscOMRField()` creates the native object.
	/// </summary>
	[ComImport]
	[Guid("F1BDAB5C-A9CD-42AC-80E7-FDDD30338733")]
	[CoClass(typeof(CscOMRFieldClass))]
	public interface CscOMRField : ICscOMRField
	{
	}

	/// <summary>
	/// Coclass interface of CscOMRFieldsClass: `new CscOMRFields()` creates the native object.
	/// </summary>
	[ComImport]
	[Guid("E53170F0-D63A-4FF1-ACB7-66966A0EEE16")]
	[CoClass(typeof(CscOMRFieldsClass))]
	public interface CscOMRFields : ICscOMRFields
	{
	}

	/// <summary>
	/// Coclass interface of CscOMRProcessingClass: `new CscOMRProcessing()` creates the native object.
	/// </summary>
	[ComImport]
	[Guid("ED307C6C-D88F-44FD-AA71-9F23EC8C1CF3")]
	[CoClass(typeof(CscOMRProcessingClass))]
	public interface CscOMRProcessing : ICscOMRProcessing
	{
	}
}
