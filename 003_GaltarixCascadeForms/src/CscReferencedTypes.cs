/*
 * Declares empty COM interfaces, each bound to an engine interface by its Guid, so that the other
 * declarations can name these objects as parameters and results. They declare no members, so
 * nothing can be called through them, and they only pass between engine calls.
 */
namespace Galtarix.Cascade.Forms
{
	using System.Runtime.InteropServices;

	// Engine objects that the declarations here pass along but whose members nobody calls.
	[ComImport]
	[TypeLibType(4288)]
	[Guid("77BD22CE-3A71-45DD-AACB-56900EBACEA4")]
	public interface ICscImage
	{
	}

	[ComImport]
	[TypeLibType(4288)]
	[Guid("97DDC052-AC81-4E59-A6D7-37225AE1FB26")]
	public interface ICscXDocument
	{
	}

	[ComImport]
	[TypeLibType(4288)]
	[Guid("21BE5152-6EB4-479D-9CCB-5BFA36EAB874")]
	public interface CscLineInfo
	{
	}

	[ComImport]
	[TypeLibType(4288)]
	[Guid("6C4951E0-4BDB-49BC-A35E-1C9DE479D352")]
	public interface CscFieldInfo
	{
	}

	[ComImport]
	[TypeLibType(4288)]
	[Guid("41D55AAC-A812-4DFA-AAE9-4C709AC0B705")]
	public interface CscSolidBlackBoxInfo
	{
	}

	[ComImport]
	[TypeLibType(4288)]
	[Guid("BA36F7D0-F606-4839-9829-DABE45F0A46C")]
	public interface ICscXFolderFields
	{
	}

	[ComImport]
	[TypeLibType(4288)]
	[Guid("3AFAD86E-CA92-4CFF-9DE6-C874674845E0")]
	public interface ICscXFolders
	{
	}

	[ComImport]
	[TypeLibType(4288)]
	[Guid("AD011883-B20C-45A5-8F61-80760DFAFF03")]
	public interface ICscXDocInfos
	{
	}

	[ComImport]
	[TypeLibType(4288)]
	[Guid("F0151F1A-2EE0-4B93-B0AB-FDB45FFA82F6")]
	public interface ICscXDocInfo
	{
	}

	[ComImport]
	[TypeLibType(4288)]
	[Guid("2C532782-1FAB-4C6C-80D7-A8CD99D1860F")]
	public interface ICscXValues
	{
	}

	[ComImport]
	[TypeLibType(4288)]
	[Guid("539257D3-46B1-4ECE-8391-013E7B3C4AE3")]
	public interface ICscDocumentReview
	{
	}
}
