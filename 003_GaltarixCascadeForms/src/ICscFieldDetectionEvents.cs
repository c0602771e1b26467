namespace Galtarix.Cascade.Forms
{
	using System.Runtime.InteropServices;

	/// <summary>
	/// Source (dispatch) interface of the field detector's events.
	/// </summary>
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[Guid("B37E77E4-B6FE-42DE-81AA-514C72853F95")]
	public interface _ICscFieldDetectionEvents
	{
	}

	/// <summary>
	/// The .NET event view of _ICscFieldDetectionEvents.
	/// </summary>
	[ComVisible(false)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface _ICscFieldDetectionEvents_Event
	{
	}
}
