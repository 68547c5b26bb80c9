/*
 * Hosts an ActiveX drawing control inside a Windows Forms AxHost so .NET code can place it on a
 * form, subscribe to its events and call its methods. Each public event has its own private
 * delegate field, and the event's add and remove accessors replace that field with a lock-free
 * compare-and-swap loop, so subscribers on different threads never overwrite each other's
 * handlers. The methods at the end take a separate path. Each one checks that the interface
 * reference to the hosted control is set, throws AxHost.InvalidActiveXStateException if it is not,
 * and otherwise forwards its arguments unchanged to the method of the same name on that interface,
 * returning the result.
 */
namespace AxEWDRAWLib {


    [System.ComponentModel.DesignTimeVisibleAttribute(true)]
    [System.Windows.Forms.AxHost.ClsidAttribute("{05870c58-4f79-46f1-ae70-bcebe4a53fe9}")]
    public partial class AxEWdraw : System.Windows.Forms.AxHost {
        
        /// <summary>
        /// Interface reference to the hosted control, typed as EWDRAWLib._DAdraw. Every wrapper
        /// method below reads it and refuses to run while it is null, so a call made before the
        /// control has been created, or after that reference is cleared, fails with
        /// InvalidActiveXStateException instead of a NullReferenceException.
        /// </summary>
        private EWDRAWLib._DAdraw ocx;
        
        /// <summary>
        /// Instance of AxEWdrawEventMulticaster. Nothing in the code shown here reads or writes it;
        /// its role depends on the rest of the partial class.
        /// </summary>
        private AxEWdrawEventMulticaster eventMulticaster;
        
        /// <summary>
        /// WinForms AxHost.ConnectionPointCookie, the library type that represents an attachment to
        /// a COM object's connection point for receiving its events. Nothing in the code shown here
        /// reads or writes it.
        /// </summary>
        private System.Windows.Forms.AxHost.ConnectionPointCookie cookie;

        /// <summary>
        /// AxHost creates the hosted control from the class id in the attribute above.
        /// </summary>
        public AxEWdraw() : base("05870c58-4f79-46f1-ae70-bcebe4a53fe9")
        {
        }
        
        /// <summary>
        /// Backing delegate for ClickEvent. It is null while nobody is subscribed. Because
        /// delegates are immutable, the accessors swap in a new delegate instance rather than
        /// editing this one.
        /// </summary>
        private System.EventHandler onClickEvent;
        
        /// <summary>
        /// Backing delegate for DblClick. It starts as null and is replaced as a whole by the add
        /// and remove accessors.
        /// </summary>
        private System.EventHandler onDblClick;
        
        /// <summary>
        /// Backing delegate for MouseMoveEvent. Handlers are kept as one multicast delegate, in the
        /// order they were added.
        /// </summary>
        private _DAdrawEvents_MouseMoveEventHandler onMouseMoveEvent;
        
        /// <summary>
        /// Backing delegate for MouseDownEvent. It follows the same null-until-subscribed rule as
        /// the other event fields.
        /// </summary>
        private _DAdrawEvents_MouseDownEventHandler onMouseDownEvent;
        
        /// <summary>
        /// Backing delegate for MouseUpEvent. It is replaced atomically by its accessors.
        /// </summary>
        private _DAdrawEvents_MouseUpEventHandler onMouseUpEvent;
        
        /// <summary>
        /// Backing delegate for KeyDownEvent.
        /// </summary>
        private _DAdrawEvents_KeyDownEventHandler onKeyDownEvent;
        
        /// <summary>
        /// Backing delegate for KeyUpEvent.
        /// </summary>
        private _DAdrawEvents_KeyUpEventHandler onKeyUpEvent;
        
        /// <summary>
        /// Backing delegate for GetProcInfo. Unlike most of the fields here, its name has no Event
        /// suffix; it still follows the same pattern.
        /// </summary>
        private _DAdrawEvents_GetProcInfoEventHandler onGetProcInfo;
        
