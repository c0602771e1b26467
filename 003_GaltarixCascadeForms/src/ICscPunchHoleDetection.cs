/*
 * Declares the managed binding for one native call that reads a source image and returns an image
 * through an out interface pointer. The returned reference is a runtime callable wrapper that
 * holds its native object until it is released or collected.
 */
namespace Galtarix.Cascade.Forms {
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("A0B9D7D7-00CE-467B-9DE0-6E7D9C53C5A8"), System.Runtime.InteropServices.TypeLibType(4288)]
    public interface ICscPunchHoleDetection {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1)]
        void RemovePunchHoles([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ICscImage pImage, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] out ICscImage ppDestImage);
    }
}
