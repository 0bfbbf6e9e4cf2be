/*
 * Connects .NET event handlers to the COM connection point of the object passed to the
 * constructor. The first add on any event calls Init, which finds one connection point on the
 * container and creates the sink-helper list that all 11 events share. Each add then advises a new
 * sink helper, stores the returned cookie and the handler on it, and appends it to the list. Each
 * remove finds the first helper whose field for that event equals the handler, unadvises it by
 * cookie, and drops the whole connection state when the last helper goes, so the next add starts
 * again with Init. Every accessor locks on the provider instance.
 */
namespace USECABLib
{
    using System;
    using System.Runtime.InteropServices;
    using System.Collections;

    //provider that connects event handlers to the component's connection point
    internal sealed partial class _IMSCabEvents_EventProvider : IDisposable
    {
        /// <summary>
        /// Holds one sink helper per subscription for every event. Each helper carries its Advise
        /// cookie and the delegate field that its add accessor set. The list is null until Init
        /// runs and goes back to null when the last helper is removed.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Set once by the constructor and never cleared, so Init can look up the connection point
        /// again after a full unsubscribe.
        /// </summary>
        private System.Runtime.InteropServices.UCOMIConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Null means not connected. Add accessors test it to decide whether to call Init, and a
        /// remove sets it back to null together with the list when the list is emptied.
        /// </summary>
        private System.Runtime.InteropServices.UCOMIConnectionPoint m_ConnectionPoint;

