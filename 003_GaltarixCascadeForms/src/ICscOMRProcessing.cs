/*
 * Declares the managed binding for a native object that works on an image and a rectangle.
 * GetBorderRect, RemoveBorder, DoAutomaticBorderFit and GetLargeOMRZoneStatus each receive the
 * image plus Left, Top, Width and Height by reference. The caller's rectangle variables therefore
 * serve as both input and result. GetOMRResults instead takes a field collection together with a
 * size flag and an options value.
 */
namespace Galtarix.Cascade.Forms {
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("ED307C6C-D88F-44FD-AA71-9F23EC8C1CF3"), System.Runtime.InteropServices.TypeLibType(4288)]
    public interface ICscOMRProcessing {
        /// <summary>
        /// [In, Out] ref means the native side reads the caller's rectangle and can overwrite the
        /// same variables. For example, after a call made with 10, 20, 300 and 400, those four
        /// variables hold whatever the call wrote, so copy them first if the input is still needed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1)]
        void GetBorderRect([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ICscImage pImage, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int pLeft, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int pTop, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int pWidth, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int pHeight);
        /// <summary>
        /// Same signature as GetBorderRect, so swapping the two compiles silently; only the vtable
        /// slot and DispId tell them apart.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(2)]
        void RemoveBorder([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ICscImage pImage, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int pLeft, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int pTop, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int pWidth, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int pHeight);
        /// <summary>
        /// bSameSize and options go in only. pOMRFields is passed as an interface pointer, so the
        /// native side works on the caller's collection object rather than on a marshaled snapshot.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(3)]
        void GetOMRResults([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ICscImage pImage, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] CscOMRFields pOMRFields, [System.Runtime.InteropServices.In] bool bSameSize, [System.Runtime.InteropServices.In] CscCheckedOMRBoxes options);
        /// <summary>
        /// Each edge gets a bool switch and a double threshold in Left, Right, Top, Bottom order,
        /// which differs from the Left, Top, Width, Height order of the rectangle that follows.
        /// Mixing up these same-typed arguments compiles without error, so named arguments at call
        /// sites keep them apart.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(4)]
        void DoAutomaticBorderFit([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ICscImage pImage, [System.Runtime.InteropServices.In] bool bExpandLeft, [System.Runtime.InteropServices.In] double dLeftExpansionThreshold, [System.Runtime.InteropServices.In] bool bExpandRight, [System.Runtime.InteropServices.In] double dRightExpansionThreshold, [System.Runtime.InteropServices.In] bool bExpandTop, [System.Runtime.InteropServices.In] double dTopExpansionThreshold, [System.Runtime.InteropServices.In] bool bExpandBottom, [System.Runtime.InteropServices.In] double dBottomExpansionThreshold, [System.Runtime.InteropServices.In] bool bFormsOut, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int pLeft, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int pTop, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int pWidth, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int pHeight);
        /// <summary>
        /// pbStatus is a plain ref bool. By-reference parameters marshal both ways by default, and
        /// in COM interop a bool travels as VARIANT_BOOL.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(5)]
        void GetLargeOMRZoneStatus([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ICscImage pImage, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int pLeft, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int pTop, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int pWidth, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int pHeight, ref bool pbStatus);
    }
}
