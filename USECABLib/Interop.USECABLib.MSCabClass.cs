/*
 * Declares the managed side of a COM cabinet component: the creatable wrapper MSCabClass, the
 * outgoing dispatch interface _IMSCabEvents, and one handler delegate per event. A caller creates
 * MSCabClass and calls its file, folder and name setters, compressFile, DecompressFile and the
 * abort methods. Each call is forwarded to the native component. Progress counts, file names and
 * error numbers come back as calls on _IMSCabEvents, which reach the matching delegate. The DispId
 * numbers and the string-marshalling attributes are what both sides agree on, so they must stay in
 * step with the registered component.
 */
namespace USECABLib {
    
    
    /// <summary>
    /// Runtime-callable wrapper for a registered COM class. Creating it with new activates the
    /// coclass whose GUID is given here, so that GUID must match the registered component.
    /// TypeLibType 2 marks the class as creatable. The source-interface string is a null-separated
    /// list ending in a double null. That list is what lets the runtime hook the .NET events to the
    /// _IMSCabEvents connection point.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.ComSourceInterfacesAttribute("USECABLib._IMSCabEvents\0\0")]
    [System.Runtime.InteropServices.GuidAttribute("192C8833-1BB0-4545-9CA3-E76C14CC4089")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public partial class MSCabClass : IMSCab, MSCab, _IMSCabEvents_Event, IRegistration {
        /// <summary>
        /// With ClassInterfaceType.None, these extern members have no bodies of their own. The
        /// runtime forwards each call to the interface that declares it, so signatures and
        /// marshalling must match those interfaces exactly. A mismatch fails at call time, not at
        /// compile time.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        public virtual extern void compressFile(
                        [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrDest, 
                        [System.Runtime.InteropServices.In()] int lFileCount);
        
        /// <summary>
        /// DispId 2. The BStr attribute has the runtime copy the managed string into a freshly
        /// allocated BSTR for the duration of the call. In means nothing is copied back afterwards.
        /// A null string reaches the component as a null BSTR, not as an empty one.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        public virtual extern void addFile(
                        [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);
        
        /// <summary>
        /// This parameter lacks the In attribute the others carry. A string passed by value is
        /// marshalled inward by default, so it behaves the same as the neighbouring setters.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        public virtual extern void setLocalFolder([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFolderName);
        
        /// <summary>
        /// DispId 4. DecompressFile takes its own destination argument, so this setter is not the
        /// only way a destination reaches the component.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        public virtual extern void setDestinationFolder(
                        [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrDestination);
        
        /// <summary>
        /// DispId 5. Like the other setters it returns nothing, so any rejection of the name can
        /// only surface as a COM error turned into an exception, or through an event.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        public virtual extern void setCabFileName(
                        [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrCabName);
        
        /// <summary>
        /// DispId 6. It takes no arguments and is distinct from AbortDecompression (DispId 8), so
        /// calling the wrong one targets the other operation.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        public virtual extern void AbortCompression();
        
        /// <summary>
        /// Both arguments are strings, so swapping the cabinet name and the destination still
        /// compiles. Only the order here, cabinet first and destination second, tells the component
        /// which is which.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        public virtual extern void DecompressFile(
                        [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrCabFileName, 
                        [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrDestination);
        
        /// <summary>
        /// DispId 8, the last numbered member. Its decompression counterpart on the event side is
        /// CancelDecompression, DispId 8 on _IMSCabEvents, which is a separate numbering space.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        public virtual extern void AbortDecompression();
        
        /// <summary>
        /// Members from here down carry no DispId. They are reached only through the interface that
        /// declares them, by vtable slot, so their order there matters, not here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string GetUserName();
        
        /// <summary>
        /// For a BStr return value the runtime builds a managed string from the returned BSTR and
        /// then frees the BSTR. The caller receives an ordinary string and owns no native memory.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string GetUserKey();
        
        /// <summary>
        /// There is no MarshalAs on the bool return. In COM interop the runtime then assumes the
        /// VARIANT_BOOL form, so the component's answer must use that form to read correctly.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool IsUserRegistered();
        
        /// <summary>
        /// Same bool marshalling as IsUserRegistered, with no arguments.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool IsExpired();
        
        /// <summary>
        /// The user name comes first and the key second, both as BSTRs. Since both are strings the
        /// compiler cannot catch a swapped order. The method returns void, so success is not
        /// reported through a return value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void AttemptRegisterUser(
                        [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrUserName, 
                        [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrUserKey);
        
        /// <summary>
        /// The int passes through unchanged; this side enforces no range on it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int GetDaysLeft();
        
        /// <summary>
        /// Same default bool marshalling as the other bool-returning members.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool IsClockBack();
        
        /// <summary>
        /// Paired with IsClockBack; both take no arguments and return bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool IsClockForward();
        
        /// <summary>
        /// Takes a single BSTR and returns nothing. It is the last member of the wrapper class.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void FixClock(
                        [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFixClockKey);
    }
    
    /// <summary>
    /// Outgoing event interface that the component calls on subscribers. Because it is
    /// IDispatch-based, calls arrive by DispId, not by method name or position. TypeLibType 4096
    /// marks it as dispatchable.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("6E540ABA-B07E-4881-887F-D11EDB487126")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4096)))]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    public interface _IMSCabEvents {
        /// <summary>
        /// PreserveSig stops the runtime from turning a returned HRESULT into an exception. A
        /// handler's outcome is therefore not converted into an error thrown back into the
        /// component.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        void GetStatus([System.Runtime.InteropServices.In()] int lDone, [System.Runtime.InteropServices.In()] int lTotal);
        
        /// <summary>
        /// DispId 2. The component invokes event handlers by these numbers, so renumbering or
        /// reordering a DispId here silently routes the call to a different handler.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        void folderCompressed([System.Runtime.InteropServices.In()] int iErrorNo);
        
        /// <summary>
        /// DispId 3. The name FilCompressed is spelled this way in the interface, and the delegate
        /// and event names follow it. The file name arrives as a BSTR and reaches the handler as a
        /// managed string.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        void FilCompressed([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);
        
        /// <summary>
        /// DispId 4. It carries no arguments, so a handler learns only that the event happened.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        void CancelCompression();
        
        /// <summary>
        /// DispId 5. It is the only completion event in this interface; there is no matching
        /// compression-complete member beside folderCompressed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        void DecompressionComplete();
        
        /// <summary>
        /// DispId 6. Unlike GetStatus (DispId 1), it passes only the done count and no total.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        void ShowStatus([System.Runtime.InteropServices.In()] int lDone);
        
        /// <summary>
        /// DispId 7. It passes a single maximum; a handler that pairs it with ShowStatus gets the
        /// total separately from the running count.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        void setMaxOfProgressbar([System.Runtime.InteropServices.In()] int lMax);
        
        /// <summary>
        /// DispId 8. Like CancelCompression it takes no arguments.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        void CancelDecompression();
        
        /// <summary>
        /// DispId 9. The extracted file name arrives by BSTR, marshalled the same way as
        /// FilCompressed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        void FileExtracted([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrExtractedFile);
        
        /// <summary>
        /// DispId 10. The error number is passed as a raw int, and no meaning for its values is
        /// defined on this side.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        void RaiseError([System.Runtime.InteropServices.In()] int iErrorNo);
        
        /// <summary>
        /// DispId 11, separate from RaiseError, so a handler can tell compression errors from
        /// decompression errors by which event fired.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        void RaiseErrorDecompression([System.Runtime.InteropServices.In()] int iErrorNo);
    }
    
    /// <summary>
    /// Handler delegates for the events. ComVisible(false) keeps them out of any exported type
    /// library. Each signature must match its _IMSCabEvents method parameter for parameter, or the
    /// event sink cannot bind the handler.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _IMSCabEvents_CancelCompressionEventHandler();
    
    /// <summary>
    /// Parameterless, like the CancelDecompression method it mirrors.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _IMSCabEvents_CancelDecompressionEventHandler();
    
    /// <summary>
    /// Parameterless, matching DecompressionComplete (DispId 5).
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _IMSCabEvents_DecompressionCompleteEventHandler();
    
    /// <summary>
    /// The BStr attribute mirrors the event method. The file name reaches the handler as an
    /// ordinary managed string.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _IMSCabEvents_FilCompressedEventHandler([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);
    
    /// <summary>
    /// Mirrors FileExtracted. The handler receives a managed string, and the BSTR it came from is
    /// released by the runtime.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _IMSCabEvents_FileExtractedEventHandler([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrExtractedFile);
    
    /// <summary>
    /// The two ints keep the order of GetStatus, done first and total second. Swapping them would
    /// still bind, because both are int.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _IMSCabEvents_GetStatusEventHandler([System.Runtime.InteropServices.In()] int lDone, [System.Runtime.InteropServices.In()] int lTotal);
    
    /// <summary>
    /// Single int, matching RaiseErrorDecompression (DispId 11).
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _IMSCabEvents_RaiseErrorDecompressionEventHandler([System.Runtime.InteropServices.In()] int iErrorNo);
    
    /// <summary>
    /// Single int, matching RaiseError (DispId 10).
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _IMSCabEvents_RaiseErrorEventHandler([System.Runtime.InteropServices.In()] int iErrorNo);
    
    /// <summary>
    /// One int, matching ShowStatus, which sends no total.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _IMSCabEvents_ShowStatusEventHandler([System.Runtime.InteropServices.In()] int lDone);
    
    /// <summary>
    /// Single int; the parameter name follows the event method's iErrorNo.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _IMSCabEvents_folderCompressedEventHandler([System.Runtime.InteropServices.In()] int iErrorNo);
    
    /// <summary>
    /// Single int, matching setMaxOfProgressbar (DispId 7). It is the last delegate in the
    /// namespace.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _IMSCabEvents_setMaxOfProgressbarEventHandler([System.Runtime.InteropServices.In()] int lMax);
}
