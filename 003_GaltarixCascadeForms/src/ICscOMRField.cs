/*
 * Declares the managed binding for a native object that holds rectangular zones. Two getters
 * return a zone as four edge coordinates, and SetMarkedZone stores another zone in the same edge
 * form.
 */
namespace Galtarix.Cascade.Forms {
    /// <summary>
    /// TypeLibType 4288 is Dual plus NonExtensible plus Dispatchable, so late-bound callers cannot
    /// add members to the object at run time.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("F1BDAB5C-A9CD-42AC-80E7-FDDD30338733"), System.Runtime.InteropServices.TypeLibType(4288)]
    public interface ICscOMRField {
        /// <summary>
        /// out parameters need no starting value from the caller. Zones are given as Left, Top,
        /// Right, Bottom edges, unlike the origin-and-size rectangles in ICscOMRProcessing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(3)]
        void GetBorderZone(out int pLeft, out int pTop, out int pRight, out int pBottom);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(4)]
        void GetInnerZone(out int pLeft, out int pTop, out int pRight, out int pBottom);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(5)]
        void SetMarkedZone([System.Runtime.InteropServices.In] int Left, [System.Runtime.InteropServices.In] int Top, [System.Runtime.InteropServices.In] int Right, [System.Runtime.InteropServices.In] int Bottom);
    }
}
