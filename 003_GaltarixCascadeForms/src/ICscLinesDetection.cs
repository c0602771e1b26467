/*
 * Declares the managed binding for a native COM line-finding object. DetectLines and
 * TestLineQuality take an image and a pixel rectangle, and AnalyzeLines takes a document and a
 * representation name. The later calls read lines back by number, compute skew or set deletion
 * flags, and none of them take the image again, so the native object keeps its lines between
 * calls. RemoveSelectedLinesFromImage is where those kept flags meet an image again. Clear,
 * SetLineParams and GetLineParams act on the same object's state.
 */
namespace Galtarix.Cascade.Forms {
    /// <summary>
    /// TypeLibType 4160 is the Dual flag (64) plus the Dispatchable flag (4096), so the interface
    /// can be reached through its vtable and through IDispatch. ComImport makes the runtime query
    /// the native object for exactly this Guid, so the Guid must not change.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.TypeLibType(4160), System.Runtime.InteropServices.Guid("18101C59-E16E-4D32-8F52-C38075F0F906")]
    public interface ICscLinesDetection {
        /// <summary>
        /// Early-bound calls map members to vtable slots in declaration order, and the DispId
        /// values, gaps included, must match the type library. Inserting, removing or reordering a
        /// member shifts every later slot, and calls then reach the wrong native method.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(7)]
        void DetectLines([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ICscImage pImage, int Left, int Top, int Width, int Height);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(10)]
        void Clear();
        /// <summary>
        /// Returns an interface pointer for one horizontal entry picked by LineNr from state held
        /// in the object. This interface has no count member, so the valid LineNr range is not
        /// available here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(11)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        CscLineInfo GetHorLine(int LineNr);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(12)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        CscLineInfo GetVerLine(int LineNr);
        /// <summary>
        /// RepresentationName crosses as a BSTR and pXDoc as an interface pointer. PageIndex is a
        /// C# optional value, so a caller that omits it has -1 compiled into its own call site.
        /// Changing the default here does not change callers that are already compiled.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(21)]
        void AnalyzeLines([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ICscXDocument pXDoc, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string RepresentationName, int PageIndex = -1);
        /// <summary>
        /// MinLineLength is the only input, so the lines come from the object's held state. pAngle
        /// and pVariance are by reference, so the native side writes both results into the caller's
        /// variables, and C# requires both to be assigned before the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(22)]
        bool CalcSkew([System.Runtime.InteropServices.In] int MinLineLength, ref double pAngle, ref double pVariance);
        /// <summary>
        /// The line is chosen only by LineNr, with bDelete as the flag value. It pairs with
        /// IsHorLineSelectedForDeletion, which takes the same number and returns a bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(23)]
        void SelectHorLineForDeletion([System.Runtime.InteropServices.In] int LineNr, [System.Runtime.InteropServices.In] bool bDelete);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(24)]
        bool IsHorLineSelectedForDeletion([System.Runtime.InteropServices.In] int LineNr);
        /// <summary>
        /// Applies one flag value to every horizontal line at once, without a line number; the
        /// vertical variant below does the same for vertical lines.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(25)]
        void SelectAllHLinesForDeletion([System.Runtime.InteropServices.In] bool bDelete);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(26)]
        void SelectVerLineForDeletion([System.Runtime.InteropServices.In] int LineNr, [System.Runtime.InteropServices.In] bool bDelete);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(27)]
        bool IsVerLineSelectedForDeletion([System.Runtime.InteropServices.In] int LineNr);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(28)]
        void SelectAllVLinesForDeletion([System.Runtime.InteropServices.In] bool bDelete);
        /// <summary>
        /// The marking calls above receive no image, so this call is where the held selections are
        /// brought together with pixel data.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(29)]
        void RemoveSelectedLinesFromImage([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ICscImage pImage);
        /// <summary>
        /// Comb selection exists only as a horizontal pair in this interface, DispId 31 and 32,
        /// with no vertical counterpart.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(31)]
        void SelectHorCombForDeletion([System.Runtime.InteropServices.In] int LineNr, [System.Runtime.InteropServices.In] bool bDelete);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(32)]
        bool IsHorCombSelectedForDeletion([System.Runtime.InteropServices.In] int LineNr);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(37)]
        void TestLineQuality([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ICscImage pImage, int Left, int Top, int Width, int Height);
        /// <summary>
        /// SetLineParams and GetLineParams share one parameter list. After LineType come eight
        /// ints, two doubles and two more ints, and the getter takes each of them by reference. The
        /// native signature fixes both order and types, so the two lists must change together.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(39)]
        void SetLineParams(CscLineType LineType, int MinDots, int MaxDots, int MinSpaces, int MaxSpaces, int MinDots2, int MaxDots2, int MinSpaces2, int MaxSpaces2, double MaxDotsAbove, double MaxDotsBelow, int SpaceStart, int SpaceEnd);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(40)]
        void GetLineParams(CscLineType LineType, ref int MinDots, ref int MaxDots, ref int MinSpaces, ref int MaxSpaces, ref int MinDots2, ref int MaxDots2, ref int MinSpaces2, ref int MaxSpaces2, ref double MaxDotsAbove, ref double MaxDotsBelow, ref int SpaceStart, ref int SpaceEnd);
    }
}
