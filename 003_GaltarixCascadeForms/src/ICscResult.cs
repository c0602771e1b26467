/*
 * Declares the managed binding for a native result object that extends ICscRepresentation with
 * confidences. Confidences are kept per class id and per page type, and best and final lists are
 * read by position. Initialize(ClassCount) and InitializeAsPageResult prepare the object, and
 * SetResultItem writes one class's confidence and result type. The indexed getters read the
 * per-class and positional views back. Page-level confidence has its own get and set pair.
 */
namespace Galtarix.Cascade.Forms {
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.TypeLibType(4160), System.Runtime.InteropServices.Guid("1287E1C9-FDB6-4A2D-AE63-050811D7D6F3")]
    public interface ICscResult : ICscRepresentation {
        [System.Runtime.InteropServices.DispId(1)]
        new string RepType {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1)][param: System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }
        /// <summary>
        /// IndexerName makes the C# indexer appear as a property named Confidence to reflection and
        /// late binding, while C# code writes result[classId]. The key is a class id, not a list
        /// position.
        /// </summary>
        [System.Runtime.InteropServices.DispId(101), System.Runtime.CompilerServices.IndexerName("Confidence")]
        float this[int ClassID] {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(101)]
            get;
        }
        /// <summary>
        /// Read-only count. The Best getters below are keyed by Index, while the indexer above is
        /// keyed by ClassID.
        /// </summary>
        [System.Runtime.InteropServices.DispId(102)]
        int NumberOfConfidences { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(102)]
        get; }
        /// <summary>
        /// BestConfidence is an indexed property that C# cannot declare by name, so its accessors
        /// appear as SpecialName methods sharing DispId 103. C# calls get_BestConfidence and
        /// set_BestConfidence directly.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.CompilerServices.SpecialName, System.Runtime.InteropServices.DispId(103)]
        float get_BestConfidence(int Index);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.CompilerServices.SpecialName, System.Runtime.InteropServices.DispId(103)]
        void set_BestConfidence(int Index, [System.Runtime.InteropServices.In] float pConfidence);
        /// <summary>
        /// This interface gives get_BestClassId no matching setter.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.CompilerServices.SpecialName, System.Runtime.InteropServices.DispId(104)]
        int get_BestClassId(int Index);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(105)]
        void Initialize([System.Runtime.InteropServices.In] int ClassCount);
        /// <summary>
        /// Keyed by ClassID, whereas get_BestResultType is keyed by Index, so the same number can
        /// return different values from the two.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.CompilerServices.SpecialName, System.Runtime.InteropServices.DispId(106)]
        CscResultType get_ResultType([System.Runtime.InteropServices.In] int ClassID);
        /// <summary>
        /// Confidence is single-precision like every confidence in this interface. C# has no
        /// implicit conversion from double to float, so callers holding doubles must cast.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(107)]
        void SetResultItem([System.Runtime.InteropServices.In] int ClassID, [System.Runtime.InteropServices.In] float Confidence, [System.Runtime.InteropServices.In] CscResultType ResultType);
        /// <summary>
        /// FinalClassCount and get_FinalClassId(Index) form the count and item pair of one list,
        /// separate from the Best getters.
        /// </summary>
        [System.Runtime.InteropServices.DispId(108)]
        int FinalClassCount { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(108)]
        get; }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.CompilerServices.SpecialName, System.Runtime.InteropServices.DispId(109)]
        int get_FinalClassId([System.Runtime.InteropServices.In] int Index);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.CompilerServices.SpecialName, System.Runtime.InteropServices.DispId(110)]
        CscResultType get_BestResultType([System.Runtime.InteropServices.In] int Index);
        /// <summary>
        /// Page-level confidence is keyed by both ClassID and PageType, so one class can hold a
        /// separate value for each result type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(111)]
        float GetPageLevelConfidence([System.Runtime.InteropServices.In] int ClassID, [System.Runtime.InteropServices.In] CscResultType PageType);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(112)]
        void SetPageLevelConfidence([System.Runtime.InteropServices.In] int ClassID, [System.Runtime.InteropServices.In] CscResultType PageType, [System.Runtime.InteropServices.In] float Confidence);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(113)]
        void InitializeAsPageResult();
    }
}
