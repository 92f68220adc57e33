/*
 * Declares COM interop types: an int-backed enum of four cancel options, a company-info list class
 * with an indexed Item getter, and an export class made of setters plus a final Export call. None
 * of the members has a managed body. Each is extern with InternalCall, so the runtime forwards
 * every call to the native COM object.
 */
using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace VellaVan
{
    /// <summary>
    /// Each value is set explicitly because the enum crosses the COM boundary as an int, so
    /// renumbering would change what the native side receives.
    /// </summary>
    public enum CancelImportOptions : int
    {
        cio_CancelNoSave = 0,
        cio_CancelAsk = 1,
        cio_CancelNoSaveCloseWindow = 2,
        cio_CancelAskCloseWindow = 3
    }

    /// <summary>
    /// ComImport with this Guid binds the class to an existing COM class. ClassInterfaceType.None
    /// means no class interface is generated, so callers work through the listed interfaces.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("11124CA6-A748-4320-85B2-62542ECA871E")]
    [ComImport]
    [DefaultMember("Item")]
    public class CompanyInfoListClass : ICompanyInfoList, CompanyInfoList
    {
        /// <summary>
        /// DispId 0 makes Item the default dispatch member, matching DefaultMember above; the
        /// IDispatch result is surfaced as object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object Item([In] int lIndex);
    }

    [ClassInterface(ClassInterfaceType.None)]
    [Guid("EDF310F0-FD07-401A-919A-418519B0DB2B")]
    [ComImport]
    public class ExportClass : IExport, Export
    {
        /// <summary>
        /// The DispIds 1 to 11 identify these members for late-bound callers, so changing one
        /// redirects calls to a different native member.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
        public virtual extern void AddToExportFieldList([In] short shFieldId);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
        public virtual extern void ClearExportFieldList();

        [MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
        public virtual extern void SetFileExistsOption([In] peachwExpFileExistsOpt eOpt);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
        public virtual extern void SetIncludeHeadersFlag([In] int bIncludeHeaders);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
        public virtual extern void SetAccountFilterValue([In, MarshalAs(UnmanagedType.BStr)] string bstrAccountId);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
        public virtual extern void SetDateFilterValue([In] PeachwIEDateFilterOperation eFilterOperation, [In] DateTime vtFrom, [In] DateTime vtTo);

        /// <summary>
        /// Both bounds are marshaled as BSTR strings, including the parameter named vtTo.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(7)]
        public virtual extern void SetFilterValue([In] short shFilterId, [In] PeachwIEFilterOperation eFilterOperation, [In, MarshalAs(UnmanagedType.BStr)] string bstrFrom, [In, MarshalAs(UnmanagedType.BStr)] string vtTo);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(8)]
        public virtual extern void SetSortField([In] short shSortFieldId);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(9)]
        public virtual extern void SetFileType([In] PeachwIEFileType eFileType);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(10)]
        public virtual extern void SetFilename([In, MarshalAs(UnmanagedType.BStr)] string bstrFilename);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(11)]
        public virtual extern void Export();
    }
}
