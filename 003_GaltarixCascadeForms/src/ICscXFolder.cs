/*
 * Declares a managed view of an unmanaged COM folder object, so .NET code can call it through a
 * runtime callable wrapper; no logic runs here, and every member forwards to the COM
 * implementation. It links to the other interop interfaces by returning ICscXFolderFields,
 * ICscXFolders, ICscXDocInfos, ICscXValues, ICscDocumentReview and ICscXFolder itself. Strings
 * cross as BSTR and interfaces cross as interface pointers, as the MarshalAs attributes specify.
 * No member uses PreserveSig, so a failing HRESULT from any call is raised as an exception rather
 * than returned.
 */
namespace Galtarix.Cascade.Forms;

using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

/// <summary>
/// The Guid must equal the IID the COM server answers to, or the cast to this interface fails with
/// InvalidCastException. TypeLibType 4288 is the TypeLibTypeFlags sum FDual | FNonExtensible |
/// FDispatchable (64 + 128 + 4096), which marks a dual interface callable both through the vtable
/// and through IDispatch.
/// </summary>
[Guid("57463F78-FD67-4894-B21A-5F05D5B88166")]
[ComImport]
[TypeLibType(4288)]
public interface ICscXFolder
{
	/// <summary>
	/// Declaration order fixes the vtable slots used by early-bound calls, so members must not be
	/// reordered, removed or inserted in between. The DispIds serve late-bound IDispatch calls, and
	/// each getter and setter repeats its property's id.
	/// </summary>
	[DispId(1)]
	string Filename
	{
		// The server returns a BSTR, which the marshaller copies into a managed string and then
		// frees.
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		[return: MarshalAs(UnmanagedType.BStr)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		[param: MarshalAs(UnmanagedType.BStr)]
		[param: In]
		set;
	}

	[DispId(2)]
	bool Valid
	{
		// Bool members of a COM interface marshal as VARIANT_BOOL by default, so true crosses as
		// -1 and false as 0.
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		[param: In]
		set;
	}

	[DispId(3)]
	ICscXFolderFields Fields
	{
		// Each interface-valued getter wraps the returned pointer in a runtime callable wrapper,
		// and a null pointer comes back as null.
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(3)]
		get;
	}