        /// <summary>
        /// Backing delegate for ViewMouseMove.
        /// </summary>
        private _DAdrawEvents_ViewMouseMoveEventHandler onViewMouseMove;
        
        /// <summary>
        /// Backing delegate for ViewMouseDown.
        /// </summary>
        private _DAdrawEvents_ViewMouseDownEventHandler onViewMouseDown;
        
        /// <summary>
        /// Backing delegate for ViewMouseUp.
        /// </summary>
        private _DAdrawEvents_ViewMouseUpEventHandler onViewMouseUp;
        
        /// <summary>
        /// Backing delegate for AfterInit. It uses the plain System.EventHandler signature, as
        /// ClickEvent and DblClick do.
        /// </summary>
        private System.EventHandler onAfterInit;
        
        /// <summary>
        /// Backing delegate for ViewKeyUp.
        /// </summary>
        private _DAdrawEvents_ViewKeyUpEventHandler onViewKeyUp;
        
        /// <summary>
        /// Backing delegate for ViewKeyDown.
        /// </summary>
        private _DAdrawEvents_ViewKeyDownEventHandler onViewKeyDown;
        
        /// <summary>
        /// Backing delegate for MouseDownOver, the last of the fifteen event fields declared above.
        /// </summary>
        private _DAdrawEvents_MouseDownOverEventHandler onMouseDownOver;

        /// <summary>
        /// Public subscription point for the click notification. It uses explicit accessors instead
        /// of a field-like event, so every change to onClickEvent goes through the retry loops
        /// below.
        /// </summary>
        public event System.EventHandler ClickEvent
        {
            // NoInlining keeps this accessor as a real method call; the JIT will not fold it into
            // its callers.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            add
            {
                // Takes a first snapshot of the field. If another thread changes the field
                // afterwards, the exchange below detects it and the loop starts again from the
                // newer value.
                System.EventHandler current = onClickEvent;
                System.EventHandler previous;
                do
                {
                    // The loop condition casts both delegates to object so it tests reference
                    // identity. The delegate == operator would compare invocation lists by
                    // content, and it could report a match even when the field had been swapped
                    // for an equal but different instance.
                    previous = current;
                    // Combine appends value to the end of previous. If previous is null the result
                    // is value itself, and if value is null the result is previous unchanged, so
                    // subscribing null leaves the list as it was.
                    System.EventHandler updated = (System.EventHandler)(System.Delegate.Combine(previous, value));
                    // CompareExchange stores the updated delegate only if the field still holds
                    // previous, and either way it returns what the field held. Example: this
                    // thread reads null, then another thread stores handler h1. The exchange then
                    // returns h1, which is not null, so nothing is stored and the loop recombines
                    // h1 with value and tries again.
                    current = System.Threading.Interlocked.CompareExchange(ref onClickEvent, updated, previous);
                } while ((object)current != (object)previous);
            }
            // The remove accessor mirrors the add accessor, with Delegate.Remove in place of
            // Combine.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            remove
            {
                // Snapshot for removal. A concurrent add or remove will make the exchange fail and
                // the removal retry on the newer list.
                System.EventHandler current = onClickEvent;
                System.EventHandler previous;
                do
                {
                    // The retry starts from whatever the last exchange returned, so no concurrent
                    // subscription is ever dropped.
                    previous = current;
                    // Remove takes out the last occurrence of value's invocation list. If value is
                    // not subscribed the result is previous itself, so the exchange succeeds and
                    // nothing changes. Removing the only handler gives null, which returns the
                    // field to its unsubscribed state.
                    System.EventHandler updated = (System.EventHandler)(System.Delegate.Remove(previous, value));
                    // Same conditional store as in add. The loop ends only when the field held
                    // exactly previous at the moment of the swap.
                    current = System.Threading.Interlocked.CompareExchange(ref onClickEvent, updated, previous);
                } while ((object)current != (object)previous);
            }
        }

