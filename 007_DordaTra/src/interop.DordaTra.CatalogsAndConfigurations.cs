/*
 * Declares COM interop bindings for a late-bound automation server, covering a camera, catalogs
 * and their entries, components, configurations with their manager, and cosmetic thread defaults,
 * plus a constants holder and a creatable coclass. Every interface here is marked
 * InterfaceIsIDispatch, so each call is resolved at run time through IDispatch by its DispId
 * rather than by vtable slot; the DispIds must match the server's, while member order and names do
 * not matter. Navigation runs through members typed as object that hand back IDispatch pointers,
 * which callers then use as the next interface, for example ConfigurationManager.Configurations
 * leading to Configuration.Activate. No state is kept on the managed side: every property read or
 * method call goes to the wrapped COM object.
 */
namespace DordaTra
{
	using System.Collections;
	using System.Reflection;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	// Guid: 00028F61-0000-0000-C000-000050001046
	[ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("00028F61-0000-0000-C000-000050001046"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface CameraComponent
	{
		// Properties
		[DispId(1)]
		double FieldOfView { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		/// <summary>
		/// The position axes are read-only here; they change only through SetPosition, which sets
		/// all three coordinates in one call.
		/// </summary>
		[DispId(2)]
		double PositionX { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(3)]
		double PositionY { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(4)]
		double PositionZ { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		/// <summary>
		/// DispId 5 is skipped among the properties because SetPosition uses it; the gaps at 8, 12
		/// and 16 are likewise taken by Zoom, SetLookAtPoint and SetUpDirection.
		/// </summary>
		[DispId(6)]
		object Application { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		/// <summary>
		/// Plain int with no enum, so callers pass the server's numeric codes directly.
		/// </summary>
		[DispId(7)]
		int CameraType { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		/// <summary>
		/// The look-at point is read per axis but written only as a triple through SetLookAtPoint.
		/// </summary>
		[DispId(9)]
		double LookAtPointX { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(10)]
		double LookAtPointY { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(11)]
		double LookAtPointZ { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		/// <summary>
		/// The up direction follows the same pattern and is written through SetUpDirection.
		/// </summary>
		[DispId(13)]
		double UpDirectionX { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(14)]
		double UpDirectionY { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(15)]
		double UpDirectionZ { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(17)]
		double Scale { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		/// <summary>
		/// These members use DispIds from 0x10002 upward, a range apart from the 1 to 17 used by
		/// the camera members above.
		/// </summary>
		[DispId(0x10002)]
		object Shape { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(0x10003)]
		int Type { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		/// <summary>
		/// In C# this is reached as an indexer, but IndexerName exposes it to COM under the name
		/// Variable; both keys go across as VARIANTs and the value travels as an IDispatch pointer.
		/// </summary>
		[DispId(0x10004), IndexerName("Variable")]
		object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index] { [return: MarshalAs(UnmanagedType.IDispatch)] [DispId(0x10004), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] get; [param: MarshalAs(UnmanagedType.IDispatch)] [DispId(0x10004), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] set; }

		// Methods
		[DispId(5), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		void SetPosition(double X, double Y, double Z);
		/// <summary>
		/// Zoom takes a single angle argument, while FieldOfView can also be read or assigned
		/// directly.
		/// </summary>
		[DispId(8), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		void Zoom(double Angle);
		[DispId(12), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		void SetLookAtPoint(double X, double Y, double Z);
		[DispId(0x10), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		void SetUpDirection(double X, double Y, double Z);
	}

	// Guid: 00028F3B-0000-0000-C000-000000000046
	[ComImport, Guid("00028F3B-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
	public interface CatalogEntries
	{
		// Properties
		[DispId(1)]
		int Count { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		/// <summary>
		/// The element count reported by the server at the time of each read.
		/// </summary>
		[DispId(2)]
		object Application { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		/// <summary>
		/// Returned as a bare object, so reaching the owner's members needs a cast or late binding.
		/// </summary>
		[DispId(3)]
		object Parent { [MethodImpl(MethodImplOptions.InternalCall)] get; }

		// Methods
		[DispId(4), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		object Item(int Index);
		/// <summary>
		/// Item takes a plain int, while Remove takes a VARIANT, so the two calls accept
		/// differently typed keys.
		/// </summary>
		[DispId(5), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		void Remove([MarshalAs(UnmanagedType.Struct)] object Index);
		/// <summary>
		/// The entry goes in as an IDispatch pointer, and the server returns a new IDispatch object
		/// to the caller.
		/// </summary>
		[DispId(6), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		object Add([MarshalAs(UnmanagedType.IDispatch)] object entry);
	}

	// Guid: 0002C5F1-0000-0000-C000-000000000046
	[ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("0002C5F1-0000-0000-C000-000000000046")]
	public interface CatalogEntry
	{
		// Properties
		[DispId(1)]
		object Application { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		/// <summary>
		/// The entry's position as reported by the server.
		/// </summary>
		[DispId(2)]
		int Index { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(3)]
		object Parent { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		/// <summary>
		/// Gives the object this entry refers to as an untyped object.
		/// </summary>
		[DispId(4)]
		object Object { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		/// <summary>
		/// Label is the only member of this interface that can be written.
		/// </summary>
		[DispId(5)]
		string Label { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }

		// Methods
		[DispId(6), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		void LoadIcon([MarshalAs(UnmanagedType.BStr)] string filename, [MarshalAs(UnmanagedType.Struct)] object Index);
		/// <summary>
		/// Both file names are marshalled as BSTRs, and iconSize is passed as a VARIANT, so any
		/// boxed value can be supplied.
		/// </summary>
		[DispId(7), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		void LoadIconImage([MarshalAs(UnmanagedType.BStr)] string imageFilename, [MarshalAs(UnmanagedType.BStr)] string maskFilename, [MarshalAs(UnmanagedType.Struct)] object iconSize);
	}

	// Guid: 00028F10-0000-1000-C000-000000000046
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("00028F10-0000-1000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FDispatchable), ComImport] public interface Catalogs
	{
		// Properties
		[DispId(1)]
		object Application { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		/// <summary>
		/// Catalogs exposes no Parent member, unlike CatalogEntries and Components.
		/// </summary>
		[DispId(2)]
		int Count { [MethodImpl(MethodImplOptions.InternalCall)] get; }

		// Methods
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(3)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		object Add([MarshalAs(UnmanagedType.Struct)] object filename);
		/// <summary>
		/// All three arguments are VARIANTs, so each can carry any boxed value the server accepts.
		/// </summary>
		[DispId(4), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		void Remove([MarshalAs(UnmanagedType.Struct)] object catalog, [MarshalAs(UnmanagedType.Struct)] object save, [MarshalAs(UnmanagedType.Struct)] object filename);
		/// <summary>
		/// Unlike CatalogEntries.Item, the index here is a VARIANT rather than an int.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(5)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		object Item([MarshalAs(UnmanagedType.Struct)] object Index);
	}

	// Guid: 0002C539-0000-0000-C000-000000000046
	[ComImport, Guid("0002C539-0000-0000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface Components
	{
		// Properties
		[DispId(1)]
		object Application { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		/// <summary>
		/// Count and Item together allow indexed walks over the collection, since Components has no
		/// enumerator.
		/// </summary>
		[DispId(2)]
		int Count { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(3)]
		object Parent { [MethodImpl(MethodImplOptions.InternalCall)] get; }

		// Methods
		[DispId(4), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		object Add();
		/// <summary>
		/// Add takes no arguments; the server creates the component and returns it as an IDispatch
		/// pointer.
		/// </summary>
		[DispId(5), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		object Item(int Index);
		/// <summary>
		/// The component to remove is passed as a VARIANT, not as a typed interface.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(6)]
		void Remove([MarshalAs(UnmanagedType.Struct)] object component);
	}

	// Guid: 3DE05035-922D-11CF-AC2E-00A024581E5C
	[ComImport, Guid("3DE05035-922D-11CF-AC2E-00A024581E5C"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)] public interface Configuration
	{
		// Properties
		[DispId(1)]
		object Application { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
		/// <summary>
		/// The name arrives as a BSTR and is turned into a managed string.
		/// </summary>
		[DispId(2)]
		string Name { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [return: MarshalAs(UnmanagedType.BStr)] get; }

		// Methods
		[DispId(3), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		void Activate();
	}

	// Guid: 3DE05019-922D-11CF-AC2E-00A024581E5C
	[ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("3DE05019-922D-11CF-AC2E-00A024581E5C"), TypeLibType(TypeLibTypeFlags.FDispatchable)]
	public interface ConfigurationManager
	{
		// Properties
		[DispId(1)]
		object Application { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
		/// <summary>
		/// All three configuration getters return IDispatch pointers typed as object, so callers
		/// must cast them to the interfaces they need.
		/// </summary>
		[DispId(2)]
		object ActiveConfiguration { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
		[DispId(3)]
		object DefaultConfiguration { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
		/// <summary>
		/// Gives the collection that callers can treat as Configurations to list or add entries.
		/// </summary>
		[DispId(4)]
		object Configurations { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

		// Methods
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(5)]
		void UpdateAllConfigurations();
	}

	// Guid: 3DE05037-922D-11CF-AC2E-00A024581E5C
	[ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("3DE05037-922D-11CF-AC2E-00A024581E5C"), DefaultMember("Item"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface Configurations : IEnumerable
	{
		// Properties
		[DispId(1)]
		object Application { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
		/// <summary>
		/// Count and the DispId 0 Item allow an indexed loop as an alternative to foreach.
		/// </summary>
		[DispId(2)]
		int Count { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] get; }

		// Methods
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(3)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		object Add([MarshalAs(UnmanagedType.BStr), In] string Name, [In] bool DefaultSuppressed, [In] bool StorePosition, [In] bool StoreIShape);
		/// <summary>
		/// DispId 0 is the dispatch default member, which matches DefaultMember("Item") on the
		/// interface, so late-bound callers can index the collection directly.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		object Item([In] int Index);
		/// <summary>
		/// DispId -4 is the standard new-enum member; the custom marshaler turns the server's
		/// IEnumVARIANT into a managed IEnumerator, which is what makes foreach over Configurations
		/// work.
		/// </summary>
		[DispId(-4), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), TypeLibFunc(TypeLibFuncFlags.FNonBrowsable)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		IEnumerator GetEnumerator();
	}

	// Guid: 00028F61-0000-0000-C010-000000000000
	[Guid("00028F61-0000-0000-C010-000000000000")]
	public abstract class Constants
	{
		// Fields
		[MarshalAs(UnmanagedType.LPStr)]
		public const string triApp = "DalraRel.Application";
		/// <summary>
		/// The f suffix makes this a single-precision literal that is widened to double, so its
		/// value equals Math.PI only to about seven significant digits.
		/// </summary>
		public const double triPI = 3.1415927f;
		/// <summary>
		/// Class identifier strings are kept in registry GUID form with braces; as const values
		/// they are copied into calling code at compile time.
		/// </summary>
		[MarshalAs(UnmanagedType.LPStr)]
		public const string triClassIDCustomProperties = "{3DE10049-922D-11CF-AC2E-00A024581E5C}";
		/// <summary>
		/// This is a second class identifier in the same braced format.
		/// </summary>
		[MarshalAs(UnmanagedType.LPStr)]
		public const string triClassIDBOMProperties = "{3DE1004A-922D-11CF-AC2E-00A024581E5C}";
	}

	// Guid: 3DE0500E-922D-11CF-AC2E-00A024581E5C
	[ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("3DE0500E-922D-11CF-AC2E-00A024581E5C"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface CosmeticThreadDefault
	{
		// Properties
		[DispId(1)]
		object HiddenStyle { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [param: MarshalAs(UnmanagedType.IDispatch), In] set; }
		/// <summary>
		/// The style properties take and return IDispatch objects, while the matching lists below
		/// are read-only.
		/// </summary>
		[DispId(2)]
		object SolidStyle { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [param: MarshalAs(UnmanagedType.IDispatch), In] set; }
		/// <summary>
		/// This list is returned as a string array and has no setter.
		/// </summary>
		[DispId(3)]
		string[] SolidStyleList { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] get; }
		[DispId(4)]
		string[] HiddenStyleList { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] get; }
		/// <summary>
		/// An enum property crosses the interop boundary as its underlying integer value.
		/// </summary>
		[DispId(5)]
		EyeCTThreadType ThreadType { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [param: In] set; }
		/// <summary>
		/// With no MarshalAs attribute, this bool uses the default COM marshalling as a
		/// VARIANT_BOOL.
		/// </summary>
		[DispId(6)]
		bool ThreadRunout { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [param: In] set; }
	}

	// Guid: 3DE1009F-922D-11CF-AC2E-00A024581E5C
	[ClassInterface(ClassInterfaceType.None), ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("3DE1009F-922D-11CF-AC2E-00A024581E5C")]
	public class CrossSectionDataClass : IXSectionData, CrossSectionData
	{
		// Methods
		[DispId(15), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern bool ComputeCrossSectionProps([MarshalAs(UnmanagedType.IDispatch)] object SurfaceShape);
	}
}
