/*
 * Declares two managed bindings. ICscUsrStatistic is one read-write record made of a user-name
 * string, a second string, two ints and a CscXDocModuleStatistic value. ICscUsrStatistics is a
 * list of such records, read through Count and Item, extended by Add and changed at a position by
 * Update. Changing a stored entry through this interface means passing a record back with its
 * index.
 */
namespace Galtarix.Cascade.Forms {
    /// <summary>
    /// TypeLibType 4288 is Dual, NonExtensible and Dispatchable, so late-bound callers cannot add
    /// members at run time.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("AC1AC3A1-65A9-5100-93A3-B488B12E3881"), System.Runtime.InteropServices.TypeLibType(4288)]
    public interface ICscUsrStatistic {
        [System.Runtime.InteropServices.DispId(1)]
        string UserName {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1)][param: System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }
        /// <summary>
        /// DateTime is a BSTR string, not System.DateTime, and this interface does not fix the
        /// format of its text.
        /// </summary>
        [System.Runtime.InteropServices.DispId(2)]
        string DateTime {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(2)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(2)][param: System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }
        /// <summary>
        /// TimeSpan is a plain int, not System.TimeSpan, and this interface does not fix its unit.
        /// </summary>
        [System.Runtime.InteropServices.DispId(3)]
        int TimeSpan { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(3)]
        get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(3)][param: System.Runtime.InteropServices.In]
        set; }
        [System.Runtime.InteropServices.DispId(4)]
        int Keystrokes { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(4)]
        get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(4)][param: System.Runtime.InteropServices.In]
        set; }
        /// <summary>
        /// No MarshalAs attribute is given, so this value uses the default marshaling for
        /// CscXDocModuleStatistic. The [In] on the setter passes the assigned value inward only.
        /// </summary>
        [System.Runtime.InteropServices.DispId(5)]
        CscXDocModuleStatistic Module {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(5)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(5)][param: System.Runtime.InteropServices.In]
            set;
        }
    }
    /// <summary>
    /// Second interface in this file, with its own Guid; it holds and returns ICscUsrStatistic
    /// references.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("52F513E7-2766-4CCF-A79E-C85BCBC98A84"), System.Runtime.InteropServices.TypeLibType(4288)]
    public interface ICscUsrStatistics {
        /// <summary>
        /// Count is read-only. Item is an ordinary method with DispId 2, not an indexer and not
        /// DispId 0, the IDispatch default member, so C# code calls stats.Item(i).
        /// </summary>
        [System.Runtime.InteropServices.DispId(1)]
        int Count { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1)]
        get; }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(2)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        ICscUsrStatistic Item([System.Runtime.InteropServices.In] int Index);
        /// <summary>
        /// Add and Update both take the record as an interface pointer; Update also takes the Index
        /// that picks the entry it acts on.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(3)]
        void Add([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ICscUsrStatistic pVal);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(4)]
        void Update([System.Runtime.InteropServices.In] int Index, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ICscUsrStatistic pVal);
    }
}
