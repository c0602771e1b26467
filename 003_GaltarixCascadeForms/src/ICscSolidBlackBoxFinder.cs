/*
 * Declares the managed binding for a native finder. Find scans an image rectangle and keeps its
 * findings, GetBox reads them by index without the image, and Clear resets the held state.
 */
namespace Galtarix.Cascade.Forms {
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.TypeLibType(4288), System.Runtime.InteropServices.Guid("F57F89F6-3DEC-4D15-A62A-F5398C60F10C")]
    public interface ICscSolidBlackBoxFinder {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(5)]
        void Clear();
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(6)]
        void Find([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ICscImage pImage, int Left, int Top, int Width, int Height);
        /// <summary>
        /// There is no count member here, so the valid Index range is not available through this
        /// interface; each entry is returned as an interface pointer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(8)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        CscSolidBlackBoxInfo GetBox(int Index);
    }
}
