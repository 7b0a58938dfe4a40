/*
 * Declares a COM dispatch interface that holds settings for exporting a drawing and writes the
 * result to a file. Callers set the read-write properties, such as pixel size, DPI, grey scale,
 * JPEG quality, colour depth, curve representation, and layer and colour options. They then call
 * Export or Export2 with a file name and an export type. Every call goes through IDispatch by
 * DispId.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra
{
	[ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("3de0502a-922d-11cf-ac2e-00a024581e5c")]
	public interface ExportDrawingControl
	{
		[DispId(1)]
		object Application
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] [DispId(1)] get;
		}

		[DispId(2)]
		int Width
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(2)] get;
			// As with every setter here, [param: In] means the assigned value is only sent to the
			// server.
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)]
			[param: In]
			set;
		}

		/// <summary>
		/// C# callers must use the lowercase name height. The server call binds by DispId 3, so
		/// renaming the property would not change that call but would break existing callers.
		/// </summary>
		[DispId(3)]
		int height
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(3)] get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)]
			[param: In]
			set;
		}

		[DispId(4)]
		int DPI
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(4)] get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)]
			[param: In]
			set;
		}

		[DispId(5)]
		bool GreyScale
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(5)] get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)]
			[param: In]
			set;
		}

		[DispId(6)]
		EyeExportDrawingJPEGQuality JPEGQuality
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(6)] get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(6)]
			[param: In]
			set;
		}

		/// <summary>
		/// ColorDepth uses DispId 8, and no member here uses 7. The DispIds must keep matching the
		/// server's, so they are not renumbered to close the gap.
		/// </summary>
		[DispId(8)]
		EyeExportDrawingColorDepth ColorDepth
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(8)] get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(8)]
			[param: In]
			set;
		}

		/// <summary>
		/// Export writes to filename in the format chosen by ExportType; the path is marshalled as
		/// a BSTR.
		/// </summary>
		[DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void Export([MarshalAs(UnmanagedType.BStr), In] string filename, [In] EyeExportDrawingTypes ExportType);

		[DispId(10)]
		EyeExportDrawingCurveRepresentation CurveRepresentation
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(10)] get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(10)]
			[param: In]
			set;
		}

		/// <summary>
		/// IgnoreViewScale, Transparency, ExportToLayers, ExportColors and UseICPrefix are plain
		/// read-write flags that continue the run at DispIds 11 to 15.
		/// </summary>
		[DispId(11)]
		bool IgnoreViewScale
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(11)] get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(11)]
			[param: In]
			set;
		}

		[DispId(12)]
		bool Transparency
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(12)] get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(12)]
			[param: In]
			set;
		}

		[DispId(13)]
		bool ExportToLayers
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(13)] get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(13)]
			[param: In]
			set;
		}

		[DispId(14)]
		bool ExportColors
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(14)] get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(14)]
			[param: In]
			set;
		}

		[DispId(15)]
		bool UseICPrefix
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(15)] get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(15)]
			[param: In]
			set;
		}

		/// <summary>
		/// Export2 takes the same arguments as Export plus piUnkPage, which is passed as a raw
		/// IUnknown rather than IDispatch, so any COM object can be supplied. Its DispId 0x10 is 16
		/// in decimal.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10)]
		void Export2([MarshalAs(UnmanagedType.BStr), In] string filename, [In] EyeExportDrawingTypes ExportType, [MarshalAs(UnmanagedType.IUnknown), In] object piUnkPage);
	}
}