	[DispId(4)]
	ICscXFolders Folders
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(4)]
		get;
	}

	[DispId(5)]
	ICscXDocInfos DocInfos
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(5)]
		get;
	}

	[DispId(6)]
	int Level
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(6)]
		get;
	}

	[DispId(7)]
	int IndexInFolder
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(7)]
		get;
	}

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(8)]
	void Save();

	/// <summary>
	/// The path crosses as a BSTR that the marshaller allocates for the call and frees afterwards,
	/// since the parameter is In only.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(9)]
	void Load([In][MarshalAs(UnmanagedType.BStr)] string Filename);

	[DispId(10)]
	bool Modified
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(10)]
		get;
	}

	[DispId(11)]
	ICscXFolder ParentFolder
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(11)]
		get;
	}

	/// <summary>
	/// Arguments are passed positionally to the COM method, so swapping the three bool flags still
	/// compiles but silently changes what the server receives.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(12)]
	void InitFromDirectory(
		[In][MarshalAs(UnmanagedType.BStr)] string path,
		[In] bool Recursive,
		[In] bool CreateSubFolders,
		[In] bool DeleteFieldsOnLoad);

	[DispId(13)]
	string Displayname
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(13)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(13)]
		[param: MarshalAs(UnmanagedType.BStr)]
		[param: In]
		set;
	}

	[DispId(14)]
	bool Hidden
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(14)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(14)]
		[param: In]
		set;
	}

	[DispId(15)]
	bool IsRootFolder
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(15)]
		get;
	}

	/// <summary>
	/// InstanceID is marshalled as a VARIANT. When a C# caller omits it, Type.Missing is passed,
	/// which crosses as VT_ERROR holding DISP_E_PARAMNOTFOUND, the COM convention for an absent
	/// optional argument.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(16)]
	int GetInvalidDocumentCount([In][MarshalAs(UnmanagedType.Struct)][Optional] object InstanceID);

	/// <summary>
	/// Only the trailing InstanceID may be left out; FolderValidationInstanceID is a plain int and
	/// must always be given.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(17)]
	int GetInvalidFolderCount(
		[In] int FolderValidationInstanceID,
		[In][MarshalAs(UnmanagedType.Struct)][Optional] object InstanceID);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(18)]
	int GetTotalDocumentCount();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(19)]
	int GetTotalFolderCount();

	[DispId(20)]
	int GlobalIndex
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(20)]
		get;
	}

	[MethodImpl(MethodImplOptions.InternalCall)]
	[return: MarshalAs(UnmanagedType.Interface)]
	[DispId(21)]
	ICscXDocInfo GetDocInfoByGlobalIndex([In] int GlobalIndex);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(22)]
	[return: MarshalAs(UnmanagedType.Interface)]
	ICscXFolder GetFolderByGlobalIndex([In] int GlobalIndex);

	[DispId(23)]
	bool EnableAutoRefresh
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(23)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(23)]
		[param: In]
		set;
	}

	[DispId(24)]
	int LongTag
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(24)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(24)]
		[param: In]
		set;
	}

	[DispId(25)]
	ICscXValues XValues
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(25)]
		get;
	}

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(26)]
	void InitFromDirectoryWithTextFiles(
		[In][MarshalAs(UnmanagedType.BStr)] string path,
		[In][MarshalAs(UnmanagedType.BStr)] string FileExtension,
		[In] bool Recursive,
		[In] bool CreateSubFolders);

	/// <summary>
	/// This shares InitFromDirectoryWithTextFiles' parameter layout but has its own DispId, so the
	/// two are separate COM methods, not overloads.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(27)]
	void InitFromDirectoryWithImageFiles(
		[In][MarshalAs(UnmanagedType.BStr)] string path,
		[In][MarshalAs(UnmanagedType.BStr)] string FileExtension,
		[In] bool Recursive,
		[In] bool CreateSubFolders);

	[DispId(28)]
	CscXDocInfoInitMode InitMode
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(28)]
		get;
	}

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(29)]
	void SetSingleDocumentMode([In] bool bNewMode);

	[DispId(30)]
	string ErrorDescription
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(30)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(30)]
		[param: MarshalAs(UnmanagedType.BStr)]
		[param: In]
		set;
	}

	[DispId(31)]
	int NextGlobalDocIndex
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(31)]
		get;
	}

	[DispId(32)]
	ICscDocumentReview DocumentReview
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(32)]
		get;
	}

	[DispId(33)]
	int NextValidationInstance
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(33)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(33)]
		[param: In]
		set;
	}

	/// <summary>
	/// IndexerName only renames the underlying property for reflection and other .NET languages. C#
	/// callers still write folder[folderValidationInstanceId, instanceId], and there is no setter.
	/// </summary>
	[IndexerName("ValidForInstance")]
	[DispId(34)]
	bool this[[In] int FolderValidationInstanceID, [In] int InstanceID]
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(34)]
		get;
	}

	[DispId(35)]
	bool ValidateAllPerformed
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(35)]
		get;
	}

	[DispId(36)]
	bool IsProblem
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(36)]
		get;
	}

	[DispId(37)]
	bool Verified
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(37)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(37)]
		[param: In]
		set;
	}

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(38)]
	int GetNotVerifiedFolderCount();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(39)]
	int GetNotVerifiedDocumentCount();

	[DispId(40)]
	CscInteractiveMode InteractiveMode
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(40)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(40)]
		[param: In]
		set;
	}

	[DispId(41)]
	bool DocumentReviewForceValid
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(41)]
		get;
	}

	/// <summary>
	/// Hidden, so this method is not listed in browsers or IntelliSense of the type library but can
	/// still be called.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(42)]
	[TypeLibFunc(TypeLibFuncFlags.FHidden)]
	void SetDocumentReviewForceValid([In] bool newVal);

	[DispId(43)]
	string DocumentReviewForceValidReason
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(43)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(43)]
		[param: MarshalAs(UnmanagedType.BStr)]
		[param: In]
		set;
	}

	/// <summary>
	/// pXDocInfo must be a COM-visible object, because it is marshalled as an interface pointer
	/// rather than copied.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(44)]
	void MoveDocumentIntoFolder(
		[In][MarshalAs(UnmanagedType.Interface)] ICscXDocInfo pXDocInfo,
		[In] int NewPos);

	/// <summary>
	/// The plural methods set and return a raw uint, while the singular ones take a
	/// CscXFolderAccessPermissions value. The names differ by one letter, so check which DispId a
	/// call binds to.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(45)]
	[TypeLibFunc(TypeLibFuncFlags.FHidden)]
	void SetFolderAccessPermissions([In] uint nNewVal);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(46)]
	[TypeLibFunc(TypeLibFuncFlags.FHidden)]
	void SetFolderAccessPermission([In] CscXFolderAccessPermissions eNewVal);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(47)]
	[TypeLibFunc(TypeLibFuncFlags.FHidden)]
	uint GetFolderAccessPermissions();

	/// <summary>
	/// The enum argument marshals as its underlying integer value.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(48)]
	[TypeLibFunc(TypeLibFuncFlags.FHidden)]
	bool GetFolderAccessPermission([In] CscXFolderAccessPermissions eValToCheck);
}
