namespace USECABLib
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interface: what a caller names to create the component (new MSCab() creates
    /// MSCabClass) and what carries the component's events.
    /// </summary>
    [ComImport]
    [Guid("B5F6C1FC-B372-4169-9106-13406CB8F915")]
    [CoClass(typeof(MSCabClass))]
    public interface MSCab : IMSCab, _IMSCabEvents_Event
    {
    }

    /// <summary>
    /// The .NET events of the component's outgoing interface _IMSCabEvents. Adding a handler goes
    /// through _IMSCabEvents_EventProvider, which advises a sink helper on the connection point.
    /// </summary>
    [ComEventInterface(typeof(_IMSCabEvents), typeof(_IMSCabEvents_EventProvider))]
    [TypeLibType((short)16)]
    [ComVisible(false)]
    public interface _IMSCabEvents_Event
    {
        event _IMSCabEvents_GetStatusEventHandler GetStatus;
        event _IMSCabEvents_folderCompressedEventHandler folderCompressed;
        event _IMSCabEvents_FilCompressedEventHandler FilCompressed;
        event _IMSCabEvents_CancelCompressionEventHandler CancelCompression;
        event _IMSCabEvents_DecompressionCompleteEventHandler DecompressionComplete;
        event _IMSCabEvents_ShowStatusEventHandler ShowStatus;
        event _IMSCabEvents_setMaxOfProgressbarEventHandler setMaxOfProgressbar;
        event _IMSCabEvents_CancelDecompressionEventHandler CancelDecompression;
        event _IMSCabEvents_FileExtractedEventHandler FileExtracted;
        event _IMSCabEvents_RaiseErrorEventHandler RaiseError;
        event _IMSCabEvents_RaiseErrorDecompressionEventHandler RaiseErrorDecompression;
    }

    public partial class MSCabClass
    {
        public virtual extern event _IMSCabEvents_GetStatusEventHandler GetStatus;
        public virtual extern event _IMSCabEvents_folderCompressedEventHandler folderCompressed;
        public virtual extern event _IMSCabEvents_FilCompressedEventHandler FilCompressed;
        public virtual extern event _IMSCabEvents_CancelCompressionEventHandler CancelCompression;
        public virtual extern event _IMSCabEvents_DecompressionCompleteEventHandler DecompressionComplete;
        public virtual extern event _IMSCabEvents_ShowStatusEventHandler ShowStatus;
        public virtual extern event _IMSCabEvents_setMaxOfProgressbarEventHandler setMaxOfProgressbar;
        public virtual extern event _IMSCabEvents_CancelDecompressionEventHandler CancelDecompression;
        public virtual extern event _IMSCabEvents_FileExtractedEventHandler FileExtracted;
        public virtual extern event _IMSCabEvents_RaiseErrorEventHandler RaiseError;
        public virtual extern event _IMSCabEvents_RaiseErrorDecompressionEventHandler RaiseErrorDecompression;
    }

    /// <summary>
    /// The sink that the provider advises: the component calls its _IMSCabEvents methods, and each
    /// passes the call on to the one delegate that the helper was made for.
    /// </summary>
    internal sealed partial class _IMSCabEvents_SinkHelper : _IMSCabEvents
    {
        public _IMSCabEvents_RaiseErrorDecompressionEventHandler m_RaiseErrorDecompressionDelegate;
        public _IMSCabEvents_RaiseErrorEventHandler m_RaiseErrorDelegate;
        public _IMSCabEvents_FileExtractedEventHandler m_FileExtractedDelegate;
        public _IMSCabEvents_CancelDecompressionEventHandler m_CancelDecompressionDelegate;
        public _IMSCabEvents_setMaxOfProgressbarEventHandler m_setMaxOfProgressbarDelegate;
        public _IMSCabEvents_ShowStatusEventHandler m_ShowStatusDelegate;
        public _IMSCabEvents_DecompressionCompleteEventHandler m_DecompressionCompleteDelegate;
        public _IMSCabEvents_CancelCompressionEventHandler m_CancelCompressionDelegate;
        public _IMSCabEvents_FilCompressedEventHandler m_FilCompressedDelegate;
        public _IMSCabEvents_folderCompressedEventHandler m_folderCompressedDelegate;
        public _IMSCabEvents_GetStatusEventHandler m_GetStatusDelegate;
    }

    internal sealed partial class _IMSCabEvents_EventProvider : _IMSCabEvents_Event
    {
        /// <summary>
        /// Unadvises every helper still advised and lets go of the connection point; Dispose calls it.
        /// </summary>
        public void Finalize()
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint != null)
                {
                    foreach (_IMSCabEvents_SinkHelper sinkHelper in this.m_aEventSinkHelpers)
                    {
                        this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                    }
                    this.m_aEventSinkHelpers = null;
                    this.m_ConnectionPoint = null;
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
    }
}
