/*
 * Declares the managed binding for a native collection of OMR fields that is changed by Add and by
 * Remove at an index; this interface gives it no count or item accessor.
 */
namespace Galtarix.Cascade.Forms {
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("E53170F0-D63A-4FF1-ACB7-66966A0EEE16"), System.Runtime.InteropServices.TypeLibType(4288)]
    public interface ICscOMRFields {
        /// <summary>
        /// Takes CscOMRField rather than ICscOMRField, and passes it as an interface pointer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(3)]
        void Add([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] CscOMRField pNewField);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(4)]
        void Remove([System.Runtime.InteropServices.In] int Index);
    }
}
