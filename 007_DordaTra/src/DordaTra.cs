/*
 * Declares COM interop contracts through which managed code reads and edits BOM rows, nodes and
 * tables and controls a 3D view camera exposed by a COM server. Every interface here is
 * dispatch-only, so each call goes through IDispatch by its DispId rather than by vtable slot, and
 * the runtime supplies all member bodies. Tables hand out rows, columns and cells as untyped
 * IDispatch objects, so callers must cast them to a matching interface or use late binding. The
 * one class is a creatable coclass whose extern members are bound by the runtime.
 */
namespace DordaTra
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Read-mostly view of one BOM entry: an indent level plus property and shape collections, with
    /// only the quantity pair writable. Because this is a dispinterface, reordering members is
    /// harmless, but changing a DispId breaks the binding to the server.
    /// </summary>
    [ComImport, Guid("3DE04008-922D-11CF-AC2E-00A024581E5C"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface BOMRowInfo
    {
        [DispId(1)]
        int IndentLevel { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] get; }
        
        /// <summary>
        /// Returned as an IDispatch pointer and typed as object, so its members are reached through
        /// a cast or through late binding.
        /// </summary>
        [DispId(2)]
        object BOMPropCollection { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        
        [DispId(3)]
        object CustomPropCollection { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        
        [DispId(4)]
        object Shapes { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        /// <summary>
        /// [param: In] marks the assigned value as passed into the server only; UserSetQty and
        /// UserQty are separate calls on DispIds 5 and 6.
        /// </summary>
        [DispId(5)]
        bool UserSetQty { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)] [param: In] set; }

        [DispId(6)]
        double UserQty { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(6)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(6)] [param: In] set; }
    }

    /// <summary>
    /// Per-node settings keyed by a shape object: the IncludeInBOM indexer and the BOMEntityType
    /// accessor pair each take that shape as an IDispatch argument alongside their DispId.
    /// </summary>
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("3DE0400C-922D-11CF-AC2E-00A024581E5C")]
    public interface BOMSlaveNode
    {
        /// <summary>
        /// IndexerName makes this indexer appear as IncludeInBOM to other languages; from C# it is
        /// read and written as node[shape], so node[shape] = false calls DispId 1 with the shape
        /// and false.
        /// </summary>
        [IndexerName("IncludeInBOM"), DispId(1)]
        bool this[[In, MarshalAs(UnmanagedType.IDispatch)] object pTreeShapeDisp] { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] [param: In] set; }

        /// <summary>
        /// BOMEntityType is a parameterized property written as an explicit get/set method pair
        /// sharing DispId 2. It cannot be a second indexer because C# forbids two indexers with the
        /// same parameter list, and the indexer above already takes a single object.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        EBOMEntityType get_BOMEntityType([In, MarshalAs(UnmanagedType.IDispatch)] object pTreeShapeDisp);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        void set_BOMEntityType([In, MarshalAs(UnmanagedType.IDispatch)] object pTreeShapeDisp, [In] EBOMEntityType p1);

        /// <summary>
        /// The enum crosses the boundary as its integer value, so EAssemblyState members must keep
        /// the numbers the server expects.
        /// </summary>
        [DispId(3)]
        EAssemblyState AssemblyState { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)] [param: In] set; }

        [DispId(4)]
        object CustomPropCollection { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
    }

    /// <summary>
    /// Rows and Columns give counts, GetRow and GetColumn fetch entries by index, and AddRow and
    /// AddColumn create them, each result returned as an untyped IDispatch object. The DispIds are
    /// declared out of numeric order, which is harmless because dispatch looks members up by ID,
    /// not by position.
    /// </summary>
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("00028F49-0000-0000-C000-000000000046")]
    public interface BOMTable
    {
        [DispId(9)]
        bool UsingDefaultItemNumbers { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(9)] get; }

        [DispId(14)]
        bool BottomUp { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(14)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(14)] set; }

        [DispId(10)]
        string ItemNumberProperty { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(10)] get; }

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetRow(int Index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetColumn(int Index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object AddRow(int Index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(6)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object AddColumn(int Index);

        [DispId(11)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(11)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(11)] set; }

        [DispId(7)]
        object Parent { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(7)] get; }

        /// <summary>
        /// Each read is a fresh cross-boundary dispatch call, so reading the count once before a
        /// loop over GetRow avoids one call per iteration.
        /// </summary>
        [DispId(1)]
        int Rows { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] get; }
        
        [DispId(2)]
        int Columns { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)] get; }

        /// <summary>
        /// UnmanagedType.Struct on an object parameter marshals it as a VARIANT, so each argument
        /// can carry either a COM object or a simple value.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(8)]
        void SetShapesForNextRow([MarshalAs(UnmanagedType.Struct)] object Shapes, [MarshalAs(UnmanagedType.Struct)] object Row);
        /// <summary>
        /// The file name travels as a BSTR and the format as the integer value of the enum.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(12)]
        void Export([MarshalAs(UnmanagedType.BStr)] string filename, EyeBOMExportFormats format);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(13)]
        void Update();
    }

    /// <summary>
    /// Row and Column are read-only coordinates, while font, text value and colors can be changed.
    /// </summary>
    [ComImport, Guid("00028F50-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface BOMTableCell
    {
        [DispId(1)]
        int Row { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] get; }

        [DispId(11)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(11)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(11)] set; }
        
        [DispId(3)]
        double FontSize { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)] set; }
        
        [DispId(2)]
        int Column { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)] get; }

        [DispId(5)]
        int FontFormat { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)] set; }
        
        [DispId(4)]
        string FontName { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)] set; }
        
        [DispId(6)]
        string Value { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(6)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(6)] set; }

        /// <summary>
        /// Colors are passed as three separate int channels rather than one packed value.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(7)]
        void SetBackgroundColor(int Red, int Green, int Blue);
        /// <summary>
        /// The color comes back through the three ref arguments; C# requires each variable to be
        /// assigned before the call, and the server's values are written back into them.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(8)]
        void GetBackgroundColor(ref int Red, ref int Green, ref int Blue);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(9)]
        void SetTextColor(int Red, int Green, int Blue);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(10)]
        void GetTextColor(ref int Red, ref int Green, ref int Blue);
    }

    /// <summary>
    /// HeaderCell has its own property apart from GetCell and the Cells count.
    /// </summary>
    [ComImport, Guid("00028F4F-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface BOMTableColumn
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetCell(int Index);

        [DispId(3)]
        object HeaderCell { [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [DispId(4)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)] set; }

        [DispId(1)]
        int Cells { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] get; }
    }

    /// <summary>
    /// Application is read-write on rows, columns, cells and the table alike, yet each interface
    /// gives it a different number (DispId 4 here, 11 on cells and the table), because dispatch IDs
    /// are scoped to their own interface.
    /// </summary>
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("00028F4D-0000-0000-C000-000000000046")]
    public interface BOMTableRow
    {
        [DispId(4)]
        object Application { [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)] set; }
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetCell(int Index);

        /// <summary>
        /// Unlike GetCell, this getter carries no MarshalAs hint, so its value arrives through
        /// default object marshaling from a VARIANT and may need a type check before use.
        /// </summary>
        [DispId(3)]
        object Shapes { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)] get; }
        
        [DispId(1)]
        int Cells { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] get; }
    }

    /// <summary>
    /// Creatable coclass: because it is ComImport with a Guid, new CBOMMasterClass() asks COM to
    /// create the object registered under that CLSID, and every member is extern and bound by the
    /// runtime. ClassInterface None means no extra class interface is generated, so callers work
    /// through the interfaces it lists.
    /// </summary>
    [ComImport, Guid("3DE1004A-922D-11CF-AC2E-00A024581E5C"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None)]
    public class CBOMMasterClass : BOMMasterNode, CBOMMaster
    {
        /// <summary>
        /// Redeclares the BOMEntityType accessor pair with DispId 2 and the same
        /// IDispatch-marshaled shape argument used on the slave node, so these members can be
        /// called on the class directly.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        public virtual extern EBOMEntityType get_BOMEntityType([In, MarshalAs(UnmanagedType.IDispatch)] object pTreeShapeDisp);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        public virtual extern void set_BOMEntityType([In, MarshalAs(UnmanagedType.IDispatch)] object pTreeShapeDisp, [In] EBOMEntityType p1);
    }

    /// <summary>
    /// Position, look-at point and up direction are each readable per axis but can only be changed
    /// as a whole through their Set methods. For example, moving only along X means reading
    /// PositionY and PositionZ and passing them back unchanged as SetPosition(newX, y, z).
    /// FieldOfView, Type and Scale, by contrast, are writable properties.
    /// </summary>
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("00028F0E-0000-0000-C000-000000000046")]
    public interface Camera
    {
        [DispId(1)]
        double FieldOfView { [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] set; }
        
        [DispId(2)]
        double PositionX { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)] get; }
        [DispId(3)]
        double PositionY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)] get; }
        [DispId(4)]
        double PositionZ { [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)]
        void SetPosition(double X, double Y, double Z);

        [DispId(6)]
        object Application { [DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(7)]
        int Type { [DispId(7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(7)] set; }
        /// <summary>
        /// Zoom is a method taking an angle rather than a writable property, so each call is a
        /// separate request to the server.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(8)]
        void Zoom(double Angle);

        [DispId(9)]
        double LookAtPointX { [DispId(9), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [DispId(10)]
        double LookAtPointY { [DispId(10), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [DispId(11)]
        double LookAtPointZ { [DispId(11), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(12)]
        void SetLookAtPoint(double X, double Y, double Z);

        [DispId(13)]
        double UpDirectionX { [DispId(13), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [DispId(14)]
        double UpDirectionY { [DispId(14), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [DispId(15)]
        double UpDirectionZ { [DispId(15), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(16)]
        void SetUpDirection(double X, double Y, double Z);

        [DispId(17)]
        double Scale { [DispId(17), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(17), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
    }
}
