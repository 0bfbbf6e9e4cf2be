#pragma warning disable 1591

namespace USECABLib
{
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    internal sealed partial class _IMSCabEvents_SinkHelper
    {
        /// <summary>
        /// Holds a connection cookie that the constructor sets to zero; nothing in this class reads
        /// or changes it afterwards, and it is public so outside code can store a value in it.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Every event method here follows one pattern: if its delegate field is null the call is
        /// dropped silently, otherwise the arguments are passed through unchanged, so
        /// RaiseErrorDecompression(5) invokes the stored delegate with 5. The return inside the
        /// branch changes nothing, since the method ends right after it.
        /// </summary>
        public void RaiseErrorDecompression(int errorCode)
        {
            if (m_RaiseErrorDecompressionDelegate != null)
            {
                m_RaiseErrorDecompressionDelegate(errorCode);
                return;
            }
        }

        public void RaiseError(int errorCode)
        {
            if (m_RaiseErrorDelegate != null)
            {
                m_RaiseErrorDelegate(errorCode);
                return;
            }
        }

        /// <summary>
        /// The file name is forwarded as given; the argument is not checked, so a null string
        /// reaches the delegate as null.
        /// </summary>
        public void FileExtracted(string fileName)
        {
            if (m_FileExtractedDelegate != null)
            {
                m_FileExtractedDelegate(fileName);
                return;
            }
        }

        /// <summary>
        /// Takes no arguments, so the delegate only learns that the call happened; with no delegate
        /// set the call is a no-op.
        /// </summary>
        public void CancelDecompression()
        {
            if (m_CancelDecompressionDelegate != null)
            {
                m_CancelDecompressionDelegate();
                return;
            }
        }

        /// <summary>
        /// The maximum is passed on as a raw int with no range check, so zero or negative values
        /// reach the handler unchanged.
        /// </summary>
        public void setMaxOfProgressbar(int maximum)
        {
            if (m_setMaxOfProgressbarDelegate != null)
            {
                m_setMaxOfProgressbarDelegate(maximum);
                return;
            }
        }

        public void ShowStatus(int status)
        {
            if (m_ShowStatusDelegate != null)
            {
                m_ShowStatusDelegate(status);
                return;
            }
        }

        public void DecompressionComplete()
        {
            if (m_DecompressionCompleteDelegate != null)
            {
                m_DecompressionCompleteDelegate();
                return;
            }
        }

        public void CancelCompression()
        {
            if (m_CancelCompressionDelegate != null)
            {
                m_CancelCompressionDelegate();
                return;
            }
        }

        public void FilCompressed(string fileName)
        {
            if (m_FilCompressedDelegate != null)
            {
                m_FilCompressedDelegate(fileName);
                return;
            }
        }

        public void folderCompressed(int folder)
        {
            if (m_folderCompressedDelegate != null)
            {
                m_folderCompressedDelegate(folder);
                return;
            }
        }

        /// <summary>
        /// Both counts go to the delegate in the order they arrive, current first and total second,
        /// and nothing checks one against the other. A handler that divides current by total gets
        /// no protection here from a zero total, as in 3 of 0.
        /// </summary>
        public void GetStatus(int current, int total)
        {
            if (m_GetStatusDelegate != null)
            {
                m_GetStatusDelegate(current, total);
                return;
            }
        }

        /// <summary>
        /// Starts with no handlers, so every event method is a no-op until a delegate field is
        /// assigned. Being internal, only code in this assembly can create the sink.
        /// </summary>
        internal _IMSCabEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_RaiseErrorDecompressionDelegate = null;
            m_RaiseErrorDelegate = null;
            m_FileExtractedDelegate = null;
            m_CancelDecompressionDelegate = null;
            m_setMaxOfProgressbarDelegate = null;
            m_ShowStatusDelegate = null;
            m_DecompressionCompleteDelegate = null;
            m_CancelCompressionDelegate = null;
            m_FilCompressedDelegate = null;
            m_folderCompressedDelegate = null;
            m_GetStatusDelegate = null;
        }
    }

    /// <summary>
    /// ComImport with no InterfaceType attribute makes the runtime treat IMSCab as a dual
    /// interface. Its members must stay in this order to match the native vtable, and each DispId
    /// gives the number used for late-bound calls.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((short)0x1040)]
    [System.Runtime.InteropServices.GuidAttribute("B5F6C1FC-B372-4169-9106-13406CB8F915")]
    public interface IMSCab
    {
        /// <summary>
        /// The destination goes across as a BSTR and the file count as a 32-bit int, and both are
        /// marshaled in to the native side only.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void compressFile([System.Runtime.InteropServices.In][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrDest, [System.Runtime.InteropServices.In] int lFileCount);

        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void addFile([System.Runtime.InteropServices.In][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);

        /// <summary>
        /// Unlike its neighbours, this parameter has no In attribute; a by-value string is
        /// marshaled in only by default, so the effect is the same.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void setLocalFolder([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFolderName);

        [System.Runtime.InteropServices.DispIdAttribute(4)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void setDestinationFolder([System.Runtime.InteropServices.In][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrDestination);

        [System.Runtime.InteropServices.DispIdAttribute(5)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void setCabFileName([System.Runtime.InteropServices.In][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrCabName);

        [System.Runtime.InteropServices.DispIdAttribute(6)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void AbortCompression();

        /// <summary>
        /// Takes two BSTRs, the cab file name first and the destination second; both are strings,
        /// so swapped arguments at a call site would still compile.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void DecompressFile([System.Runtime.InteropServices.In][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrCabFileName, [System.Runtime.InteropServices.In][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrDestination);

        [System.Runtime.InteropServices.DispIdAttribute(8)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void AbortDecompression();
    }


    /// <summary>
    /// InterfaceIsIUnknown means calls go only through the vtable, with no dispatch IDs. The order
    /// of these nine methods must therefore match the native interface exactly, and reordering or
    /// inserting one shifts every later slot.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)]
    [System.Runtime.InteropServices.GuidAttribute("849F9866-9130-4BAB-933A-DD0EC4B17035")]
    public interface IRegistration
    {
        /// <summary>
        /// The marshaler converts the returned BSTR to a managed string and frees the native copy.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        string GetUserName();

        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        string GetUserKey();

        /// <summary>
        /// A bool return uses default interop marshaling as a 4-byte Win32 BOOL, where any nonzero
        /// value reads as true.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool IsUserRegistered();

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool IsExpired();

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void AttemptRegisterUser([System.Runtime.InteropServices.In][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrUserName, [System.Runtime.InteropServices.In][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrUserKey);

        /// <summary>
        /// Returns a plain 32-bit int; nothing here limits its range, so zero or negative results
        /// pass straight to the caller.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        int GetDaysLeft();

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool IsClockBack();

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool IsClockForward();

        /// <summary>
        /// The key string is sent in only, and the method returns nothing. Without PreserveSig, a
        /// failing HRESULT from the native side surfaces as a thrown exception instead of a return
        /// value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void FixClock([System.Runtime.InteropServices.In][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFixClockKey);
    }
}

#pragma warning restore 1591