        /// <summary>
        /// Double-click subscription. It repeats the ClickEvent add/remove pattern on onDblClick,
        /// including the reference-identity retry test.
        /// </summary>
        public event System.EventHandler DblClick
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            add
            {
                // Snapshot of onDblClick used for the first attempt.
                System.EventHandler current = onDblClick;
                System.EventHandler previous;
                do
                {
                    previous = current;
                    System.EventHandler updated = (System.EventHandler)(System.Delegate.Combine(previous, value));
                    // The exchange fails, and the loop retries, if another thread changed
                    // onDblClick since the snapshot.
                    current = System.Threading.Interlocked.CompareExchange(ref onDblClick, updated, previous);
                } while ((object)current != (object)previous);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            remove
            {
                System.EventHandler current = onDblClick;
                System.EventHandler previous;
                do
                {
                    previous = current;
                    System.EventHandler updated = (System.EventHandler)(System.Delegate.Remove(previous, value));
                    // Unsubscribing a handler that was never added leaves onDblClick unchanged.
                    current = System.Threading.Interlocked.CompareExchange(ref onDblClick, updated, previous);
                } while ((object)current != (object)previous);
            }
        }

        /// <summary>
        /// Mouse-move subscription, typed with the control's own
        /// _DAdrawEvents_MouseMoveEventHandler delegate rather than EventHandler. The accessors use
        /// the same lock-free loop.
        /// </summary>
        public event _DAdrawEvents_MouseMoveEventHandler MouseMoveEvent
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            add
            {
                _DAdrawEvents_MouseMoveEventHandler current = onMouseMoveEvent;
                _DAdrawEvents_MouseMoveEventHandler previous;
                do
                {
                    previous = current;
                    // The cast back to the specific delegate type is needed because
                    // Delegate.Combine returns the base Delegate type.
                    _DAdrawEvents_MouseMoveEventHandler updated = (_DAdrawEvents_MouseMoveEventHandler)(System.Delegate.Combine(previous, value));
                    current = System.Threading.Interlocked.CompareExchange(ref onMouseMoveEvent, updated, previous);
                } while ((object)current != (object)previous);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            remove
            {
                _DAdrawEvents_MouseMoveEventHandler current = onMouseMoveEvent;
                _DAdrawEvents_MouseMoveEventHandler previous;
                do
                {
                    previous = current;
                    // Remove returns Delegate as well, so the result is cast back before it is
                    // stored.
                    _DAdrawEvents_MouseMoveEventHandler updated = (_DAdrawEvents_MouseMoveEventHandler)(System.Delegate.Remove(previous, value));
                    current = System.Threading.Interlocked.CompareExchange(ref onMouseMoveEvent, updated, previous);
                } while ((object)current != (object)previous);
            }
        }

        /// <summary>
        /// Mouse-down subscription. The handler list lives in onMouseDownEvent.
        /// </summary>
        public event _DAdrawEvents_MouseDownEventHandler MouseDownEvent
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            add
            {
                _DAdrawEvents_MouseDownEventHandler current = onMouseDownEvent;
                _DAdrawEvents_MouseDownEventHandler previous;
                do
                {
                    previous = current;
                    // Handlers added twice appear twice in the list, and each remove call takes
                    // out only the last copy.
                    _DAdrawEvents_MouseDownEventHandler updated = (_DAdrawEvents_MouseDownEventHandler)(System.Delegate.Combine(previous, value));
                    current = System.Threading.Interlocked.CompareExchange(ref onMouseDownEvent, updated, previous);
                } while ((object)current != (object)previous);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            remove
            {
                _DAdrawEvents_MouseDownEventHandler current = onMouseDownEvent;
                _DAdrawEvents_MouseDownEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_MouseDownEventHandler updated = (_DAdrawEvents_MouseDownEventHandler)(System.Delegate.Remove(previous, value));
                    // The exchange succeeds only against an unchanged onMouseDownEvent; otherwise
                    // the loop repeats with the value it returned.
                    current = System.Threading.Interlocked.CompareExchange(ref onMouseDownEvent, updated, previous);
                } while ((object)current != (object)previous);
            }
        }

