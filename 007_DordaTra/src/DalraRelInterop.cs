#pragma warning disable 1591

namespace DordaTra
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Vertices is imported, not implemented here. ComImport makes the runtime wrap a server object
    /// in a runtime-callable wrapper, and the Guid is the interface id used when that object is
    /// queried. Because the interface is dispatch-only, moving members around changes nothing; only
    /// the DispId values bind each call.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("14207922-9F7B-11CF-B2F0-0020AFD83F7D")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    public interface Vertices
    {
        /// <summary>
        /// Count carries DispId 1 on the property and on its getter. Each read is a fresh IDispatch
        /// call rather than a cached value, so a loop that tests Count on every pass calls into the
        /// server on every pass.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        int Count
        {
            [System.Runtime.InteropServices.DispIdAttribute(1)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>Application which created the COM Simple Model Interface.</summary>
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        object Application
        {
            // Application and Parent come back as plain object. The caller must cast them to a
            // known interface or use late binding before using them, and a wrong cast fails at run
            // time, not at compile time.
            [System.Runtime.InteropServices.DispIdAttribute(2)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>Reference to the immediate parent.</summary>
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        object Parent
        {
            [System.Runtime.InteropServices.DispIdAttribute(3)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// Add takes six doubles (X, Y, Z, nX, nY, nZ) by value. u and v are marshalled as
        /// VARIANTs, so any value convertible to a VARIANT may be passed; a null reference becomes
        /// an empty VARIANT. The int it returns is set by the server.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int Add(double X, double Y, double Z, double nX, double nY, double nZ, [MarshalAs(UnmanagedType.Struct)] object u, [MarshalAs(UnmanagedType.Struct)] object v);
        
        /// <param name="Index">Passes the 1 based index into the Vertices  collection to return the Vertex at that location.  A negative or 0 index will return the first Vertex,  and an index
        /// past the last element of the collection will  return the last Vertex in the collection. 
        /// NOTE:  If you specify an index which is greater than the  number of Vertices in the collection, the
        /// last element  in the collection will be returned and no error will be  generated.</param>
        /// <returns>Returns the Vertex as an  object, based on the Index parameter.  This object will normally be  cast to the appropriate type by your code.</returns>
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Item(int Index);
    }
    
    /// <summary>Used to access the ViewComponent object for a  particular IDW view entity.  Generally, a ViewComponent  children is found in the view's Children collection (its  name is usually the same as the view prefixed by ">").</summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("3DE05020-922D-11CF-AC2E-00A024581E5C")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    public interface ViewComponent
    {
        /// <summary>Application which created the Drawing.</summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x10001)]
        object Application
        {
            // The ids 0x10001, 0x10002 and 0x10003 (65537 to 65539) sit in a separate range above
            // this interface's own ids 1 to 13. Each must match the server exactly, because with
            // DispId given the wrapper dispatches by number, not by member name.
            [System.Runtime.InteropServices.DispIdAttribute(0x10001)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>The Drawing as an  object, used to handle all aspects of the Drawing.  This object will normally be  cast to the appropriate type by your code.</summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x10002)]
        object Shape
        {
            // Shape is typed object. Callers must cast it before use, and a cast to an interface
            // the server object does not support fails at run time.
            [System.Runtime.InteropServices.DispIdAttribute(0x10002)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>Tells you the type of ShapeComponent you  have.  This should always be 99 in the current version.</summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x10003)]
        int Type
        {
            // Type declares only a getter, so assigning to it is a compile-time error.
            [System.Runtime.InteropServices.DispIdAttribute(0x10003)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// Name is read-write. Both accessors carry DispId 1, so the getter and setter map onto the
        /// same dispatch member as its property-get and property-put.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        string Name
        {
            [System.Runtime.InteropServices.DispIdAttribute(1)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// Scale is a double sent by value. The interface sets no range on it, so any limits on
        /// accepted values are enforced only by the server.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        double Scale
        {
            [System.Runtime.InteropServices.DispIdAttribute(2)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(2)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// bool members go over COM as VARIANT_BOOL, the default for bool in COM interfaces, so
        /// true and false reach the server as -1 and 0.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        bool ShadedRendering
        {
            [System.Runtime.InteropServices.DispIdAttribute(3)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(3)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// ViewType uses the EyeViewTypes enum, which goes over COM as its integral value. A cast
        /// integer outside the enum's named members still compiles and is sent unchanged.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        EyeViewTypes ViewType
        {
            [System.Runtime.InteropServices.DispIdAttribute(5)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(5)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// These show flags share names with those in ViewsDefault but not their ids:
        /// ShowVisibleEdges is DispId 11 here and 1 there, and ShowFrameBorder is 6 here and 4
        /// there. When a member is copied between the two interfaces, its DispId must not be copied
        /// with it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        bool ShowFrameBorder
        {
            [System.Runtime.InteropServices.DispIdAttribute(6)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(6)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        bool ShowFrameName
        {
            [System.Runtime.InteropServices.DispIdAttribute(7)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(7)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        bool ShowFrameScale
        {
            [System.Runtime.InteropServices.DispIdAttribute(8)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(8)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        bool ShowHatchedRegions
        {
            [System.Runtime.InteropServices.DispIdAttribute(9)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(9)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        bool ShowHiddenEdges
        {
            [System.Runtime.InteropServices.DispIdAttribute(10)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(10)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        bool ShowVisibleEdges
        {
            [System.Runtime.InteropServices.DispIdAttribute(11)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(11)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// Page declares only a getter and returns an untyped object for the caller to cast.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(13)]
        object Page
        {
            [System.Runtime.InteropServices.DispIdAttribute(13)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>Used to get a particular variable interface to which help you create and populate by ID's.  Each variable is represented by an integer (it is not an expression  type variable at this time). Variables with values &gt;0 are user  defined. Variables with values &lt;0 are system defined variables.  Please see the SysVariables enum definition for available negative #'s.</summary>
        /// <param name="Index">Pass the 1 based index into the  variable collection to return the particular variable object.  The index corresponds to  the variable id number and variables may be  created and updated by accessing them by  index.  The property returns  the variable interface which contains information about the  variable(IEyeVariable) 
        /// Please see the IEyeVariable interface for the variable information.</param>
        /// <returns>Returns the variable interface.</returns>
        [System.Runtime.CompilerServices.IndexerNameAttribute("Variable")]
        [System.Runtime.InteropServices.DispIdAttribute(65540)]
        object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index]
        {
            // DispId 65540 is 0x10004, continuing the 0x10001 to 0x10003 range used above. Both
            // Type and Index are marshalled as VARIANTs, so integers, strings or null may be
            // passed, and the result comes back as an IDispatch reference typed object.
            // IndexerName gives the member the name Variable in metadata, while C# callers still
            // write this[type, index].
            [System.Runtime.InteropServices.DispIdAttribute(65540)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            get;
            // The assigned value is marshalled as an IDispatch pointer, so it must be an object
            // that the marshaller can expose through IDispatch. The same DispId as the getter
            // makes this the property-put of that member.
            [System.Runtime.InteropServices.DispIdAttribute(65540)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: MarshalAs(UnmanagedType.IDispatch)]
            set;
        }
        
        /// <summary>
        /// Update and FitGeometry use DispIds 4 and 12, which fill the gaps left in the property
        /// ids 1 to 13. LinkToScene goes to the server as a VARIANT by reference, marked In and
        /// Optional. Because of In, changes the server makes to that VARIANT are not copied back
        /// into the caller's variable.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Update([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Optional()] [MarshalAs(UnmanagedType.Struct)] ref object LinkToScene);
        
        /// <summary>
        /// FitGeometry takes no arguments and returns nothing, so its only effects are whatever the
        /// server applies to the view.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(12)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void FitGeometry();
    }
    
    
    /// <summary>
    /// Every member of ViewsDefault is a read-write property with DispIds running 1 to 12 without
    /// gaps. Each setter marks its value In, so values are marshalled only toward the server.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("3DE05010-922D-11CF-AC2E-00A024581E5C")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    public interface ViewsDefault
    {
        /// <summary>
        /// Unlike the ViewComponent properties, every accessor here also carries PreserveSig
        /// alongside InternalCall. The getter and setter of each property share a single DispId.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        bool ShowVisibleEdges
        {
            [System.Runtime.InteropServices.DispIdAttribute(1)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        bool ShowHiddenEdges
        {
            [System.Runtime.InteropServices.DispIdAttribute(2)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(2)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        bool ShowHatchedRegions
        {
            [System.Runtime.InteropServices.DispIdAttribute(3)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(3)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        bool ShowFrameBorder
        {
            [System.Runtime.InteropServices.DispIdAttribute(4)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(4)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        bool ShowFrameName
        {
            [System.Runtime.InteropServices.DispIdAttribute(5)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(5)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        bool ShowFrameScale
        {
            [System.Runtime.InteropServices.DispIdAttribute(6)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(6)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
        
        /// <summary>Use this property to get the scale of view;  Undefined for architectural and village view scale type</summary>
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        double Scale
        {
            // The wrapper does not link Scale and ScaleType. Setting either one sends only that
            // DispId, so the two can be assigned in any order and the wrapper never checks that
            // they are consistent with each other.
            [System.Runtime.InteropServices.DispIdAttribute(7)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(7)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
        
        /// <summary>
        /// ScaleType uses the EyeVScaleType enum, which goes over COM as its integral value; the
        /// wrapper does not range-check it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        EyeVScaleType ScaleType
        {
            [System.Runtime.InteropServices.DispIdAttribute(8)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(8)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
        
        /// <summary>
        /// SectionLabel, AuxLabel and DetailLabel are marshalled as BSTR in both directions. On
        /// set, a null string becomes a null BSTR; on get, the returned BSTR is copied into a new
        /// managed string and freed by the marshaller.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        string SectionLabel
        {
            [System.Runtime.InteropServices.DispIdAttribute(9)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(9)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        string AuxLabel
        {
            [System.Runtime.InteropServices.DispIdAttribute(10)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(10)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        string DetailLabel
        {
            [System.Runtime.InteropServices.DispIdAttribute(11)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(11)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// UseCustomLabels has its own DispId, 12, and is set on its own. Nothing in the interface
        /// ties it to the label properties above or orders it relative to them.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(12)]
        bool UseCustomLabels
        {
            [System.Runtime.InteropServices.DispIdAttribute(12)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(12)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
    }
    
    
    /// <summary>
    /// WeldSymbolsDefault is a dispatch interface with two read-write properties, DispIds 1 and 2,
    /// whose setters mark their values In.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("3DE0501B-922D-11CF-AC2E-00A024581E5C")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    public interface WeldSymbolsDefault
    {
        /// <summary>
        /// LineType uses the EyeWSReferenceLine enum, which is marshalled as its integral value.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        EyeWSReferenceLine LineType
        {
            [System.Runtime.InteropServices.DispIdAttribute(1)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        bool ShowTail
        {
            [System.Runtime.InteropServices.DispIdAttribute(2)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(2)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
    }
    
    
    /// <summary>
    /// This interface derives from IUnknown, so calls go through the vtable and the declaration
    /// order is the slot order. After QueryInterface, AddRef and Release in slots 0 to 2,
    /// Initialize takes slot 3 and GenerateBOM takes slot 4. Inserting or reordering members shifts
    /// these slots and makes calls land on the wrong server function.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("3DE0400D-922D-11CF-AC2E-00A024581E5C")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)]
    public interface _IEyeBOMGeneratorDisp
    {
        /// <summary>
        /// Without PreserveSig, a failing HRESULT is thrown as an exception rather than returned.
        /// pTreeGroupDisp is passed as a raw IDispatch pointer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Initialize([System.Runtime.InteropServices.In()] [MarshalAs(UnmanagedType.IDispatch)] object pTreeGroupDisp);
        
        /// <summary>
        /// Arrays in COM interface methods marshal as SAFEARRAYs by default. IBOMRowDispatch comes
        /// back as a SAFEARRAY of VARIANTs turned into a new object[], and pColumnsOfInterest goes
        /// out as a SAFEARRAY of BSTRs. Because of In on that ref array, any changes the server
        /// makes are not copied back. flags is passed through as a plain int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void GenerateBOM([System.Runtime.InteropServices.In()] EBOMTableType EBOMTableType, out object[] IBOMRowDispatch, [System.Runtime.InteropServices.In()] ref string[] pColumnsOfInterest, [System.Runtime.InteropServices.In()] int flags);
    }
    
    /// <summary>
    /// The vtable slots follow declaration order: indexer get and set are 3 and 4,
    /// get_BOMEntityType and set_BOMEntityType are 5 and 6, AssemblyState is 7 and 8, PartNumber is
    /// 9 and 10, Description is 11 and 12, UserSetQty is 13 and 14, and UserQty is 15 and 16. The
    /// DispId attributes play no part in these vtable calls.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("3DE04009-922D-11CF-AC2E-00A024581E5C")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)]
    public interface _IEyeBOMMasterNodeDisp
    {
        /// <summary>
        /// IndexerName makes this indexer appear as IncludeInBOM in metadata, while C# callers
        /// write node[shape]. Each IDispatch shape reference acts as a key with a bool value, which
        /// is marshalled as VARIANT_BOOL.
        /// </summary>
        [System.Runtime.CompilerServices.IndexerNameAttribute("IncludeInBOM")]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        bool this[[System.Runtime.InteropServices.In()] [MarshalAs(UnmanagedType.IDispatch)] object pTreeShapeDisp]
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
        
        /// <summary>
        /// C# cannot declare a named property that takes a parameter, so this accessor pair is
        /// declared as SpecialName methods and called directly as get_BOMEntityType(shape) and
        /// set_BOMEntityType(shape, value). They still fill the two vtable slots between the
        /// indexer and AssemblyState.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName()]
        EBOMEntityType get_BOMEntityType([System.Runtime.InteropServices.In()] [MarshalAs(UnmanagedType.IDispatch)] object pTreeShapeDisp);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName()]
        void set_BOMEntityType([System.Runtime.InteropServices.In()] [MarshalAs(UnmanagedType.IDispatch)] object pTreeShapeDisp, [System.Runtime.InteropServices.In()] EBOMEntityType peEntityType);
        
        /// <summary>
        /// AssemblyState is an EAssemblyState enum value, passed as its integral value in both
        /// directions.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        EAssemblyState AssemblyState
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
        
        /// <summary>
        /// PartNumber and Description are marshalled as BSTRs. Each read copies the returned BSTR
        /// into a new managed string and frees the BSTR.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        string PartNumber
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        string Description
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// Nothing in this interface ties UserQty to UserSetQty. Each setter sends only its own
        /// value, so updating one leaves the other as the server holds it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        bool UserSetQty
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        double UserQty
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
    }
    
    
    /// <summary>
    /// Vtable slots for this interface: IndentLevel is 3, BOMPropCollection 4, CustomPropCollection
    /// 5, Shapes 6, UserSetQty get and set 7 and 8, and UserQty get and set 9 and 10. Only the
    /// quantity pair has setters.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("3DE04007-922D-11CF-AC2E-00A024581E5C")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)]
    public interface _IEyeBOMRowInfoDisp
    {
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        int IndentLevel
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// The property collections and Shapes come back as IDispatch references typed object, and
        /// the caller must cast them before use.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        object BOMPropCollection
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.IDispatch)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        object CustomPropCollection
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.IDispatch)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        object Shapes
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.IDispatch)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        bool UserSetQty
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        double UserQty
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
    }
    
    /// <summary>
    /// This interface matches _IEyeBOMMasterNodeDisp for slots 3 to 8: indexer, BOMEntityType and
    /// AssemblyState. Slot 9, however, is the CustomPropCollection getter here but the PartNumber
    /// getter there. With different Guids as well, the two cannot stand in for each other, even for
    /// the members they share.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("3DE0400B-922D-11CF-AC2E-00A024581E5C")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)]
    public interface _IEyeBOMSlaveNodeDisp
    {
        /// <summary>
        /// The IncludeInBOM indexer is declared exactly as in the master node, keyed by an
        /// IDispatch shape with a VARIANT_BOOL value.
        /// </summary>
        [System.Runtime.CompilerServices.IndexerNameAttribute("IncludeInBOM")]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        bool this[[System.Runtime.InteropServices.In()] [MarshalAs(UnmanagedType.IDispatch)] object pTreeShapeDisp]
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName()]
        EBOMEntityType get_BOMEntityType([System.Runtime.InteropServices.In()] [MarshalAs(UnmanagedType.IDispatch)] object pTreeShapeDisp);
        
        /// <summary>
        /// As in the master node, this SpecialName pair stands in for a parameterized BOMEntityType
        /// property and occupies slots 5 and 6.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName()]
        void set_BOMEntityType([System.Runtime.InteropServices.In()] [MarshalAs(UnmanagedType.IDispatch)] object pTreeShapeDisp, [System.Runtime.InteropServices.In()] EBOMEntityType peEntityType);
        
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        EAssemblyState AssemblyState
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
        
        /// <summary>
        /// CustomPropCollection declares only a getter and returns an IDispatch reference for the
        /// caller to cast.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        object CustomPropCollection
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.IDispatch)]
            get;
        }
    }
}
#pragma warning restore 1591
