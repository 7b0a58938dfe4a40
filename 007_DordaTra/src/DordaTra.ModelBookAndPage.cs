/*
 * Declares COM interop definitions for a late-bound automation object model: five dispatch-only
 * interfaces and two creatable classes. Each interface is marked InterfaceIsIDispatch, so every
 * member call goes through IDispatch::Invoke using that member's DispId rather than a vtable slot.
 * Member order therefore does not matter, but each DispId must match the one the server expects.
 * Object parameters marked Struct travel as VARIANTs, strings as BSTRs, and results marked
 * IDispatch come back as runtime-callable wrappers. No member has a managed body; the runtime's
 * interop layer carries out every call.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace DordaTra
{
    #region "LoftComponent"
    /// <summary>
    /// Uses the same member names as OleObjectComponent (Application, Shape, Type, Variable) under
    /// a different DispId range, so the two interfaces cannot be assumed to share dispatch
    /// identifiers.
    /// </summary>
    [ComImport][Guid("00028F61-0000-0000-C000-000000000146")][InterfaceType(ComInterfaceType.InterfaceIsIDispatch)][TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface LoftComponent
    {
        /// <summary>
        /// Returned as a plain object with no IDispatch marshaling hint, so the caller receives
        /// whatever the server put in the result VARIANT.
        /// </summary>
        [DispId(131073)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall)][DispId(131073)]
        get; }
        [DispId(131074)]
        object Shape { [MethodImpl(MethodImplOptions.InternalCall)][DispId(131074)]
        get; }
        [DispId(131075)]
        int Type { [MethodImpl(MethodImplOptions.InternalCall)][DispId(131075)]
        get; }
        /// <summary>
        /// COM sees this indexer as a parameterized property named Variable. Both keys are
        /// VARIANTs, so any boxed value can be passed.
        /// </summary>
        [IndexerName("Variable")][DispId(131076)]
        object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index]
        {
        // The getter's result is marshaled as IDispatch.
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.IDispatch)][DispId(131076)]
        get;
        // The param target applies to the assigned value, so the setter sends that value as
        // IDispatch.
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(131076)][param: MarshalAs(UnmanagedType.IDispatch)]
        set;
        }
        /// <summary>
        /// Unlike the indexer, it takes a plain int index; the server's result comes back as an
        /// IDispatch wrapper.
        /// </summary>
        [DispId(1)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        object InsertSection(int Index);
    }
    #endregion
    #region "ModelBookClass"
    /// <summary>
    /// ComImport with FCanCreate means `new ModelBookClass()` asks COM to create the class
    /// identified by this Guid. ClassInterfaceType.None generates no class interface, so COM
    /// reaches it only through the implemented interfaces. ComSourceInterfaces names the event
    /// source in a double-null-terminated string.
    /// </summary>
    [ComImport][Guid("3DE05009-922D-11CF-AC2E-00A024581E5C")][ClassInterface(ClassInterfaceType.None)][ComSourceInterfaces("DordaTra.DModelBookEvents\0\0")][TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class ModelBookClass : IModelBookDispatch, ModelBook, DModelBookEvents_Event
    {
        /// <summary>
        /// Declared virtual extern with InternalCall, so the interop layer supplies the body. The
        /// DispId must match the server's numbering for this member.
        /// </summary>
        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void save();
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SaveAs([MarshalAs(UnmanagedType.BStr)][In] string szNewFileName);
        /// <summary>
        /// filename is marshaled as a BSTR whatever saveChanges holds, and a null string arrives as
        /// a null BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(8)]
        public virtual extern void Close([In] bool saveChanges, [MarshalAs(UnmanagedType.BStr)][In] string filename);
    }
    #endregion
    #region "ModelBooks"
    /// <summary>
    /// A dispatch collection with a read-only Count, an int-indexed Item, and Add and Remove
    /// methods whose arguments are all VARIANTs.
    /// </summary>
    [ComImport][Guid("00028F09-0000-0000-C000-000000000046")][InterfaceType(ComInterfaceType.InterfaceIsIDispatch)][TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface ModelBooks
    {
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1)]
        get; }
        [DispId(2)]
        int Count { [MethodImpl(MethodImplOptions.InternalCall)][DispId(2)]
        get; }
        /// <summary>
        /// Both arguments are boxed into VARIANTs, so their runtime types are decided by the
        /// caller. The result is the server's IDispatch.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Add([MarshalAs(UnmanagedType.Struct)] object filename, [MarshalAs(UnmanagedType.Struct)] object ForTemplate);
        /// <summary>
        /// Item accepts only an int, so this declaration offers no lookup by any other key type.
        /// </summary>
        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Item(int Index);
        /// <summary>
        /// Returns nothing; all three VARIANT arguments are passed through to the server as given.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        void Remove([MarshalAs(UnmanagedType.Struct)] object ModelBook, [MarshalAs(UnmanagedType.Struct)] object save, [MarshalAs(UnmanagedType.Struct)] object filename);
    }
    #endregion
    #region "MotionEffect"
    /// <summary>
    /// Most scalar members are read-write properties whose getter and setter share one DispId.
    /// IDispatch tells them apart by the property-get versus property-put invoke flag. Application
    /// and NumberOfKeys are read-only.
    /// </summary>
    [ComImport][Guid("8DE8F1E0-186D-11D0-8879-00A02476FC4A")][InterfaceType(ComInterfaceType.InterfaceIsIDispatch)][TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface MotionEffect
    {
        /// <summary>
        /// Read-write int property; get and put both use DispId 1.
        /// </summary>
        [DispId(1)]
        int CurrentKey { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1)]
        get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1)]
        set; }
        [DispId(2)]
        object Application { [DispId(2)][MethodImpl(MethodImplOptions.InternalCall)]
        get; }
        [DispId(3)]
        int NumberOfKeys { [DispId(3)][MethodImpl(MethodImplOptions.InternalCall)]
        get; }
        [DispId(4)]
        int InterpolationType { [MethodImpl(MethodImplOptions.InternalCall)][DispId(4)]
        get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(4)]
        set; }
        [DispId(5)]
        int UpType { [DispId(5)][MethodImpl(MethodImplOptions.InternalCall)]
        get; [DispId(5)][MethodImpl(MethodImplOptions.InternalCall)]
        set; }
        [DispId(6)]
        int OrientationType { [MethodImpl(MethodImplOptions.InternalCall)][DispId(6)]
        get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(6)]
        set; }
        [DispId(7)]
        double PanAngle { [DispId(7)][MethodImpl(MethodImplOptions.InternalCall)]
        get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(7)]
        set; }
        [DispId(8)]
        double TiltAngle { [DispId(8)][MethodImpl(MethodImplOptions.InternalCall)]
        get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(8)]
        set; }
        [DispId(9)]
        double RollAngle { [DispId(9)][MethodImpl(MethodImplOptions.InternalCall)]
        get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(9)]
        set; }
        [DispId(10)]
        double ScaleFactor { [DispId(10)][MethodImpl(MethodImplOptions.InternalCall)]
        get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(10)]
        set; }
        [DispId(11)]
        double KeyTime { [DispId(11)][MethodImpl(MethodImplOptions.InternalCall)]
        get; [DispId(11)][MethodImpl(MethodImplOptions.InternalCall)]
        set; }
        /// <summary>
        /// This and the three methods after it each take three VARIANTs and return a VARIANT.
        /// Inputs are boxed, and the result has whatever type the server stored.
        /// </summary>
        [DispId(12)][return: MarshalAs(UnmanagedType.Struct)][MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        object ObjectOrigin([MarshalAs(UnmanagedType.Struct)] object X, [MarshalAs(UnmanagedType.Struct)] object Y, [MarshalAs(UnmanagedType.Struct)] object Z);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(13)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object UpVector([MarshalAs(UnmanagedType.Struct)] object v1, [MarshalAs(UnmanagedType.Struct)] object v2, [MarshalAs(UnmanagedType.Struct)] object v3);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(14)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Orientation([MarshalAs(UnmanagedType.Struct)] object X, [MarshalAs(UnmanagedType.Struct)] object Y, [MarshalAs(UnmanagedType.Struct)] object Z);
        [DispId(15)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        object Position([MarshalAs(UnmanagedType.Struct)] object X, [MarshalAs(UnmanagedType.Struct)] object Y, [MarshalAs(UnmanagedType.Struct)] object Z);
        /// <summary>
        /// Takes no arguments and returns nothing, so any effect is visible only through the other
        /// members.
        /// </summary>
        [DispId(16)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void InsertKey();
        /// <summary>
        /// Unlike the four VARIANT methods above, this takes plain doubles, which are sent as VT_R8
        /// values.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(17)]
        void ExtendPathToPosition(double X, double Y, double Z);
    }
    #endregion
    #region "OleObjectComponent"
    /// <summary>
    /// Adds OleType, Object, Activate and Verb to the Application, Shape, Type and Variable members
    /// that LoftComponent also declares.
    /// </summary>
    [ComImport][Guid("00028F61-0000-0000-C010-000000000046")][InterfaceType(ComInterfaceType.InterfaceIsIDispatch)][TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface OleObjectComponent
    {
        [DispId(65537)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall)][DispId(65537)]
        get; }
        [DispId(65538)]
        object Shape { [MethodImpl(MethodImplOptions.InternalCall)][DispId(65538)]
        get; }
        [DispId(65539)]
        int Type { [DispId(65539)][MethodImpl(MethodImplOptions.InternalCall)]
        get; }
        [DispId(1)]
        int OleType { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1)]
        get; }
        /// <summary>
        /// Typed as plain object without an IDispatch hint, so the returned VARIANT is unwrapped
        /// as-is.
        /// </summary>
        [DispId(2)]
        object Object { [DispId(2)][MethodImpl(MethodImplOptions.InternalCall)]
        get; }
        /// <summary>
        /// Same two-VARIANT Variable indexer as LoftComponent, but under DispId 65540.
        /// </summary>
        [IndexerName("Variable")][DispId(65540)]
        object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index]
        {
        [return: MarshalAs(UnmanagedType.IDispatch)][DispId(65540)][MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        get;
        [param: MarshalAs(UnmanagedType.IDispatch)][DispId(65540)][MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        set;
        }
        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Activate();
        /// <summary>
        /// The parameter shares its name with the method, which C# allows; the int is passed
        /// straight through.
        /// </summary>
        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Verb(int Verb);
    }
    #endregion
    #region "Outline"
    [ComImport][Guid("6F8632A2-9774-11CF-B2F0-0020AFD83F7D")][TypeLibType(TypeLibTypeFlags.FDispatchable)][InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface Outline
    {
        /// <summary>
        /// Read-only count of vertices; the Vertex indexer and get_VertexType are both keyed by an
        /// int index.
        /// </summary>
        [DispId(1)]
        int NumberOfVertices { [DispId(1)][MethodImpl(MethodImplOptions.InternalCall)]
        get; }
        [DispId(4)]
        object Application { [DispId(4)][MethodImpl(MethodImplOptions.InternalCall)]
        get; }
        [DispId(5)]
        object Parent { [MethodImpl(MethodImplOptions.InternalCall)][DispId(5)]
        get; }
        /// <summary>
        /// Combines an int index, a bool sent through IDispatch as VARIANT_BOOL, and a VARIANT
        /// argument.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void AddVertex(int Index, bool Type, [MarshalAs(UnmanagedType.Struct)] object last);
        /// <summary>
        /// Takes no arguments; only the outline on which it is called is involved.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Close();
        /// <summary>
        /// Becomes a read-only parameterized property named Vertex that returns an int for each
        /// index.
        /// </summary>
        [DispId(6)]
        [IndexerName("Vertex")]
        int this[int Index] { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(6)]
        get; }
        /// <summary>
        /// Declared as a SpecialName method because C# cannot declare a named property that takes
        /// an index, so callers invoke get_VertexType directly.
        /// </summary>
        [SpecialName]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(7)]
        bool get_VertexType(int Index);
    }
    #endregion
    #region "PageClass"
    /// <summary>
    /// Created through COM the same way as ModelBookClass. With no class interface, clients reach
    /// it through IPageDispatch, Page and the event interface.
    /// </summary>
    [ComImport][Guid("3DE05005-922D-11CF-AC2E-00A024581E5C")][ClassInterface(ClassInterfaceType.None)][ComSourceInterfaces("DordaTra.DPageEvents\0\0")][TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class PageClass : IPageDispatch, Page, DPageEvents_Event
    {
        /// <summary>
        /// Virtual extern with no arguments; the interop layer dispatches it with DispId 7.
        /// </summary>
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Update();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(10)]
        public virtual extern void save();
        [DispId(11)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SaveAs([MarshalAs(UnmanagedType.BStr)][In] string szNewFileName);
        /// <summary>
        /// get_Units and set_Units share DispId 15 and form one parameterized property keyed by an
        /// int Type. They are split into SpecialName methods because C# has no indexed named
        /// properties. UnitsAbbreviation (16), UnitsScale (17) and UnitsEx (27) follow the same
        /// pattern.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [SpecialName]
        [DispId(15)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern string get_Units([In] int Type);
        [SpecialName]
        [DispId(15)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_Units([In] int Type, [MarshalAs(UnmanagedType.BStr)][In] string pszUnits);
        [SpecialName]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(16)]
        public virtual extern string get_UnitsAbbreviation([In] int Type);
        [SpecialName]
        [DispId(16)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_UnitsAbbreviation([In] int Type, [MarshalAs(UnmanagedType.BStr)][In] string pszAbbrev);
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(17)]
        public virtual extern double get_UnitsScale([In] int Type);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(17)]
        [SpecialName]
        public virtual extern void set_UnitsScale([In] int Type, [In] double pScale);
        /// <summary>
        /// FHidden hides this method from type-library browsers, but it can still be called through
        /// DispId 26.
        /// </summary>
        [DispId(26)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void UpdateDisplay();
        [SpecialName]
        [DispId(27)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern EyeUnits get_UnitsEx([In] int Type);
        [SpecialName]
        [DispId(27)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_UnitsEx([In] int Type, [In] EyeUnits pUnit);
        /// <summary>
        /// The transaction object comes back as an IDispatch wrapper, typed here only as object.
        /// </summary>
        [DispId(30)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern object CreateUndoTransaction();
        [DispId(33)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ClearSelectedItems();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(34)]
        public virtual extern void SelectAllItems();
        /// <summary>
        /// The item is sent as a VARIANT; the EyeSelectActionType enum goes as its underlying
        /// integer value.
        /// </summary>
        [DispId(35)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SelectItem([MarshalAs(UnmanagedType.Struct)] [In] object Item, [In] EyeSelectActionType Action);
        /// <summary>
        /// The file name is a BSTR and AsLink is a bool; the server's result comes back as
        /// IDispatch.
        /// </summary>
        [DispId(36)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern object ImportFile([MarshalAs(UnmanagedType.BStr)][In] string filename, [In] bool AsLink);
        /// <summary>
        /// Unlike SaveAs, it returns a bool result and takes an EyeLinkBehavior enum value.
        /// </summary>
        [DispId(45)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool SaveAsEx([MarshalAs(UnmanagedType.BStr)][In] string szNewFileName, [In] EyeLinkBehavior Behavior);
        /// <summary>
        /// TShape2 and pArrayIntersect are marked Optional. pArrayIntersect is an out VARIANT that
        /// the server fills, separate from the bool return value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(46)]
        public virtual extern bool CheckInterference([MarshalAs(UnmanagedType.Struct)] [In] object TShape1, [In][Optional][MarshalAs(UnmanagedType.Struct)] object TShape2, [Optional][MarshalAs(UnmanagedType.Struct)] out object pArrayIntersect);
        /// <summary>
        /// The tool is sent as a raw IUnknown rather than IDispatch, so the parameter accepts any
        /// COM object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(47)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object RunTool([MarshalAs(UnmanagedType.IUnknown)][In] object piExternalTool, [In] int Argument);
        /// <summary>
        /// Takes no arguments.
        /// </summary>
        [DispId(48)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void EndTool();
        /// <summary>
        /// Takes the same arguments as SaveAsEx plus the vbForceOverwriteLinks flag, and returns a
        /// bool.
        /// </summary>
        [DispId(49)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool SaveAsEx2([MarshalAs(UnmanagedType.BStr)][In] string szNewFileName, [In] EyeLinkBehavior Behavior, [In] bool vbForceOverwriteLinks);
    }
    #endregion
}