        /// <summary>
        /// Mouse-up subscription. It uses the same compare-and-swap add and remove on
        /// onMouseUpEvent.
        /// </summary>
        public event _DAdrawEvents_MouseUpEventHandler MouseUpEvent
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            add
            {
                _DAdrawEvents_MouseUpEventHandler current = onMouseUpEvent;
                _DAdrawEvents_MouseUpEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_MouseUpEventHandler updated = (_DAdrawEvents_MouseUpEventHandler)(System.Delegate.Combine(previous, value));
                    // Conditional store into onMouseUpEvent, repeated until no other thread has
                    // interfered.
                    current = System.Threading.Interlocked.CompareExchange(ref onMouseUpEvent, updated, previous);
                } while ((object)current != (object)previous);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            remove
            {
                _DAdrawEvents_MouseUpEventHandler current = onMouseUpEvent;
                _DAdrawEvents_MouseUpEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_MouseUpEventHandler updated = (_DAdrawEvents_MouseUpEventHandler)(System.Delegate.Remove(previous, value));
                    current = System.Threading.Interlocked.CompareExchange(ref onMouseUpEvent, updated, previous);
                } while ((object)current != (object)previous);
            }
        }

        /// <summary>
        /// Key-down subscription, backed by onKeyDownEvent.
        /// </summary>
        public event _DAdrawEvents_KeyDownEventHandler KeyDownEvent
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            add
            {
                _DAdrawEvents_KeyDownEventHandler current = onKeyDownEvent;
                _DAdrawEvents_KeyDownEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_KeyDownEventHandler updated = (_DAdrawEvents_KeyDownEventHandler)(System.Delegate.Combine(previous, value));
                    // The same retry rule applies here: a concurrent change forces the loop to
                    // recombine from the newer list.
                    current = System.Threading.Interlocked.CompareExchange(ref onKeyDownEvent, updated, previous);
                } while ((object)current != (object)previous);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            remove
            {
                _DAdrawEvents_KeyDownEventHandler current = onKeyDownEvent;
                _DAdrawEvents_KeyDownEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_KeyDownEventHandler updated = (_DAdrawEvents_KeyDownEventHandler)(System.Delegate.Remove(previous, value));
                    current = System.Threading.Interlocked.CompareExchange(ref onKeyDownEvent, updated, previous);
                } while ((object)current != (object)previous);
            }
        }

        /// <summary>
        /// Key-up subscription, backed by onKeyUpEvent.
        /// </summary>
        public event _DAdrawEvents_KeyUpEventHandler KeyUpEvent
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            add
            {
                _DAdrawEvents_KeyUpEventHandler current = onKeyUpEvent;
                _DAdrawEvents_KeyUpEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_KeyUpEventHandler updated = (_DAdrawEvents_KeyUpEventHandler)(System.Delegate.Combine(previous, value));
                    current = System.Threading.Interlocked.CompareExchange(ref onKeyUpEvent, updated, previous);
                } while ((object)current != (object)previous);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            remove
            {
                _DAdrawEvents_KeyUpEventHandler current = onKeyUpEvent;
                _DAdrawEvents_KeyUpEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_KeyUpEventHandler updated = (_DAdrawEvents_KeyUpEventHandler)(System.Delegate.Remove(previous, value));
                    // Removing the last remaining handler stores null into onKeyUpEvent.
                    current = System.Threading.Interlocked.CompareExchange(ref onKeyUpEvent, updated, previous);
                } while ((object)current != (object)previous);
            }
        }

        /// <summary>
        /// Subscription for GetProcInfo. The accessors are identical in form to the others and
        /// differ only in delegate type and backing field.
        /// </summary>
        public event _DAdrawEvents_GetProcInfoEventHandler GetProcInfo
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            add
            {
                _DAdrawEvents_GetProcInfoEventHandler current = onGetProcInfo;
                _DAdrawEvents_GetProcInfoEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_GetProcInfoEventHandler updated = (_DAdrawEvents_GetProcInfoEventHandler)(System.Delegate.Combine(previous, value));
                    // Atomic update of onGetProcInfo, as in the other add accessors.
                    current = System.Threading.Interlocked.CompareExchange(ref onGetProcInfo, updated, previous);
                } while ((object)current != (object)previous);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            remove
            {
                _DAdrawEvents_GetProcInfoEventHandler current = onGetProcInfo;
                _DAdrawEvents_GetProcInfoEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_GetProcInfoEventHandler updated = (_DAdrawEvents_GetProcInfoEventHandler)(System.Delegate.Remove(previous, value));
                    current = System.Threading.Interlocked.CompareExchange(ref onGetProcInfo, updated, previous);
                } while ((object)current != (object)previous);
            }
        }

        /// <summary>
        /// Subscription for ViewMouseMove, a separate notification from MouseMoveEvent with its own
        /// delegate type and field.
        /// </summary>
        public event _DAdrawEvents_ViewMouseMoveEventHandler ViewMouseMove
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            add
            {
                _DAdrawEvents_ViewMouseMoveEventHandler current = onViewMouseMove;
                _DAdrawEvents_ViewMouseMoveEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_ViewMouseMoveEventHandler updated = (_DAdrawEvents_ViewMouseMoveEventHandler)(System.Delegate.Combine(previous, value));
                    // Conditional store into onViewMouseMove, retried while another thread keeps
                    // changing the field.
                    current = System.Threading.Interlocked.CompareExchange(ref onViewMouseMove, updated, previous);
                } while ((object)current != (object)previous);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            remove
            {
                _DAdrawEvents_ViewMouseMoveEventHandler current = onViewMouseMove;
                _DAdrawEvents_ViewMouseMoveEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_ViewMouseMoveEventHandler updated = (_DAdrawEvents_ViewMouseMoveEventHandler)(System.Delegate.Remove(previous, value));
                    current = System.Threading.Interlocked.CompareExchange(ref onViewMouseMove, updated, previous);
                } while ((object)current != (object)previous);
            }
        }

        /// <summary>
        /// Subscription for ViewMouseDown, kept apart from MouseDownEvent.
        /// </summary>
        public event _DAdrawEvents_ViewMouseDownEventHandler ViewMouseDown
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            add
            {
                _DAdrawEvents_ViewMouseDownEventHandler current = onViewMouseDown;
                _DAdrawEvents_ViewMouseDownEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_ViewMouseDownEventHandler updated = (_DAdrawEvents_ViewMouseDownEventHandler)(System.Delegate.Combine(previous, value));
                    // Atomic update of onViewMouseDown.
                    current = System.Threading.Interlocked.CompareExchange(ref onViewMouseDown, updated, previous);
                } while ((object)current != (object)previous);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            remove
            {
                _DAdrawEvents_ViewMouseDownEventHandler current = onViewMouseDown;
                _DAdrawEvents_ViewMouseDownEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_ViewMouseDownEventHandler updated = (_DAdrawEvents_ViewMouseDownEventHandler)(System.Delegate.Remove(previous, value));
                    current = System.Threading.Interlocked.CompareExchange(ref onViewMouseDown, updated, previous);
                } while ((object)current != (object)previous);
            }
        }

        /// <summary>
        /// Subscription for ViewMouseUp, kept apart from MouseUpEvent.
        /// </summary>
        public event _DAdrawEvents_ViewMouseUpEventHandler ViewMouseUp
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            add
            {
                _DAdrawEvents_ViewMouseUpEventHandler current = onViewMouseUp;
                _DAdrawEvents_ViewMouseUpEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_ViewMouseUpEventHandler updated = (_DAdrawEvents_ViewMouseUpEventHandler)(System.Delegate.Combine(previous, value));
                    current = System.Threading.Interlocked.CompareExchange(ref onViewMouseUp, updated, previous);
                } while ((object)current != (object)previous);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            remove
            {
                _DAdrawEvents_ViewMouseUpEventHandler current = onViewMouseUp;
                _DAdrawEvents_ViewMouseUpEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_ViewMouseUpEventHandler updated = (_DAdrawEvents_ViewMouseUpEventHandler)(System.Delegate.Remove(previous, value));
                    // A failed exchange here means another thread changed onViewMouseUp, so
                    // removal restarts from the returned value.
                    current = System.Threading.Interlocked.CompareExchange(ref onViewMouseUp, updated, previous);
                } while ((object)current != (object)previous);
            }
        }

        /// <summary>
        /// Subscription for AfterInit, using the plain System.EventHandler signature and the same
        /// lock-free accessors.
        /// </summary>
        public event System.EventHandler AfterInit
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            add
            {
                System.EventHandler current = onAfterInit;
                System.EventHandler previous;
                do
                {
                    previous = current;
                    System.EventHandler updated = (System.EventHandler)(System.Delegate.Combine(previous, value));
                    // Atomic update of onAfterInit. A handler added twice will appear twice in the
                    // list.
                    current = System.Threading.Interlocked.CompareExchange(ref onAfterInit, updated, previous);
                } while ((object)current != (object)previous);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            remove
            {
                System.EventHandler current = onAfterInit;
                System.EventHandler previous;
                do
                {
                    previous = current;
                    System.EventHandler updated = (System.EventHandler)(System.Delegate.Remove(previous, value));
                    current = System.Threading.Interlocked.CompareExchange(ref onAfterInit, updated, previous);
                } while ((object)current != (object)previous);
            }
        }

        /// <summary>
        /// Subscription for ViewKeyUp, backed by onViewKeyUp.
        /// </summary>
        public event _DAdrawEvents_ViewKeyUpEventHandler ViewKeyUp
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            add
            {
                _DAdrawEvents_ViewKeyUpEventHandler current = onViewKeyUp;
                _DAdrawEvents_ViewKeyUpEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_ViewKeyUpEventHandler updated = (_DAdrawEvents_ViewKeyUpEventHandler)(System.Delegate.Combine(previous, value));
                    // Atomic update of onViewKeyUp.
                    current = System.Threading.Interlocked.CompareExchange(ref onViewKeyUp, updated, previous);
                } while ((object)current != (object)previous);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            remove
            {
                _DAdrawEvents_ViewKeyUpEventHandler current = onViewKeyUp;
                _DAdrawEvents_ViewKeyUpEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_ViewKeyUpEventHandler updated = (_DAdrawEvents_ViewKeyUpEventHandler)(System.Delegate.Remove(previous, value));
                    current = System.Threading.Interlocked.CompareExchange(ref onViewKeyUp, updated, previous);
                } while ((object)current != (object)previous);
            }
        }

        /// <summary>
        /// Subscription for ViewKeyDown, backed by onViewKeyDown.
        /// </summary>
        public event _DAdrawEvents_ViewKeyDownEventHandler ViewKeyDown
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            add
            {
                _DAdrawEvents_ViewKeyDownEventHandler current = onViewKeyDown;
                _DAdrawEvents_ViewKeyDownEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_ViewKeyDownEventHandler updated = (_DAdrawEvents_ViewKeyDownEventHandler)(System.Delegate.Combine(previous, value));
                    // Atomic update of onViewKeyDown.
                    current = System.Threading.Interlocked.CompareExchange(ref onViewKeyDown, updated, previous);
                } while ((object)current != (object)previous);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            remove
            {
                _DAdrawEvents_ViewKeyDownEventHandler current = onViewKeyDown;
                _DAdrawEvents_ViewKeyDownEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_ViewKeyDownEventHandler updated = (_DAdrawEvents_ViewKeyDownEventHandler)(System.Delegate.Remove(previous, value));
                    current = System.Threading.Interlocked.CompareExchange(ref onViewKeyDown, updated, previous);
                } while ((object)current != (object)previous);
            }
        }

        /// <summary>
        /// Subscription for MouseDownOver, the last event declared in this class. It uses the same
        /// compare-and-swap accessors.
        /// </summary>
        public event _DAdrawEvents_MouseDownOverEventHandler MouseDownOver
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            add
            {
                _DAdrawEvents_MouseDownOverEventHandler current = onMouseDownOver;
                _DAdrawEvents_MouseDownOverEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_MouseDownOverEventHandler updated = (_DAdrawEvents_MouseDownOverEventHandler)(System.Delegate.Combine(previous, value));
                    current = System.Threading.Interlocked.CompareExchange(ref onMouseDownOver, updated, previous);
                } while ((object)current != (object)previous);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            remove
            {
                _DAdrawEvents_MouseDownOverEventHandler current = onMouseDownOver;
                _DAdrawEvents_MouseDownOverEventHandler previous;
                do
                {
                    previous = current;
                    _DAdrawEvents_MouseDownOverEventHandler updated = (_DAdrawEvents_MouseDownOverEventHandler)(System.Delegate.Remove(previous, value));
                    // The final removal loop stores a null field once its only handler has been
                    // removed.
                    current = System.Threading.Interlocked.CompareExchange(ref onMouseDownOver, updated, previous);
                } while ((object)current != (object)previous);
            }
        }
        
        /// <summary>
        /// Forwards SetHotPoint to the hosted control. ent and pnt1 are passed through as given,
        /// and pnt1 is an untyped object that is not checked or converted here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetHotPoint(int ent, object pnt1) {
            // Guard shared by every wrapper. A null interface reference means the control cannot
            // be called yet, or can no longer be called.
            if ((object.ReferenceEquals(ocx, null) == true)) {
                // The exception's message comes from StringProtection.StringDecoder.Decode with a
                // per-method integer argument, and MethodInvoke marks the failure as a method call
                // rather than a property access.
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(76), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The control's boolean result is returned unchanged; this wrapper adds no
            // interpretation of true or false.
            bool returnValue = ocx.SetHotPoint(ent, pnt1);
            return returnValue;
        }
        
        /// <summary>
        /// Forwards GetHotPointSize for the given ent and returns the control's integer unchanged.
        /// No range check is applied here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int GetHotPointSize(int ent) {
            if ((object.ReferenceEquals(ocx, null) == true)) {
                // Same null-reference guard, with a different Decode argument for this method.
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(102), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = ocx.GetHotPointSize(ent);
            return returnValue;
        }
        
        /// <summary>
        /// Forwards GetHotPoint. pX, pY and pZ are passed by reference, so the caller's variables
        /// go in with their current values and hold whatever the control writes once the call
        /// returns.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetHotPoint(int ent, int index, ref double pX, ref double pY, ref double pZ) {
            if ((object.ReferenceEquals(ocx, null) == true)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(136), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // ent and index are forwarded without bounds checks; any limit on index is enforced,
            // if at all, by the control.
            bool returnValue = ocx.GetHotPoint(ent, index, ref pX, ref pY, ref pZ);
            return returnValue;
        }
        
        /// <summary>
        /// Forwards GetHotEnt, which takes no arguments, and returns the control's integer
        /// unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int GetHotEnt() {
            if ((object.ReferenceEquals(ocx, null) == true)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(162), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = ocx.GetHotEnt();
            return returnValue;
        }
        
        /// <summary>
        /// Forwards the EnableHotEntOnNotComm flag to the control. The wrapper keeps no copy of the
        /// setting.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void EnableHotEntOnNotComm(bool isOn) {
            if ((object.ReferenceEquals(ocx, null) == true)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(184), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.EnableHotEntOnNotComm(isOn);
        }
        
        /// <summary>
        /// Forwards the EnableHotEnt flag unchanged. Reading the setting back is not possible
        /// through this class.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void EnableHotEnt(bool isOn) {
            if ((object.ReferenceEquals(ocx, null) == true)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(230), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.EnableHotEnt(isOn);
        }
        
        /// <summary>
        /// Forwards AxTrasf with ent and five untyped object arguments, in exactly the order
        /// received, and returns the control's boolean.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool AxTrasf(int ent, object origin1, object dir1, object xdir1, object origin2, object dir2) {
            if ((object.ReferenceEquals(ocx, null) == true)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(258), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Argument order matters: origin1, dir1 and xdir1 are passed first, followed by
            // origin2 and dir2.
            bool returnValue = ocx.AxTrasf(ent, origin1, dir1, xdir1, origin2, dir2);
            return returnValue;
        }
        
        /// <summary>
        /// Forwards SetGroupPlaneByBoxFace with grpid and faceinx unchanged, returning the
        /// control's boolean.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetGroupPlaneByBoxFace(int grpid, int faceinx) {
            if ((object.ReferenceEquals(ocx, null) == true)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(276), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = ocx.SetGroupPlaneByBoxFace(grpid, faceinx);
            return returnValue;
        }
        
        /// <summary>
        /// Forwards SetGroupInsPt. pt is passed as an object without validation.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetGroupInsPt(int grpid, object pt) {
            if ((object.ReferenceEquals(ocx, null) == true)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(324), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = ocx.SetGroupInsPt(grpid, pt);
            return returnValue;
        }
        
        /// <summary>
        /// Forwards EnalbeOnMoveToPt, spelled as the interface spells it, with its flag unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void EnalbeOnMoveToPt(bool isOn) {
            if ((object.ReferenceEquals(ocx, null) == true)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(354), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.EnalbeOnMoveToPt(isOn);
        }
        
        /// <summary>
        /// Forwards GetGroupBndPt. x, y and z are ref parameters that carry the control's output
        /// back to the caller.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetGroupBndPt(int grpid, int inX, ref double x, ref double y, ref double z) {
            if ((object.ReferenceEquals(ocx, null) == true)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(390), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // grpid and inX are forwarded as given; the wrapper performs no index check.
            bool returnValue = ocx.GetGroupBndPt(grpid, inX, ref x, ref y, ref z);
            return returnValue;
        }
        
        /// <summary>
        /// Forwards the EnableGroupBndHaveMesh flag unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void EnableGroupBndHaveMesh(bool isHave) {
            if ((object.ReferenceEquals(ocx, null) == true)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(420), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.EnableGroupBndHaveMesh(isHave);
        }
        
        /// <summary>
        /// Forwards CalVectorAngle with its four object arguments, in the order dir1, dir2, ydir,
        /// xDir.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual double CalVectorAngle(object dir1, object dir2, object ydir, object xDir) {
            if ((object.ReferenceEquals(ocx, null) == true)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(468), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The control's result is cast to double before it is returned. Nothing here
            // normalises its range or units.
            double returnValue = ((double)(ocx.CalVectorAngle(dir1, dir2, ydir, xDir)));
            return returnValue;
        }
        
        /// <summary>
        /// Forwards Enable3DTextUserPlane: the flag first, then org, dir, xDir and ydir as untyped
        /// objects, in that order.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void Enable3DTextUserPlane(bool isOn, object org, object dir, object xDir, object ydir) {
            if ((object.ReferenceEquals(ocx, null) == true)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(500), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.Enable3DTextUserPlane(isOn, org, dir, xDir, ydir);
        }
        
        /// <summary>
        /// Forwards TextureFaceOfSolid with ent and pt, returning the control's boolean.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool TextureFaceOfSolid(int ent, object pt) {
            if ((object.ReferenceEquals(ocx, null) == true)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(546), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = ocx.TextureFaceOfSolid(ent, pt);
            return returnValue;
        }
        
        /// <summary>
        /// Forwards GetCamera. Its six ref doubles, the at point followed by the eye point, are
        /// passed by reference, so the caller's variables receive the control's values.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void GetCamera(ref double atX, ref double atY, ref double atZ, ref double eyeX, ref double eyeY, ref double eyeZ) {
            if ((object.ReferenceEquals(ocx, null) == true)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(586), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The at coordinates come first and the eye coordinates last. Swapping arguments at a
            // call site would silently exchange the two points.
            ocx.GetCamera(ref atX, ref atY, ref atZ, ref eyeX, ref eyeY, ref eyeZ);
        }
    }
}
