/*
 * Declares three COM dispatch interfaces through which managed code drives objects of an external
 * automation server: a collection of selected items, a document server with check-in and check-out
 * calls, and a shape with geometry, attachment-point and export members. No type here holds state
 * or logic of its own. The runtime sends each member call through IDispatch to the underlying COM
 * object and picks the member by its DispId, not by its position in the declaration, so changing a
 * DispId changes which server member runs. Object results come back as runtime callable wrappers,
 * and the caller casts them to the interface it needs.
 */
namespace DordaTra
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Marks SelectedItems as a dispatch-only interface identified by its GUID.
    /// DefaultMember("Item") makes Item the default member, and IEnumerable lets foreach walk the
    /// collection through GetEnumerator below.
    /// </summary>
    [ComImport, Guid("00028FD2-0000-0000-C000-100000000046"), DefaultMember("Item"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface SelectedItems : IEnumerable
    {
        [DispId(1)]
        object Application
        {
            // The result is marshaled as an IDispatch pointer, so the caller receives a wrapper
            // object that further late-bound or interface calls can be made on; Parent below works
            // the same way.
            [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(1)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            get;
        }
        [DispId(2)]
        object Parent
        {
            [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(2)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            get;
        }
        /// <summary>
        /// The server reports Count; the declaration does not fix whether Item indexes from zero or
        /// one, so loops should rely on the server's own indexing.
        /// </summary>
        [DispId(3)]
        int Count
        {
            [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(3)]
            get;
        }
        /// <summary>
        /// The argument is marshaled as a VARIANT (UnmanagedType.Struct), so a string, number or
        /// object reference can be passed as object; the added item comes back as IDispatch.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(4)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Add([In, MarshalAs(UnmanagedType.Struct)] object filename);
        /// <summary>
        /// Remove also takes a VARIANT, so the same range of argument kinds that Add accepts can be
        /// passed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(5)]
        void Remove([In, MarshalAs(UnmanagedType.Struct)] object Shape);
        /// <summary>
        /// DispId 0 is the standard DISPID_VALUE; together with DefaultMember it makes Item the
        /// value late-bound callers reach when they index the collection directly.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Item([In] int Index);
        /// <summary>
        /// Unlike Remove, IsMember marshals its argument as IDispatch, so it must be given a COM
        /// object reference rather than a name or number.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(7)]
        bool IsMember([In, MarshalAs(UnmanagedType.IDispatch)] object pShape);
        /// <summary>
        /// The format code is passed through unchanged, and the server decides what each value
        /// means.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(8)]
        void Export([In, MarshalAs(UnmanagedType.BStr)] string filename, [In] int format);
        /// <summary>
        /// DispId -4 is the standard DISPID_NEWENUM. The server returns an IEnumVARIANT, and the
        /// custom marshaler wraps it as an IEnumerator so foreach works; FHidden keeps the member
        /// out of type-library browsers.
        /// </summary>
        [TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        IEnumerator GetEnumerator();
    }

    /// <summary>
    /// Server is a dispatch interface for document storage. Document arguments travel as IDispatch,
    /// and file and folder names travel as BSTR strings.
    /// </summary>
    [Guid("3DE05026-922D-11CF-AC2E-00A024581E5C"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), ComImport]
    public interface Server
    {
        /// <summary>
        /// CheckIn, CheckOut and UndoCheckOut each take the live document object rather than a file
        /// name.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(1)]
        void CheckIn([In, MarshalAs(UnmanagedType.IDispatch)] object Document);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(2)]
        void CheckOut([In, MarshalAs(UnmanagedType.IDispatch)] object Document);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(3)]
        void UndoCheckOut([In, MarshalAs(UnmanagedType.IDispatch)] object Document);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(4)]
        void AddDocumentToServer([In, MarshalAs(UnmanagedType.IDispatch)] object Document, [In, MarshalAs(UnmanagedType.BStr)] string Path);
        /// <summary>
        /// LocalFileName is passed by reference in both directions, so the server can write a path
        /// back into the caller's variable. Options is an optional VARIANT, and callers that have
        /// nothing to send can pass Type.Missing.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(5)]
        bool GetDocumentFromServer([In, MarshalAs(UnmanagedType.BStr)] string ServerFileName, [In, MarshalAs(UnmanagedType.BStr), Out] ref string LocalFileName, [Optional, MarshalAs(UnmanagedType.Struct), In] object Options);
        /// <summary>
        /// The getter and setter share DispId 6, and IDispatch tells them apart by invoke kind
        /// (property get versus property put).
        /// </summary>
        [DispId(6)]
        string WorkingFolder
        {
            [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(6)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(6)]
            [param: In, MarshalAs(UnmanagedType.BStr)]
            set;
        }
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(7)]
        bool DoesFolderExist([In, MarshalAs(UnmanagedType.BStr)] string ServerFolderName);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(8)]
        bool DoesFileExist([In, MarshalAs(UnmanagedType.BStr)] string ServerFileName);
        /// <summary>
        /// Unlike CheckOut, this call identifies the document by its server file name and reports
        /// the outcome as a bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(9)]
        bool CheckDocumentOutFromServer([In, MarshalAs(UnmanagedType.BStr)] string ServerFileName);
    }

    /// <summary>
    /// Shape is a dispatch interface for a single shape. Its object-typed property getters carry no
    /// MarshalAs, so they return whatever object the VARIANT holds, and the caller must cast it.
    /// </summary>
    [Guid("3DE04004-922D-11CF-AC2E-00A024581E5C"), TypeLibType(TypeLibTypeFlags.FDispatchable), ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface Shape
    {
        [DispId(1)]
        object Application
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
            get;
        }
        [DispId(2)]
        object Parent
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
            get;
        }
        [DispId(3)]
        int Type
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
            get;
        }
        /// <summary>
        /// ChildShapes comes back as a plain object, which the caller casts to the collection
        /// interface it expects.
        /// </summary>
        [DispId(4)]
        object ChildShapes
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
            get;
        }
        [DispId(5)]
        string Name
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
            set;
        }
        [DispId(6)]
        bool AutoUpdate
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
            set;
        }
        [DispId(9)]
        object AnalysisData
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(9)]
            get;
        }
        [DispId(10)]
        int SystemID
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(10)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(10)]
            set;
        }
        [DispId(11)]
        string SystemName
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(11)]
            get;
        }
        [DispId(15)]
        bool PhysicalSize
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(15)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(15)]
            set;
        }
        [DispId(16)]
        bool CanInstance
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(16)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(16)]
            set;
        }
        [DispId(17)]
        bool AuthoredState
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(17)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(17)]
            set;
        }
        [DispId(18)]
        object BoundingBox
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(18)]
            get;
        }
        [DispId(19)]
        int Dimensionality
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(19)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(19)]
            set;
        }
        [DispId(20)]
        bool IsPureFacet
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(20)]
            get;
        }
        [DispId(30)]
        bool Suppressed
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(30)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(30)]
            set;
        }
        /// <summary>
        /// Typing the property as EyeShapeKernelTypes converts the VARIANT integer to that enum in
        /// both directions, and C# enums also carry values that have no named member.
        /// </summary>
        [DispId(32)]
        EyeShapeKernelTypes KernelType
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(32)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(32)]
            set;
        }
        /// <summary>
        /// Page is read/write with an object type, so the setter passes whatever object it is given
        /// to the server as a VARIANT.
        /// </summary>
        [DispId(33)]
        object Page
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(33)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(33)]
            set;
        }
        [DispId(35)]
        object ExternallyLinkedPage
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(35)]
            get;
        }
        [DispId(36)]
        bool ExternallyLinked
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(36)]
            get;
        }
        [DispId(50)]
        bool IsEngPart
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(50)]
            get;
        }
        [DispId(51)]
        string BOMPartNo
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(51)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(51)]
            set;
        }
        /// <summary>
        /// The argument goes as a VARIANT, and the new copy is returned as IDispatch.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(7)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Copy([MarshalAs(UnmanagedType.Struct)] object Copy);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(8)]
        void Update();
        /// <summary>
        /// IndexerName("Links") exposes this indexer to other languages as a Links property. In C#
        /// it is read as shape[sameComponent], with the argument sent as a VARIANT, and it has no
        /// setter.
        /// </summary>
        [IndexerName("Links"), DispId(12)]
        object this[[MarshalAs(UnmanagedType.Struct)] object SameComponent]
        {
            [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(12)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            get;
        }
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(13)]
        void ResetSizeBox();
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(14)]
        void Export([MarshalAs(UnmanagedType.BStr)] string filename, int format);
        /// <summary>
        /// X, Y and Z go by value, while UseParentsTranform is a VARIANT, so a bool or Type.Missing
        /// can be passed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(21)]
        void Shift(double X, double Y, double Z, [MarshalAs(UnmanagedType.Struct)] object UseParentsTranform);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(22)]
        void Rotate(int axis, double Angle);
        /// <summary>
        /// The three ref doubles are filled in by the server, so the caller passes variables and
        /// reads the direction from them after the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(23)]
        void GetNormal(ref double XDir, ref double YDir, ref double ZDir);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(24)]
        void RealignAnchor();
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(25)]
        void MoveUpShapeTree();
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(26)]
        void Unlink();
        /// <summary>
        /// All seven values go through ref parameters, so the caller must supply a variable for
        /// each, and the server can read and overwrite any of them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(27)]
        void GetPointTransformUp(ref double ptX, ref double ptY, ref double ptZ, ref double rotX, ref double rotY, ref double rotZ, ref double rotAngle);
        /// <summary>
        /// This call works like GetPointTransformUp but takes the child shape first, as an
        /// IDispatch reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(28)]
        void GetPointTransformDown([MarshalAs(UnmanagedType.IDispatch)] object ChildShape, ref double ptX, ref double ptY, ref double ptZ, ref double rotX, ref double rotY, ref double rotZ, ref double rotAngle);
        /// <summary>
        /// Both condition arguments are typed enums, the faces argument travels as a VARIANT, and
        /// the server's int result is returned directly.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(29)]
        int SetExtrudeCondition(EyeExtrudeCondition lngShapeEnd, EyeExtrudeDirection lngEndCondition, [MarshalAs(UnmanagedType.Struct)] object faces);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(31)]
        void MarkDirty();
        /// <summary>
        /// SpecialName together with the get_ prefix declares a parameterized property getter as a
        /// method, because C# cannot declare a named property that takes arguments; C# callers
        /// therefore call get_Components(type).
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), SpecialName, DispId(34)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object get_Components(int Type);
        /// <summary>
        /// Options is passed as an int and filename as a VARIANT, and the bool result is whatever
        /// the server reports.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(37)]
        bool save(int Options, [MarshalAs(UnmanagedType.Struct)] object filename);
        /// <summary>
        /// The server fills MatrixArray through the ref VARIANT, and the caller casts the returned
        /// object to the array type it holds.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(38)]
        void GetLocalToParentXform([MarshalAs(UnmanagedType.Struct)] ref object MatrixArray);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(39)]
        void Mirror(int axis);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(40)]
        int GetBody();
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(41)]
        void MarkGraphicsDirty();
        /// <summary>
        /// The server fills pIDArray through the ref VARIANT with int IDs, and those IDs are the
        /// keys that the position, name and delete calls below take.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(42)]
        bool GetAttachmentPointIDS([MarshalAs(UnmanagedType.Struct)] ref object pIDArray);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(43)]
        bool GetAttachmentPointPosition(int ID, ref double pX, ref double pY, ref double pZ);
        /// <summary>
        /// The name comes back through the ref BSTR, and the bool result reports whether the server
        /// found that ID.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(44)]
        bool GetAttachmentPointName(int ID, [MarshalAs(UnmanagedType.BStr)] ref string pbstrName);
        /// <summary>
        /// All nine coordinates are passed by value, and the server returns an int, the same type
        /// the other attachment calls take as their ID.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(45)]
        int AddAttachmentPoint(double X, double Y, double Z, double nX, double nY, double nZ, double oX, double oY, double oZ);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(46)]
        bool DeleteAttachmentPoint(int ID);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(49)]
        void RemoveSurFinishFromShapeByCurveID(int CurveID);
    }
}