        //delegate for getting notified for event RaiseErrorDecompression()
        public event global::USECABLib._IMSCabEvents_RaiseErrorDecompressionEventHandler RaiseErrorDecompression
        {
            // Each call makes its own COM subscription. Adding the same delegate twice yields two
            // helpers with two cookies, and each later remove undoes only one of them.
            add
            {
                // Locking on this serializes every add and remove across all events, so Init runs
                // only once per connection and the shared list is never changed concurrently.
                System.Threading.Monitor.Enter(this);
                try
                {
                    //call init if not already done
                    if (this.m_ConnectionPoint == null)
                    {
                        // This is the lazy connection step. It runs on the very first add, and
                        // again on the first add after the last handler of any event was removed.
                        this.Init();
                    }
                    global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                    // A fresh helper per subscription means the cookie below identifies exactly
                    // this handler's registration.
                    sinkHelper = new global::USECABLib._IMSCabEvents_SinkHelper();
                    //add a sink helper and advise
                    System.Int32 cookie;
                    // Registers the helper with the connection point. The returned cookie is the
                    // only handle Unadvise accepts later, so it must be kept on the helper.
                    this.m_ConnectionPoint.Advise(sinkHelper,out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    // Only this event's field is set, which lets the remove loops of the other
                    // events skip this helper through their null checks.
                    sinkHelper.m_RaiseErrorDecompressionDelegate = value;
                    // The helper is listed only after Advise returned. If Advise throws, nothing
                    // is added and the finally block still releases the lock.
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally
                {
                    // Runs even when Init or Advise throws, so a failed subscription never leaves
                    // the provider locked.
                    System.Threading.Monitor.Exit(this);
                }
            }
            // Removes at most one subscription: the first helper in list order whose field for
            // this event equals the handler.
            remove
            {
                // Takes the same lock as the add accessors, so a remove cannot interleave with
                // Init or with another list change.
                System.Threading.Monitor.Enter(this);
                try
                {
                    // The list is null before any add or after the last remove, giving a count of
                    // 0. The loop is then skipped and removing an unknown handler does nothing.
                    int eventSinkCount = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                    //walk the existing sink helpers, looking for the requested delegate
                    for (int i=0; (i < eventSinkCount); i++)
                    {
                        global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                        // Every entry was added as this helper type by an add accessor, so the
                        // cast holds.
                        sinkHelper = ((global::USECABLib._IMSCabEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        // Helpers made for other events have this field null and are skipped. A
                        // null handler never matches, because Equals(null) is false. Delegate
                        // equality compares target and method, so a handler built again from the
                        // same method and instance still matches.
                        if ((sinkHelper.m_RaiseErrorDecompressionDelegate != null) && (sinkHelper.m_RaiseErrorDecompressionDelegate.Equals(value) == true))
                        {
                            //remove the sink helper and unadvise
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            // Uses the cookie saved at add time to end exactly this helper's COM
                            // registration.
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // eventSinkCount is the list size before RemoveAt and counts helpers
                            // of all events. A value above 1 means other subscriptions remain, so
                            // the connection is kept. Breaking right away also avoids the index
                            // shift that RemoveAt caused.
                            if (eventSinkCount > 1)
                            {
                                break;
                            }
                            // Only reached when this was the last helper: with count 1 the list is
                            // now empty. For example, with three handlers spread over two events,
                            // the first two removes break at the check above and the third resets
                            // both fields here, so the next add calls Init again.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
                finally
                {
                    // Releases the lock on every path, including an exception thrown by Unadvise.
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        //delegate for getting notified for event RaiseError()
        public event global::USECABLib._IMSCabEvents_RaiseErrorEventHandler RaiseError
        {
            // Same scheme as the other add accessors, but the handler is stored in the RaiseError
            // field of the helper.
            add
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    //call init if not already done
                    if (this.m_ConnectionPoint == null)
                    {
                        // Needed because a previous remove of the last handler of any event can
                        // have reset the connection point to null.
                        this.Init();
                    }
                    global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                    sinkHelper = new global::USECABLib._IMSCabEvents_SinkHelper();
                    //add a sink helper and advise
                    System.Int32 cookie;
                    // The connection point is shared with every other event. Its cookies differ
                    // per helper, not per event.
                    this.m_ConnectionPoint.Advise(sinkHelper,out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_RaiseErrorDelegate = value;
                    // The shared list now also counts this helper, which keeps the connection
                    // alive when handlers of other events are removed.
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    // Counts helpers of all events, not just RaiseError handlers.
                    int eventSinkCount = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                    //walk the existing sink helpers, looking for the requested delegate
                    for (int i=0; (i < eventSinkCount); i++)
                    {
                        global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                        sinkHelper = ((global::USECABLib._IMSCabEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        // Matches only on the RaiseError field, so a delegate that is also
                        // subscribed to another event through a separate add stays subscribed
                        // there.
                        if ((sinkHelper.m_RaiseErrorDelegate != null) && (sinkHelper.m_RaiseErrorDelegate.Equals(value) == true))
                        {
                            //remove the sink helper and unadvise
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // For example, with two RaiseError handlers and no others, removing
                            // one sees a count of 2 and breaks. Removing the second then sees a
                            // count of 1.
                            if (eventSinkCount > 1)
                            {
                                break;
                            }
                            // Clearing both fields returns the provider to its constructed state,
                            // apart from the container reference.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        //delegate for getting notified for event FileExtracted()
        public event global::USECABLib._IMSCabEvents_FileExtractedEventHandler FileExtracted
        {
            // Identical pattern, with the handler kept in the FileExtracted field.
            add
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    //call init if not already done
                    if (this.m_ConnectionPoint == null)
                    {
                        // Init also replaces m_aEventSinkHelpers with a new empty list. It is only
                        // called while m_ConnectionPoint is null, which is when the list is null
                        // too, so no live helpers are dropped.
                        this.Init();
                    }
                    global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                    sinkHelper = new global::USECABLib._IMSCabEvents_SinkHelper();
                    //add a sink helper and advise
                    System.Int32 cookie;
                    // If this call throws, no helper is added. The connection point obtained by
                    // Init stays set, together with its empty list.
                    this.m_ConnectionPoint.Advise(sinkHelper,out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_FileExtractedDelegate = value;
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    int eventSinkCount = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                    //walk the existing sink helpers, looking for the requested delegate
                    for (int i=0; (i < eventSinkCount); i++)
                    {
                        global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                        sinkHelper = ((global::USECABLib._IMSCabEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        // The first match in list order wins. With two identical FileExtracted
                        // subscriptions, the earlier one is removed first.
                        if ((sinkHelper.m_FileExtractedDelegate != null) && (sinkHelper.m_FileExtractedDelegate.Equals(value) == true))
                        {
                            //remove the sink helper and unadvise
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            // Unadvise comes after the list removal, inside the lock, so no other
                            // accessor sees the list and the COM registration out of step.
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (eventSinkCount > 1)
                            {
                                break;
                            }
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        //delegate for getting notified for event CancelDecompression()
        public event global::USECABLib._IMSCabEvents_CancelDecompressionEventHandler CancelDecompression
        {
            // Subscribes a CancelDecompression handler through its own helper and cookie.
            add
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    //call init if not already done
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                    sinkHelper = new global::USECABLib._IMSCabEvents_SinkHelper();
                    //add a sink helper and advise
                    System.Int32 cookie;
                    // The out cookie is assigned to the helper right after the call, before the
                    // helper enters the list.
                    this.m_ConnectionPoint.Advise(sinkHelper,out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_CancelDecompressionDelegate = value;
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    int eventSinkCount = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                    //walk the existing sink helpers, looking for the requested delegate
                    for (int i=0; (i < eventSinkCount); i++)
                    {
                        global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                        sinkHelper = ((global::USECABLib._IMSCabEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        // Helpers for the other events fail the null check here, so they are left
                        // in place.
                        if ((sinkHelper.m_CancelDecompressionDelegate != null) && (sinkHelper.m_CancelDecompressionDelegate.Equals(value) == true))
                        {
                            //remove the sink helper and unadvise
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (eventSinkCount > 1)
                            {
                                break;
                            }
                            // Reached only when the removed helper was the sole entry, counting
                            // all events.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        //delegate for getting notified for event setMaxOfProgressbar()
        public event global::USECABLib._IMSCabEvents_setMaxOfProgressbarEventHandler setMaxOfProgressbar
        {
            // Same add pattern for setMaxOfProgressbar, with the handler in its own helper field.
            add
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    //call init if not already done
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                    sinkHelper = new global::USECABLib._IMSCabEvents_SinkHelper();
                    //add a sink helper and advise
                    System.Int32 cookie;
                    // Each successful Advise yields a new cookie, so repeated adds of one handler
                    // stay distinguishable.
                    this.m_ConnectionPoint.Advise(sinkHelper,out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_setMaxOfProgressbarDelegate = value;
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    int eventSinkCount = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                    //walk the existing sink helpers, looking for the requested delegate
                    for (int i=0; (i < eventSinkCount); i++)
                    {
                        global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                        sinkHelper = ((global::USECABLib._IMSCabEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        // A remove for a handler that was never added walks the whole list, finds
                        // no match and leaves the connection untouched.
                        if ((sinkHelper.m_setMaxOfProgressbarDelegate != null) && (sinkHelper.m_setMaxOfProgressbarDelegate.Equals(value) == true))
                        {
                            //remove the sink helper and unadvise
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (eventSinkCount > 1)
                            {
                                break;
                            }
                            // Resetting here means the next add of any event calls Init and looks
                            // up the connection point afresh.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        //delegate for getting notified for event ShowStatus()
        public event global::USECABLib._IMSCabEvents_ShowStatusEventHandler ShowStatus
        {
            // Same add pattern, storing the handler in the ShowStatus field.
            add
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    //call init if not already done
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                    sinkHelper = new global::USECABLib._IMSCabEvents_SinkHelper();
                    //add a sink helper and advise
                    System.Int32 cookie;
                    // The helper is registered with the shared connection point used by every
                    // event.
                    this.m_ConnectionPoint.Advise(sinkHelper,out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_ShowStatusDelegate = value;
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    int eventSinkCount = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                    //walk the existing sink helpers, looking for the requested delegate
                    for (int i=0; (i < eventSinkCount); i++)
                    {
                        global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                        sinkHelper = ((global::USECABLib._IMSCabEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        // Matching uses Equals, so a multicast delegate matches only a stored
                        // delegate with the same invocation list.
                        if ((sinkHelper.m_ShowStatusDelegate != null) && (sinkHelper.m_ShowStatusDelegate.Equals(value) == true))
                        {
                            //remove the sink helper and unadvise
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (eventSinkCount > 1)
                            {
                                break;
                            }
                            // After this, m_aEventSinkHelpers is null as well, so a remove of any
                            // event before the next add sees a count of 0.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        //delegate for getting notified for event DecompressionComplete()
        public event global::USECABLib._IMSCabEvents_DecompressionCompleteEventHandler DecompressionComplete
        {
            // Subscribes a DecompressionComplete handler using the same lazy-init, advise, then
            // list-append sequence.
            add
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    //call init if not already done
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                    sinkHelper = new global::USECABLib._IMSCabEvents_SinkHelper();
                    //add a sink helper and advise
                    System.Int32 cookie;
                    // Advise happens inside the lock, so two concurrent adds cannot both run Init
                    // or both append at once.
                    this.m_ConnectionPoint.Advise(sinkHelper,out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_DecompressionCompleteDelegate = value;
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    int eventSinkCount = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                    //walk the existing sink helpers, looking for the requested delegate
                    for (int i=0; (i < eventSinkCount); i++)
                    {
                        global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                        sinkHelper = ((global::USECABLib._IMSCabEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        // Checks the DecompressionComplete field only. A helper with a null field
                        // here belongs to a different event.
                        if ((sinkHelper.m_DecompressionCompleteDelegate != null) && (sinkHelper.m_DecompressionCompleteDelegate.Equals(value) == true))
                        {
                            //remove the sink helper and unadvise
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // The count was taken before RemoveAt, so 1 here means the list is now
                            // empty.
                            if (eventSinkCount > 1)
                            {
                                break;
                            }
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        //delegate for getting notified for event CancelCompression()
        public event global::USECABLib._IMSCabEvents_CancelCompressionEventHandler CancelCompression
        {
            // Same add pattern, with the handler stored in the CancelCompression field.
            add
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    //call init if not already done
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                    sinkHelper = new global::USECABLib._IMSCabEvents_SinkHelper();
                    //add a sink helper and advise
                    System.Int32 cookie;
                    // The cookie is what later lets the remove accessor unregister this one helper
                    // and no other.
                    this.m_ConnectionPoint.Advise(sinkHelper,out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_CancelCompressionDelegate = value;
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    int eventSinkCount = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                    //walk the existing sink helpers, looking for the requested delegate
                    for (int i=0; (i < eventSinkCount); i++)
                    {
                        global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                        sinkHelper = ((global::USECABLib._IMSCabEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        // The null guard is needed because most helpers in the shared list have
                        // this field unset.
                        if ((sinkHelper.m_CancelCompressionDelegate != null) && (sinkHelper.m_CancelCompressionDelegate.Equals(value) == true))
                        {
                            //remove the sink helper and unadvise
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (eventSinkCount > 1)
                            {
                                break;
                            }
                            // Tearing down only on the last helper keeps subscribers of other
                            // events connected.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        //delegate for getting notified for event FilCompressed()
        public event global::USECABLib._IMSCabEvents_FilCompressedEventHandler FilCompressed
        {
            // Same add pattern, with the handler stored in the FilCompressed field.
            add
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    //call init if not already done
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                    sinkHelper = new global::USECABLib._IMSCabEvents_SinkHelper();
                    //add a sink helper and advise
                    System.Int32 cookie;
                    // Registers the new helper and receives its cookie.
                    this.m_ConnectionPoint.Advise(sinkHelper,out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_FilCompressedDelegate = value;
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    int eventSinkCount = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                    //walk the existing sink helpers, looking for the requested delegate
                    for (int i=0; (i < eventSinkCount); i++)
                    {
                        global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                        sinkHelper = ((global::USECABLib._IMSCabEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        // Matches the first helper whose FilCompressed delegate equals the handler
                        // passed to remove.
                        if ((sinkHelper.m_FilCompressedDelegate != null) && (sinkHelper.m_FilCompressedDelegate.Equals(value) == true))
                        {
                            //remove the sink helper and unadvise
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (eventSinkCount > 1)
                            {
                                break;
                            }
                            // Clears the connection state because no subscriptions of any event
                            // remain.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        //delegate for getting notified for event folderCompressed()
        public event global::USECABLib._IMSCabEvents_folderCompressedEventHandler folderCompressed
        {
            // Same add pattern, with the handler stored in the folderCompressed field.
            add
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    //call init if not already done
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                    sinkHelper = new global::USECABLib._IMSCabEvents_SinkHelper();
                    //add a sink helper and advise
                    System.Int32 cookie;
                    // Registers the helper with the connection point that Init stored.
                    this.m_ConnectionPoint.Advise(sinkHelper,out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_folderCompressedDelegate = value;
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    int eventSinkCount = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                    //walk the existing sink helpers, looking for the requested delegate
                    for (int i=0; (i < eventSinkCount); i++)
                    {
                        global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                        sinkHelper = ((global::USECABLib._IMSCabEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        // Only helpers created by the folderCompressed add accessor have this
                        // field set.
                        if ((sinkHelper.m_folderCompressedDelegate != null) && (sinkHelper.m_folderCompressedDelegate.Equals(value) == true))
                        {
                            //remove the sink helper and unadvise
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (eventSinkCount > 1)
                            {
                                break;
                            }
                            // The next add on any event will call Init again.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        //delegate for getting notified for event GetStatus()
        public event global::USECABLib._IMSCabEvents_GetStatusEventHandler GetStatus
        {
            // Same add pattern, with the handler stored in the GetStatus field.
            add
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    //call init if not already done
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                    sinkHelper = new global::USECABLib._IMSCabEvents_SinkHelper();
                    //add a sink helper and advise
                    System.Int32 cookie;
                    // Registers the helper and returns the cookie kept for Unadvise.
                    this.m_ConnectionPoint.Advise(sinkHelper,out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_GetStatusDelegate = value;
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    int eventSinkCount = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                    //walk the existing sink helpers, looking for the requested delegate
                    for (int i=0; (i < eventSinkCount); i++)
                    {
                        global::USECABLib._IMSCabEvents_SinkHelper sinkHelper;
                        sinkHelper = ((global::USECABLib._IMSCabEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        // Finds the first helper whose GetStatus delegate equals the handler.
                        // Helpers of other events are skipped by the null check.
                        if ((sinkHelper.m_GetStatusDelegate != null) && (sinkHelper.m_GetStatusDelegate.Equals(value) == true))
                        {
                            //remove the sink helper and unadvise
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // Other subscriptions remain when the pre-removal count exceeds 1, so
                            // only this helper is dropped.
                            if (eventSinkCount > 1)
                            {
                                break;
                            }
                            // With the last helper gone, both fields return to null, the same
                            // state that triggers Init on the next add.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Stores the container without contacting the connection point. All COM connection work
        /// waits until the first add.
        /// </summary>
        public _IMSCabEvents_EventProvider(object objRef)
        {
            // The cast throws InvalidCastException if the object does not implement
            // UCOMIConnectionPointContainer.
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.UCOMIConnectionPointContainer)(objRef));
        }

        /// <summary>
        /// Called only from add accessors while the lock is held and m_ConnectionPoint is null, so
        /// it runs at most once per connected period.
        /// </summary>
        private void Init()
        {
            //Find the IID_IMSCabEvents connection point.
            System.Runtime.InteropServices.UCOMIConnectionPoint connectionPointLocal = null;
            // Builds the event interface ID from a fixed 16-byte array with Guid's byte-array
            // constructor. FindConnectionPoint looks up the connection point for that ID.
            System.Guid iidIMSCabEvents = new System.Guid(new byte[] {
                                          186,
                                          10,
                                          84,
                                          110,
                                          126,
                                          176,
                                          129,
                                          72,
                                          136,
                                          127,
                                          209,
                                          30,
                                          219,
                                          72,
                                          113,
                                          38});
            //retrieve the slot
            this.m_ConnectionPointContainer.FindConnectionPoint(ref iidIMSCabEvents,out connectionPointLocal);
            // Assigned only after the lookup returns. If FindConnectionPoint throws,
            // m_ConnectionPoint stays null and the next add tries Init again.
            this.m_ConnectionPoint = connectionPointLocal;
            //init sinkhelper list
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        //Dispose connection point
        public void Dispose()
        {
            // Runs Finalize directly, then the next line stops the garbage collector from running
            // the finalizer again for this instance.
            this.Finalize();
            System.GC.SuppressFinalize(this);
        }
    }

}
