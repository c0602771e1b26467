/*
 * Declares the managed binding for a native object with one read-write string property, RepType,
 * marshaled as a BSTR in both directions.
 */
namespace Galtarix.Cascade.Forms {
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.TypeLibType(4160), System.Runtime.InteropServices.Guid("5073710B-4552-45C2-9C40-4C8B819405B1")]
    public interface ICscRepresentation {
        /// <summary>
        /// get and set share DispId 1 as accessors of one dispatch property. ICscResult repeats
        /// this property with the same DispId, and the two declarations must stay consistent.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1)]
        string RepType {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1)][return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1)][param: System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }
    }
}
