/*
 * Declares the managed binding for a native object that stores match regions and correction
 * values. AddMatchRegion stores seven values per region, and GetMatchRegion returns the same seven
 * by index through ref parameters. ProjectCoordinates rewrites a caller's x and y in place, and
 * GetGlobalCorrection fills nine results in one call.
 */
namespace Galtarix.Cascade.Forms {
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.TypeLibType(4160), System.Runtime.InteropServices.Guid("C75535FE-1030-4127-A6B1-D9D7B3B72224")]
    public interface ICscMatchResult {
        /// <summary>
        /// x and y are [In, Out] by reference, so the caller's values go in and the projected
        /// values come back in the same variables. Pass copies if the originals are still needed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(6)]
        void ProjectCoordinates([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int x, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int y);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(7)]
        void AddMatchRegion(int CenterX, int CenterY, int ShiftX, int ShiftY, double Conf, double BlacknessRef, double BlacknessDoc);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(9)]
        void GetMatchRegion(int Index, ref int pCenterX, ref int pCenterY, ref int pShiftX, ref int pShiftY, ref double pConf, ref double pBlacknessRef, ref double pBlacknessDoc);
        /// <summary>
        /// All nine results come back through ref parameters, and C# requires each variable to be
        /// assigned before the call even though the native side fills them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(11)]
        void GetGlobalCorrection(ref bool pAvailable, ref double pSkew, ref double pSkewVariance, ref double pStretchH, ref double pStretchV, ref double pHStretchVariance, ref double pVStretchVariance, ref int pShiftX, ref int pShiftY);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(12)]
        void SetUseLocalVectors(bool bUseLocalVectors, int ImageWidth, int ImageHeight);
    }
}
