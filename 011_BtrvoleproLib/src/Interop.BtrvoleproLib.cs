/*
 * Connects a COM object's outgoing event interface to .NET delegates. Each add_ method subscribes
 * one delegate: it creates a sink helper, registers it with the object's connection point through
 * Advise, and keeps the returned cookie. Each remove_ method finds the helper holding an equal
 * delegate, unregisters it with Unadvise and drops it. The connection point is looked up on the
 * first subscription and released when the last helper of any event kind is removed, so the
 * provider can be attached and detached repeatedly. Dispose or the finalizer unregisters every
 * remaining helper, and all of these paths lock on the provider instance.
 */
namespace BtrvoleproLib
{
    using System;
    using System.Runtime.InteropServices;
    
    
    /// <summary>Event SinkHelper for giving out helper classes for IConnectionPoint</summary>
    [ComVisible(false)]
    internal sealed partial class _DBtrvmacEvents_EventProvider : System.IDisposable
    {
        /// <summary>
        /// The COM object passed to the constructor, viewed as a connection point container. Only
        /// Init uses it, to find the event connection point. It is kept for the provider's whole
        /// life so that Init can run again after a full release.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Every advised sink helper, for all event kinds, in one shared list. Its Count decides in
        /// the remove_ methods whether the connection point is released. It is null before the
        /// first Init and after the last helper is removed, and each run of Init creates a fresh
        /// empty list.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// The event connection point. Null means no subscription is active, and the add_ methods
        /// use that null test to decide whether Init must run first. It is set back to null
        /// whenever it is released, whether by a remove_ method or by UnadviseAll.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Looks up the event connection point and starts a new, empty helper list. It is only
        /// called from the add_ methods, while they hold the instance lock and find
        /// m_ConnectionPoint null. A connection point is therefore never looked up again without
        /// the earlier one having been released.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tmp = null;
            // The IID of the event interface, given as raw bytes in the layout the Guid byte-array
            // constructor expects. The container is asked for the connection point of exactly this
            // interface.
            System.Guid g_IID = new System.Guid(new byte[] {
                        218,
                        115,
                        112,
                        205,
                        195,
                        200,
                        209,
                        17,
                        189,
                        73,
                        0,
                        64,
                        246,
                        184,
                        250,
                        107});
            // If this lookup throws, m_ConnectionPoint stays null and no list is created. The
            // exception then leaves the add_ call, and the next add_ call tries Init again.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref g_IID, out tmp);
            this.m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)tmp);
            // The list is created only after the connection point has been set. In the add and
            // remove paths this keeps the two fields either both set or both null.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Stores the container without making any COM call; no connection point is looked up until
        /// the first handler is added. The cast throws InvalidCastException when the object does
        /// not implement IConnectionPointContainer. A null object passes this cast and only fails
        /// once Init calls FindConnectionPoint on it.
        /// </summary>
        public _DBtrvmacEvents_EventProvider(object ContainerControl)
        {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(ContainerControl));
        }
        
        /// <summary>
        /// Subscribes one Reposition handler. Each call advises a new helper, so adding the same
        /// delegate twice gives two helpers with two cookies, and each remove_Reposition call drops
        /// only one of them. Every add_ method below repeats these steps and differs only in which
        /// delegate field it sets on the helper.
        /// </summary>
        public void add_Reposition(_DBtrvmacEvents_RepositionEventHandler EventSink)
        {
            // Locking on the instance serializes every add_, remove_ and UnadviseAll call. This
            // stops the null test, Init and the list update from interleaving between threads.
            System.Threading.Monitor.Enter(this);
            try
            {
                // This is the first subscription of any event kind, or the first after all helpers
                // were removed. The connection point must be found before Advise can be called.
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                // A new helper is made per subscription. The connection point holds this helper
                // object as its sink, and remove_Reposition later matches on the helper's delegate
                // field and unregisters it by its cookie.
                _DBtrvmacEvents_SinkHelper helper = new _DBtrvmacEvents_SinkHelper();
                int cookie = default(int);
                // Advise registers the helper and returns a cookie identifying this one
                // registration. If Advise throws, the helper never reaches the list, and the
                // finally block still releases the lock.
                this.m_ConnectionPoint.Advise(helper, out cookie);
                // The cookie is kept on the helper because Unadvise needs exactly this value to
                // end the registration.
                helper.m_dwCookie = cookie;
                helper.m_RepositionDelegate = EventSink;
                // Only helpers whose Advise call succeeded reach the list, so every entry carries
                // a cookie that UnadviseAll can use.
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                // Exit runs in finally so that the lock is released even when Init or Advise
                // throws.
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes one Reposition handler by finding the first helper whose Reposition
        /// delegate equals EventSink. Delegate equality compares target and method, so a separately
        /// built delegate for the same method on the same object also matches. When nothing
        /// matches, or nothing was ever added, the call changes nothing.
        /// </summary>
        public void remove_Reposition(_DBtrvmacEvents_RepositionEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // A null list means no subscription is active, so there is nothing to remove.
                if ((this.m_aEventSinkHelpers != null))
                {
                    // cnt is the total number of helpers of every event kind, read before any
                    // removal. The loop stops at its first match, so removing an item inside the
                    // loop never lets the index run past the shortened list.
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index++)
                    {
                        _DBtrvmacEvents_SinkHelper helper = ((_DBtrvmacEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        // Helpers created by other add_ methods leave this delegate field null, so
                        // the null test skips them before Equals is called.
                        if (((helper.m_RepositionDelegate != null) 
                                    && helper.m_RepositionDelegate.Equals(EventSink)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            // Unadvise takes the cookie saved by add_Reposition and ends the
                            // connection point's registration of this helper.
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // cnt == 1 means the helper just removed was the last one of any kind.
                            // For example, with one Reposition and one MouseUp helper, removing
                            // Reposition sees cnt 2 and keeps the connection point; removing
                            // MouseUp afterwards sees cnt 1 and releases it.
                            if ((cnt == 1))
                            {
                                // ReleaseComObject drops the runtime wrapper's reference to the
                                // connection point. Nulling both fields then returns the provider
                                // to its starting state, so the next add_ call runs Init again.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            // Only the first matching helper is removed per call; any duplicate
                            // registrations stay advised.
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes one Validate handler with the same steps as add_Reposition, storing the
        /// delegate in the helper's Validate field, which remove_Validate matches on.
        /// </summary>
        public void add_Validate(_DBtrvmacEvents_ValidateEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // Init runs here whenever no handler of any kind is currently subscribed, even if
                // handlers were added and removed earlier.
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _DBtrvmacEvents_SinkHelper helper = new _DBtrvmacEvents_SinkHelper();
                // The 0 from default(int) is only a starting value; Advise's out parameter
                // overwrites it whenever the call returns normally.
                int cookie = default(int);
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ValidateDelegate = EventSink;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes the first Validate helper whose delegate equals EventSink and leaves
        /// helpers for other events untouched.
        /// </summary>
        public void remove_Validate(_DBtrvmacEvents_ValidateEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index++)
                    {
                        // The list only ever receives helpers from the add_ methods, so this cast
                        // succeeds for every entry.
                        _DBtrvmacEvents_SinkHelper helper = ((_DBtrvmacEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_ValidateDelegate != null) 
                                    && helper.m_ValidateDelegate.Equals(EventSink)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // For example, after add_Validate and add_DataError, removing Validate
                            // sees cnt 2 and keeps the connection point. Removing DataError next
                            // sees cnt 1 and releases it.
                            if ((cnt == 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes one DataError handler; the helper keeps the delegate in its DataError field
        /// and its own cookie.
        /// </summary>
        public void add_DataError(_DBtrvmacEvents_DataErrorEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _DBtrvmacEvents_SinkHelper helper = new _DBtrvmacEvents_SinkHelper();
                int cookie = default(int);
                // Each helper receives its own cookie, so helpers for different events on the same
                // connection point can be unregistered one at a time.
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_DataErrorDelegate = EventSink;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes one DataError handler; a delegate that was never added leaves the list and
        /// the connection point as they were.
        /// </summary>
        public void remove_DataError(_DBtrvmacEvents_DataErrorEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index++)
                    {
                        _DBtrvmacEvents_SinkHelper helper = ((_DBtrvmacEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        // With duplicate registrations the scan from index 0 finds the earliest
                        // one, so handlers are removed in the order they were added.
                        if (((helper.m_DataErrorDelegate != null) 
                                    && helper.m_DataErrorDelegate.Equals(EventSink)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((cnt == 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes one OpenRecordSource handler, creating the connection point first if no
        /// subscription is active.
        /// </summary>
        public void add_OpenRecordSource(_DBtrvmacEvents_OpenRecordSourceEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                // The helper starts with every delegate field null; only the OpenRecordSource
                // field is set, and that is the field remove_OpenRecordSource checks.
                _DBtrvmacEvents_SinkHelper helper = new _DBtrvmacEvents_SinkHelper();
                int cookie = default(int);
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OpenRecordSourceDelegate = EventSink;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes the first OpenRecordSource helper whose delegate equals EventSink.
        /// </summary>
        public void remove_OpenRecordSource(_DBtrvmacEvents_OpenRecordSourceEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index++)
                    {
                        _DBtrvmacEvents_SinkHelper helper = ((_DBtrvmacEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_OpenRecordSourceDelegate != null) 
                                    && helper.m_OpenRecordSourceDelegate.Equals(EventSink)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // cnt counts helpers for all events, so remaining helpers of other
                            // kinds keep the connection point alive.
                            if ((cnt == 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes one WriteToDatabase handler using the shared connection point and helper
        /// list.
        /// </summary>
        public void add_WriteToDatabase(_DBtrvmacEvents_WriteToDatabaseEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _DBtrvmacEvents_SinkHelper helper = new _DBtrvmacEvents_SinkHelper();
                int cookie = default(int);
                // A failure inside Advise leaves the list unchanged, so no entry without a valid
                // cookie is stored.
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_WriteToDatabaseDelegate = EventSink;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes one WriteToDatabase handler. Because the helper is removed before Unadvise
        /// is called, a throwing Unadvise still leaves it out of the list.
        /// </summary>
        public void remove_WriteToDatabase(_DBtrvmacEvents_WriteToDatabaseEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index++)
                    {
                        _DBtrvmacEvents_SinkHelper helper = ((_DBtrvmacEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_WriteToDatabaseDelegate != null) 
                                    && helper.m_WriteToDatabaseDelegate.Equals(EventSink)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((cnt == 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes one ExportRecord handler; a null EventSink is stored as is, and such a helper
        /// is never matched by remove_ExportRecord because of its null check.
        /// </summary>
        public void add_ExportRecord(_DBtrvmacEvents_ExportRecordEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _DBtrvmacEvents_SinkHelper helper = new _DBtrvmacEvents_SinkHelper();
                int cookie = default(int);
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ExportRecordDelegate = EventSink;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes the first ExportRecord helper whose delegate equals EventSink.
        /// </summary>
        public void remove_ExportRecord(_DBtrvmacEvents_ExportRecordEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index++)
                    {
                        _DBtrvmacEvents_SinkHelper helper = ((_DBtrvmacEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_ExportRecordDelegate != null) 
                                    && helper.m_ExportRecordDelegate.Equals(EventSink)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Release happens only when this removal empties the whole list;
                            // otherwise m_ConnectionPoint stays set for the other helpers.
                            if ((cnt == 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes one ExportField handler, registering a new helper and keeping its cookie.
        /// </summary>
        public void add_ExportField(_DBtrvmacEvents_ExportFieldEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _DBtrvmacEvents_SinkHelper helper = new _DBtrvmacEvents_SinkHelper();
                int cookie = default(int);
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ExportFieldDelegate = EventSink;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes one ExportField handler by delegate equality. A list that was already set
        /// to null by an earlier last removal makes this a no-op.
        /// </summary>
        public void remove_ExportField(_DBtrvmacEvents_ExportFieldEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index++)
                    {
                        _DBtrvmacEvents_SinkHelper helper = ((_DBtrvmacEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_ExportFieldDelegate != null) 
                                    && helper.m_ExportFieldDelegate.Equals(EventSink)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((cnt == 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes one ExportError handler, following the same Init-then-Advise order as every
        /// add_ method.
        /// </summary>
        public void add_ExportError(_DBtrvmacEvents_ExportErrorEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _DBtrvmacEvents_SinkHelper helper = new _DBtrvmacEvents_SinkHelper();
                int cookie = default(int);
                // Advise must come after Init, because on the first subscription m_ConnectionPoint
                // is null until Init sets it.
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ExportErrorDelegate = EventSink;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes the first ExportError helper whose delegate equals EventSink.
        /// </summary>
        public void remove_ExportError(_DBtrvmacEvents_ExportErrorEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index++)
                    {
                        _DBtrvmacEvents_SinkHelper helper = ((_DBtrvmacEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_ExportErrorDelegate != null) 
                                    && helper.m_ExportErrorDelegate.Equals(EventSink)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((cnt == 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes one ExportFieldError handler, holding the instance lock for the whole Init,
        /// Advise and list update.
        /// </summary>
        public void add_ExportFieldError(_DBtrvmacEvents_ExportFieldErrorEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _DBtrvmacEvents_SinkHelper helper = new _DBtrvmacEvents_SinkHelper();
                int cookie = default(int);
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ExportFieldErrorDelegate = EventSink;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes one ExportFieldError handler; the index of the match is the position at
        /// which add_ appended it, shifted by any earlier removals.
        /// </summary>
        public void remove_ExportFieldError(_DBtrvmacEvents_ExportFieldErrorEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index++)
                    {
                        _DBtrvmacEvents_SinkHelper helper = ((_DBtrvmacEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_ExportFieldErrorDelegate != null) 
                                    && helper.m_ExportFieldErrorDelegate.Equals(EventSink)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((cnt == 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes one ImportRecord handler with its own helper and cookie.
        /// </summary>
        public void add_ImportRecord(_DBtrvmacEvents_ImportRecordEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _DBtrvmacEvents_SinkHelper helper = new _DBtrvmacEvents_SinkHelper();
                int cookie = default(int);
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ImportRecordDelegate = EventSink;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes one ImportRecord handler; if it was the only helper left, the connection
        /// point is released too.
        /// </summary>
        public void remove_ImportRecord(_DBtrvmacEvents_ImportRecordEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index++)
                    {
                        _DBtrvmacEvents_SinkHelper helper = ((_DBtrvmacEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_ImportRecordDelegate != null) 
                                    && helper.m_ImportRecordDelegate.Equals(EventSink)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((cnt == 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes one ImportField handler; the list grows by one entry per call.
        /// </summary>
        public void add_ImportField(_DBtrvmacEvents_ImportFieldEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _DBtrvmacEvents_SinkHelper helper = new _DBtrvmacEvents_SinkHelper();
                int cookie = default(int);
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ImportFieldDelegate = EventSink;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes the first ImportField helper whose delegate equals EventSink.
        /// </summary>
        public void remove_ImportField(_DBtrvmacEvents_ImportFieldEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index++)
                    {
                        _DBtrvmacEvents_SinkHelper helper = ((_DBtrvmacEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_ImportFieldDelegate != null) 
                                    && helper.m_ImportFieldDelegate.Equals(EventSink)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((cnt == 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes one ImportError handler through the same lazily created connection point.
        /// </summary>
        public void add_ImportError(_DBtrvmacEvents_ImportErrorEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _DBtrvmacEvents_SinkHelper helper = new _DBtrvmacEvents_SinkHelper();
                int cookie = default(int);
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ImportErrorDelegate = EventSink;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes one ImportError handler; other helpers keep their cookies and stay advised.
        /// </summary>
        public void remove_ImportError(_DBtrvmacEvents_ImportErrorEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index++)
                    {
                        _DBtrvmacEvents_SinkHelper helper = ((_DBtrvmacEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_ImportErrorDelegate != null) 
                                    && helper.m_ImportErrorDelegate.Equals(EventSink)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((cnt == 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes one ImportFieldError handler, running Init first when no subscription is
        /// active.
        /// </summary>
        public void add_ImportFieldError(_DBtrvmacEvents_ImportFieldErrorEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _DBtrvmacEvents_SinkHelper helper = new _DBtrvmacEvents_SinkHelper();
                int cookie = default(int);
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ImportFieldErrorDelegate = EventSink;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes the first ImportFieldError helper whose delegate equals EventSink.
        /// </summary>
        public void remove_ImportFieldError(_DBtrvmacEvents_ImportFieldErrorEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index++)
                    {
                        _DBtrvmacEvents_SinkHelper helper = ((_DBtrvmacEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_ImportFieldErrorDelegate != null) 
                                    && helper.m_ImportFieldErrorDelegate.Equals(EventSink)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((cnt == 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes one ExportDataError handler; the helper keeps the delegate in its
        /// ExportDataError field.
        /// </summary>
        public void add_ExportDataError(_DBtrvmacEvents_ExportDataErrorEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _DBtrvmacEvents_SinkHelper helper = new _DBtrvmacEvents_SinkHelper();
                int cookie = default(int);
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ExportDataErrorDelegate = EventSink;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes one ExportDataError handler, releasing the connection point when it was the
        /// last helper of any kind.
        /// </summary>
        public void remove_ExportDataError(_DBtrvmacEvents_ExportDataErrorEventHandler EventSink)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index++)
                    {
                        _DBtrvmacEvents_SinkHelper helper = ((_DBtrvmacEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_ExportDataErrorDelegate != null) 
                                    && helper.m_ExportDataErrorDelegate.Equals(EventSink)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((cnt == 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        ///MouseUp  </summary>
        public void add_MouseUp(_DBtrvmacEvents_MouseUpEventHandler EventSink)
        {
            // Subscribes one MouseUp handler with the same Init, Advise and list steps as the
            // other add_ methods.
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _DBtrvmacEvents_SinkHelper helper = new _DBtrvmacEvents_SinkHelper();
                int cookie = default(int);
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_MouseUpDelegate = EventSink;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        ///MouseUp  </summary>
        public void remove_MouseUp(_DBtrvmacEvents_MouseUpEventHandler EventSink)
        {
            // Unsubscribes the first MouseUp helper whose delegate equals EventSink.
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index++)
                    {
                        _DBtrvmacEvents_SinkHelper helper = ((_DBtrvmacEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_MouseUpDelegate != null) 
                                    && helper.m_MouseUpDelegate.Equals(EventSink)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // For example, after three MouseUp subscriptions, removals see cnt 3,
                            // then 2, then 1, and only the third removal releases the connection
                            // point.
                            if ((cnt == 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        ///MouseDown  </summary>
        public void add_MouseDown(_DBtrvmacEvents_MouseDownEventHandler EventSink)
        {
            // Subscribes one MouseDown handler, advising a new helper on the shared connection
            // point.
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _DBtrvmacEvents_SinkHelper helper = new _DBtrvmacEvents_SinkHelper();
                int cookie = default(int);
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_MouseDownDelegate = EventSink;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        ///MouseDown  </summary>
        public void remove_MouseDown(_DBtrvmacEvents_MouseDownEventHandler EventSink)
        {
            // Unsubscribes one MouseDown handler; a handler added twice needs two calls to be
            // fully removed.
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index++)
                    {
                        _DBtrvmacEvents_SinkHelper helper = ((_DBtrvmacEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_MouseDownDelegate != null) 
                                    && helper.m_MouseDownDelegate.Equals(EventSink)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((cnt == 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        ///MouseMove  </summary>
        public void add_MouseMove(_DBtrvmacEvents_MouseMoveEventHandler EventSink)
        {
            // Subscribes one MouseMove handler and stores the helper with its cookie.
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _DBtrvmacEvents_SinkHelper helper = new _DBtrvmacEvents_SinkHelper();
                int cookie = default(int);
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_MouseMoveDelegate = EventSink;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        ///MouseMove  </summary>
        public void remove_MouseMove(_DBtrvmacEvents_MouseMoveEventHandler EventSink)
        {
            // Unsubscribes the first MouseMove helper whose delegate equals EventSink.
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index++)
                    {
                        _DBtrvmacEvents_SinkHelper helper = ((_DBtrvmacEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_MouseMoveDelegate != null) 
                                    && helper.m_MouseMoveDelegate.Equals(EventSink)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((cnt == 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// The finalizer's unadvise is run directly here, and SuppressFinalize then keeps the
        /// garbage collector from running it a second time.
        /// </summary>
        public void Dispose()
        {
            this.UnadviseAll();
            System.GC.SuppressFinalize(this);
        }
        
        /// <summary>
        /// Runs only when Dispose was not called, on the finalizer thread. It takes the same
        /// instance lock and unregisters whatever helpers are left.
        /// </summary>
        ~_DBtrvmacEvents_EventProvider()
        {
            this.UnadviseAll();
        }
        
        /// <summary>
        /// Unregisters every helper still in the list and releases the connection point, under the
        /// same instance lock as the add_ and remove_ methods. Any exception from Unadvise or
        /// ReleaseComObject is discarded, so Dispose and the finalizer do not throw. If one is
        /// thrown inside the loop, the remaining helpers and the release are skipped.
        /// </summary>
        private void UnadviseAll()
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // A null connection point means nothing is subscribed or it was already released.
                // In that case a repeated Dispose call does nothing.
                if ((this.m_ConnectionPoint != null))
                {
                    // The helper list is not cleared here. While m_ConnectionPoint is null the
                    // list is ignored, and the next add_ call replaces it through Init.
                    foreach (_DBtrvmacEvents_SinkHelper helper in this.m_aEventSinkHelpers)
                    {
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                    }
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                    // Nulling the field makes any later UnadviseAll call a no-op and lets a later
                    // add_ call run Init again.
                    this.m_ConnectionPoint = null;
                }
            }
            catch (System.Exception)
            {
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
    }
}
