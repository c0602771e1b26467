/*
 * Wraps a creatable COM object that detects lines in an image region or analyses the lines of an
 * XDocument representation. It exposes the horizontal and vertical results through separate
 * getters numbered by LineNr. Lines can be flagged for deletion one at a time or all at once, and
 * RemoveSelectedLinesFromImage takes the image to act on. The selection is held by the COM object
 * between calls. Dotted and slashed line parameters can be set and read for each CscLineType.
 */
namespace Galtarix.Cascade.Forms
{
	using System;
	using System.Runtime.InteropServices;
	using System.Runtime.CompilerServices;

	[Guid("D5E80259-7875-4668-BFF3-9FF0D06EC270")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class CscLinesDetectionClass : ICscLinesDetection, CscLinesDetection
	{
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(7)]
		public extern virtual void DetectLines([MarshalAs(UnmanagedType.Interface)] ICscImage pImage, int Left, int Top, int Width, int Height);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(10)]
		public extern virtual void Clear();
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(11)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual CscLineInfo GetHorLine(int LineNr);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(12)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual CscLineInfo GetVerLine(int LineNr);
		/// <summary>
		/// PageIndex is optional, and when a caller leaves it out, -1 is passed.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(21)]
		public extern virtual void AnalyzeLines([In] [MarshalAs(UnmanagedType.Interface)] ICscXDocument pXDoc, [In] [MarshalAs(UnmanagedType.BStr)] string RepresentationName, [Optional, DefaultParameterValue(-1)] int PageIndex);
		/// <summary>
		/// Returns a bool and writes the angle and variance through ref arguments. C# therefore
		/// requires both doubles to be assigned before the call, even if only the outputs matter.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(22)]
		public extern virtual bool CalcSkew([In] int MinLineLength, ref double pAngle, ref double pVariance);
		/// <summary>
		/// Pairs with IsHorLineSelectedForDeletion, which uses the same LineNr numbering as
		/// GetHorLine.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(23)]
		public extern virtual void SelectHorLineForDeletion([In] int LineNr, [In] bool bDelete);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(24)]
		public extern virtual bool IsHorLineSelectedForDeletion([In] int LineNr);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(25)]
		public extern virtual void SelectAllHLinesForDeletion([In] bool bDelete);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(26)]
		public extern virtual void SelectVerLineForDeletion([In] int LineNr, [In] bool bDelete);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(27)]
		public extern virtual bool IsVerLineSelectedForDeletion([In] int LineNr);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(28)]
		public extern virtual void SelectAllVLinesForDeletion([In] bool bDelete);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(29)]
		public extern virtual void RemoveSelectedLinesFromImage([In] [MarshalAs(UnmanagedType.Interface)] ICscImage pImage);
		/// <summary>
		/// Combs have only a horizontal set method and a horizontal query here, both numbered by
		/// LineNr.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(31)]
		public extern virtual void SelectHorCombForDeletion([In] int LineNr, [In] bool bDelete);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(32)]
		public extern virtual bool IsHorCombSelectedForDeletion([In] int LineNr);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(37)]
		public extern virtual void TestLineQuality([MarshalAs(UnmanagedType.Interface)] ICscImage pImage, int Left, int Top, int Width, int Height);
		/// <summary>
		/// The twelve values after LineType appear in the same order and with the same types as in
		/// GetLineParams, so values read there can be passed straight back here.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(39)]
		public extern virtual void SetLineParams(CscLineType LineType, int MinDots, int MaxDots, int MinSpaces, int MaxSpaces, int MinDots2, int MaxDots2, int MinSpaces2, int MaxSpaces2, double MaxDotsAbove, double MaxDotsBelow, int SpaceStart, int SpaceEnd);
		/// <summary>
		/// Every output is a ref, so all twelve variables must hold a value before the call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(40)]
		public extern virtual void GetLineParams(CscLineType LineType, ref int MinDots, ref int MaxDots, ref int MinSpaces, ref int MaxSpaces, ref int MinDots2, ref int MaxDots2, ref int MinSpaces2, ref int MaxSpaces2, ref double MaxDotsAbove, ref double MaxDotsBelow, ref int SpaceStart, ref int SpaceEnd);
	}
}
