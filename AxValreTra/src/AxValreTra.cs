/*
 * Hosts two ActiveX controls, AxMiroliaBasket and AxMiroliaOptChain, as Windows Forms AxHost
 * controls. Each wrapper forwards its properties and methods to a typed COM interface held in ocx,
 * and throws InvalidActiveXStateException while that interface is absent. AxHost first calls
 * AttachInterfaces to fill ocx, then CreateSink, which hands an event multicaster to the control's
 * connection point. COM then calls the multicaster, which wraps the arguments in a small
 * event-argument object and calls the wrapper's internal Raise method, and that method invokes the
 * subscribed delegates. DetachSink breaks the connection, and the delegates at the end fix the
 * (sender, e) signature of each event.
 */
namespace AxValreTra
{
    using System;
    using System.ComponentModel;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    /// <summary>
    /// ClsidAttribute and the string passed to the base constructor name the same class id, and
    /// AxHost creates the COM object from that id, so the two must always be changed together.
    /// </summary>
    [DesignTimeVisible(true), AxHost.ClsidAttribute("{524c5044-5474-45c5-9d7d-6ac6e7544bd8}")]
    public class AxMiroliaBasket : AxHost
    {
        /// <summary>
        /// Typed interface to the hosted control, set only in AttachInterfaces. It is null until
        /// then, or for good if the cast there throws, and every forwarded member checks it before
        /// use.
        /// </summary>
        private ValreTra._DMiroliaBasket ocx;
        /// <summary>
        /// Created in CreateSink and passed to the connection point as the sink; it turns every COM
        /// event call into a call on this wrapper's Raise methods.
        /// </summary>
        private AxMiroliaBasketEventMulticaster eventMulticaster;
        /// <summary>
        /// Connection handle from CreateSink; DetachSink disconnects through it. It stays null when
        /// CreateSink failed.
        /// </summary>
        private AxHost.ConnectionPointCookie cookie;
        /// <summary>
        /// Backing delegate for OnBasketChanged; it is null while no handler is subscribed, which
        /// is the case RaiseOnOnBasketChanged tests for.
        /// </summary>
        private _DMiroliaBasketEvents_OnBasketChangedEventHandler _DMiroliaBasketEvents_OnBasketChangedEvent;
        /// <summary>
        /// Backing delegate for OnAccountChanged, kept apart from the basket delegate so the two
        /// events have separate handler lists.
        /// </summary>
        private _DMiroliaBasketEvents_OnAccountChangedEventHandler _DMiroliaBasketEvents_OnAccountChangedEvent;

        /// <summary>
        /// Only passes the class id to AxHost; ocx, the multicaster and the cookie all stay null
        /// until AxHost calls AttachInterfaces and CreateSink.
        /// </summary>
        public AxMiroliaBasket() : 
                base("524c5044-5474-45c5-9d7d-6ac6e7544bd8")
        {
        }

        /// <summary>
        /// DispId carries the dispatch identifier of the matching control member. Hidden keeps the
        /// forms designer from writing an assignment for this property into generated code, since
        /// such an assignment could run before ocx is set and would then throw.
        /// </summary>
        [DispId(-518)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string Caption {
            get {
                // Every accessor and method in both wrappers starts with this guard. With no live
                // interface it throws InvalidActiveXStateException naming the member and whether
                // it was a get, set or method call, instead of failing with a
                // NullReferenceException.
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("Caption", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Caption;
            }
            set {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("Caption", AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The value is passed on unchanged. This wrapper neither validates nor caches it,
                // so the next get reads back whatever the control now holds.
                this.ocx.Caption = value;
            }
        }

        /// <summary>
        /// Title exists only on the basket wrapper; otherwise it follows the same guard-and-forward
        /// pattern as Caption.
        /// </summary>
        [DispId(1)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string Title {
            get {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("Title", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Title;
            }
            set {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("Title", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Title = value;
            }
        }

        /// <summary>
        /// Forwarded like the string properties; the guard works the same for get and set.
        /// </summary>
        [DispId(111)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool CaptionBarVisible {
            get {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("CaptionBarVisible", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CaptionBarVisible;
            }
            set {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("CaptionBarVisible", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CaptionBarVisible = value;
            }
        }

        [DispId(112)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string CaptionFormat {
            get {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("CaptionFormat", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CaptionFormat;
            }
            set {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("CaptionFormat", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CaptionFormat = value;
            }
        }

        /// <summary>
        /// Typed object. The getter returns whatever the control supplies without conversion, and
        /// the setter passes the caller's object through as given.
        /// </summary>
        [DispId(100)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual object Account {
            get {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("Account", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Account;
            }
            set {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("Account", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Account = value;
            }
        }

        /// <summary>
        /// A string counterpart to Account on its own dispatch id (101 versus 100). This code does
        /// not keep the two in step, so any link between them is up to the control.
        /// </summary>
        [DispId(101)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string AccountSemiDelimited {
            get {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("AccountSemiDelimited", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AccountSemiDelimited;
            }
            set {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("AccountSemiDelimited", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AccountSemiDelimited = value;
            }
        }

        /// <summary>
        /// Custom accessors store handlers in the private field so the internal Raise method can
        /// invoke them. Example: adding h1 then h2 gives the list h1, h2; removing h1 leaves h2;
        /// removing h2 sets the field back to null, and the raise method then does nothing.
        /// </summary>
        public event _DMiroliaBasketEvents_OnBasketChangedEventHandler OnBasketChanged {
            // Synchronized locks on this instance, so two threads adding or removing at once
            // cannot both read the old delegate and lose one of the changes.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Delegate.Combine treats a null field as an empty list. Adding the same handler
                // twice makes it run twice for each event.
                this._DMiroliaBasketEvents_OnBasketChangedEvent = (_DMiroliaBasketEvents_OnBasketChangedEventHandler)Delegate.Combine(this._DMiroliaBasketEvents_OnBasketChangedEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Delegate.Remove drops the last matching occurrence and leaves the list unchanged
                // if the handler was never added.
                this._DMiroliaBasketEvents_OnBasketChangedEvent = (_DMiroliaBasketEvents_OnBasketChangedEventHandler)Delegate.Remove(this._DMiroliaBasketEvents_OnBasketChangedEvent, value);
            }
        }

        /// <summary>
        /// Same synchronized accessor pattern as OnBasketChanged, on its own backing field.
        /// </summary>
        public event _DMiroliaBasketEvents_OnAccountChangedEventHandler OnAccountChanged {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this._DMiroliaBasketEvents_OnAccountChangedEvent = (_DMiroliaBasketEvents_OnAccountChangedEventHandler)Delegate.Combine(this._DMiroliaBasketEvents_OnAccountChangedEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this._DMiroliaBasketEvents_OnAccountChangedEvent = (_DMiroliaBasketEvents_OnAccountChangedEventHandler)Delegate.Remove(this._DMiroliaBasketEvents_OnAccountChangedEvent, value);
            }
        }

        /// <summary>
        /// Sends newName to the control unchanged, with no check for null or empty here. A null ocx
        /// throws with MethodInvoke as the kind before anything is sent.
        /// </summary>
        public virtual void Rename(string newName)
        {
            if ((this.ocx == null)) 
            {
                throw new AxHost.InvalidActiveXStateException("Rename", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Rename(newName);
        }

        /// <summary>
        /// Forwards to the control's own Remove method; it has nothing to do with the event remove
        /// accessors above.
        /// </summary>
        public virtual void Remove()
        {
            if ((this.ocx == null)) 
            {
                throw new AxHost.InvalidActiveXStateException("Remove", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Remove();
        }

        /// <summary>
        /// AxHost calls this after AttachInterfaces, so ocx is already set. The multicaster is
        /// built first because the cookie needs it as the sink.
        /// </summary>
        protected override void CreateSink()
        {
            try {
                // The multicaster keeps a reference back to this wrapper, and that is the only
                // route by which COM event calls reach the Raise methods.
                this.eventMulticaster = new AxMiroliaBasketEventMulticaster(this);
                // The cookie connects the multicaster to the control's _DMiroliaBasketEvents
                // connection point; until this succeeds no OnBasketChanged or OnAccountChanged
                // handler is ever invoked, and a failure here is silent, leaving the control
                // usable but mute.
                this.cookie = new AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(ValreTra._DMiroliaBasketEvents));
            }
            catch (System.Exception) {
            }
        }

        /// <summary>
        /// AxHost calls this when tearing the control down, and Disconnect stops further event
        /// calls. Any exception is swallowed so teardown goes on, including the one from a null
        /// cookie when CreateSink failed.
        /// </summary>
        protected override void DetachSink()
        {
            try {
                this.cookie.Disconnect();
            }
            catch (System.Exception) {
            }
        }

        /// <summary>
        /// AxHost calls this once the COM object exists. GetOcx returns it and the cast fills ocx;
        /// if the cast throws, ocx stays null and each forwarded member then raises
        /// InvalidActiveXStateException.
        /// </summary>
        protected override void AttachInterfaces()
        {
            try {
                this.ocx = ((ValreTra._DMiroliaBasket)(this.GetOcx()));
            }
            catch (System.Exception) {
            }
        }

        /// <summary>
        /// The multicaster is its caller. Handlers run synchronously on the thread that delivered
        /// the COM call, in subscription order, and an exception from a handler propagates back
        /// through the sink method into the control's call.
        /// </summary>
        internal void RaiseOnOnBasketChanged(object sender, _DMiroliaBasketEvents_OnBasketChangedEvent e)
        {
            if ((this._DMiroliaBasketEvents_OnBasketChangedEvent != null)) {
                this._DMiroliaBasketEvents_OnBasketChangedEvent(sender, e);
            }
        }

        /// <summary>
        /// Same null check and synchronous invoke as RaiseOnOnBasketChanged, for the account event.
        /// </summary>
        internal void RaiseOnOnAccountChanged(object sender, _DMiroliaBasketEvents_OnAccountChangedEvent e)
        {
            if ((this._DMiroliaBasketEvents_OnAccountChangedEvent != null)) {
                this._DMiroliaBasketEvents_OnAccountChangedEvent(sender, e);
            }
        }
    }

    /// <summary>
    /// Carries the basket name the control reported. It is a public field, so a handler that
    /// overwrites it changes only this object and never the control.
    /// </summary>
    public class _DMiroliaBasketEvents_OnBasketChangedEvent
    {
        public string newBasket;

        public _DMiroliaBasketEvents_OnBasketChangedEvent(string newBasket)
        {
            this.newBasket = newBasket;
        }
    }

    /// <summary>
    /// Stores the object the control passed as given, with no type check or conversion; handlers
    /// cast it themselves.
    /// </summary>
    public class _DMiroliaBasketEvents_OnAccountChangedEvent
    {
        public object pNewAccount;

        public _DMiroliaBasketEvents_OnAccountChangedEvent(object pNewAccount)
        {
            this.pNewAccount = pNewAccount;
        }
    }

    /// <summary>
    /// ClassInterface None means COM sees only the _DMiroliaBasketEvents interface this class
    /// implements, which is what the connection point needs to call back into it.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class AxMiroliaBasketEventMulticaster : ValreTra._DMiroliaBasketEvents
    {

        /// <summary>
        /// The wrapper whose Raise methods receive the events; it is set once in the constructor
        /// and also becomes the sender every handler sees.
        /// </summary>
        private AxMiroliaBasket parent;

        public AxMiroliaBasketEventMulticaster(AxMiroliaBasket parent)
        {
            this.parent = parent;
        }

        /// <summary>
        /// Each sink method wraps the COM arguments in an argument object and raises the event with
        /// the wrapper control as sender, not the raw COM object, so handlers can cast sender back
        /// to AxMiroliaBasket.
        /// </summary>
        public virtual void OnBasketChanged(string newBasket)
        {
            _DMiroliaBasketEvents_OnBasketChangedEvent e = new _DMiroliaBasketEvents_OnBasketChangedEvent(newBasket);
            this.parent.RaiseOnOnBasketChanged(this.parent, e);
        }

        /// <summary>
        /// Same wrapping as OnBasketChanged, but it carries the account object and goes to
        /// RaiseOnOnAccountChanged.
        /// </summary>
        public virtual void OnAccountChanged(object pNewAccount)
        {
            _DMiroliaBasketEvents_OnAccountChangedEvent e = new _DMiroliaBasketEvents_OnAccountChangedEvent(pNewAccount);
            this.parent.RaiseOnOnAccountChanged(this.parent, e);
        }
    }

    /// <summary>
    /// Same wrapper pattern as AxMiroliaBasket with its own class id. It adds Underlier, PutCall,
    /// OETemplate and EmbeddedOE, raises five events, has no Title and forwards no methods.
    /// </summary>
    [DesignTimeVisible(true), AxHost.ClsidAttribute("{73a93836-7960-4145-8f5c-e8320d6af77d}")]
    public class AxMiroliaOptChain : AxHost
    {
        /// <summary>
        /// As in the basket wrapper, this is null until AttachInterfaces succeeds, and every member
        /// below guards on it.
        /// </summary>
        private ValreTra._DMiroliaOptChain ocx;
        private AxMiroliaOptChainEventMulticaster eventMulticaster;
        private AxHost.ConnectionPointCookie cookie;
        /// <summary>
        /// One backing delegate per event; each stays null until a handler subscribes and returns
        /// to null when the last one is removed.
        /// </summary>
        private _DMiroliaOptChainEvents_OnAccountChangedEventHandler _DMiroliaOptChainEvents_OnAccountChangedEvent;
        private _DMiroliaOptChainEvents_OnPutCallChangedEventHandler _DMiroliaOptChainEvents_OnPutCallChangedEvent;
        private _DMiroliaOptChainEvents_OnUnderlierChangedEventHandler _DMiroliaOptChainEvents_OnUnderlierChangedEvent;
        private _DMiroliaOptChainEvents_OnOETemplateChangedEventHandler _DMiroliaOptChainEvents_OnOETemplateChangedEvent;
        private _DMiroliaOptChainEvents_OnOptionSelectedEventHandler _DMiroliaOptChainEvents_OnOptionSelectedEvent;

        /// <summary>
        /// Passes the option-chain class id, which must match the ClsidAttribute above.
        /// </summary>
        public AxMiroliaOptChain() : 
                base("73a93836-7960-4145-8f5c-e8320d6af77d")
        {
        }

        /// <summary>
        /// The properties shared with the basket wrapper use the same dispatch ids (-518, 111, 112,
        /// 100, 101) and the same guard.
        /// </summary>
        [DispId(-518)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string Caption {
            get {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("Caption", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Caption;
            }
            set {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("Caption", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Caption = value;
            }
        }

        [DispId(111)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool CaptionBarVisible {
            get {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("CaptionBarVisible", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CaptionBarVisible;
            }
            set {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("CaptionBarVisible", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CaptionBarVisible = value;
            }
        }

        [DispId(112)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string CaptionFormat {
            get {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("CaptionFormat", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CaptionFormat;
            }
            set {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("CaptionFormat", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CaptionFormat = value;
            }
        }

        [DispId(100)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual object Account {
            get {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("Account", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Account;
            }
            set {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("Account", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Account = value;
            }
        }

        [DispId(101)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string AccountSemiDelimited {
            get {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("AccountSemiDelimited", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AccountSemiDelimited;
            }
            set {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("AccountSemiDelimited", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AccountSemiDelimited = value;
            }
        }

        /// <summary>
        /// Passed straight through; null or empty strings reach the control unchanged, since
        /// nothing here checks them.
        /// </summary>
        [DispId(118)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string Underlier {
            get {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("Underlier", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Underlier;
            }
            set {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("Underlier", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Underlier = value;
            }
        }

        /// <summary>
        /// An int passed through as is. This code gives its values no meaning and does no range
        /// check.
        /// </summary>
        [DispId(119)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int PutCall {
            get {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("PutCall", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PutCall;
            }
            set {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("PutCall", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.PutCall = value;
            }
        }

        /// <summary>
        /// Also an int forwarded with no check; the getter simply returns the control's current
        /// value.
        /// </summary>
        [DispId(104)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int OETemplate {
            get {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("OETemplate", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.OETemplate;
            }
            set {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("OETemplate", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.OETemplate = value;
            }
        }

        /// <summary>
        /// Typed object like Account. The getter returns the control's object and the setter passes
        /// the caller's object through without conversion.
        /// </summary>
        [DispId(123)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual object EmbeddedOE {
            get {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("EmbeddedOE", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.EmbeddedOE;
            }
            set {
                if ((this.ocx == null)) {
                    throw new AxHost.InvalidActiveXStateException("EmbeddedOE", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.EmbeddedOE = value;
            }
        }

        /// <summary>
        /// Accessors match the basket wrapper: synchronized on this instance, Combine to add, and
        /// Remove to drop the last matching handler.
        /// </summary>
        public event _DMiroliaOptChainEvents_OnAccountChangedEventHandler OnAccountChanged {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this._DMiroliaOptChainEvents_OnAccountChangedEvent = (_DMiroliaOptChainEvents_OnAccountChangedEventHandler)Delegate.Combine(this._DMiroliaOptChainEvents_OnAccountChangedEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this._DMiroliaOptChainEvents_OnAccountChangedEvent = (_DMiroliaOptChainEvents_OnAccountChangedEventHandler)Delegate.Remove(this._DMiroliaOptChainEvents_OnAccountChangedEvent, value);
            }
        }

        public event _DMiroliaOptChainEvents_OnPutCallChangedEventHandler OnPutCallChanged {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this._DMiroliaOptChainEvents_OnPutCallChangedEvent = (_DMiroliaOptChainEvents_OnPutCallChangedEventHandler)Delegate.Combine(this._DMiroliaOptChainEvents_OnPutCallChangedEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this._DMiroliaOptChainEvents_OnPutCallChangedEvent = (_DMiroliaOptChainEvents_OnPutCallChangedEventHandler)Delegate.Remove(this._DMiroliaOptChainEvents_OnPutCallChangedEvent, value);
            }
        }

        public event _DMiroliaOptChainEvents_OnUnderlierChangedEventHandler OnUnderlierChanged {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this._DMiroliaOptChainEvents_OnUnderlierChangedEvent = (_DMiroliaOptChainEvents_OnUnderlierChangedEventHandler)Delegate.Combine(this._DMiroliaOptChainEvents_OnUnderlierChangedEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this._DMiroliaOptChainEvents_OnUnderlierChangedEvent = (_DMiroliaOptChainEvents_OnUnderlierChangedEventHandler)Delegate.Remove(this._DMiroliaOptChainEvents_OnUnderlierChangedEvent, value);
            }
        }

        public event _DMiroliaOptChainEvents_OnOETemplateChangedEventHandler OnOETemplateChanged {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this._DMiroliaOptChainEvents_OnOETemplateChangedEvent = (_DMiroliaOptChainEvents_OnOETemplateChangedEventHandler)Delegate.Combine(this._DMiroliaOptChainEvents_OnOETemplateChangedEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this._DMiroliaOptChainEvents_OnOETemplateChangedEvent = (_DMiroliaOptChainEvents_OnOETemplateChangedEventHandler)Delegate.Remove(this._DMiroliaOptChainEvents_OnOETemplateChangedEvent, value);
            }
        }

        /// <summary>
        /// Subscribers get the six-value argument object built in the multicaster's
        /// OnOptionSelected.
        /// </summary>
        public event _DMiroliaOptChainEvents_OnOptionSelectedEventHandler OnOptionSelected {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this._DMiroliaOptChainEvents_OnOptionSelectedEvent = (_DMiroliaOptChainEvents_OnOptionSelectedEventHandler)Delegate.Combine(this._DMiroliaOptChainEvents_OnOptionSelectedEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this._DMiroliaOptChainEvents_OnOptionSelectedEvent = (_DMiroliaOptChainEvents_OnOptionSelectedEventHandler)Delegate.Remove(this._DMiroliaOptChainEvents_OnOptionSelectedEvent, value);
            }
        }

        /// <summary>
        /// Connects to the _DMiroliaOptChainEvents interface. As in the basket wrapper, any failure
        /// is swallowed, and none of the five events then fire.
        /// </summary>
        protected override void CreateSink()
        {
            try {
                this.eventMulticaster = new AxMiroliaOptChainEventMulticaster(this);
                this.cookie = new AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(ValreTra._DMiroliaOptChainEvents));
            }
            catch (System.Exception) {
            }
        }

        /// <summary>
        /// Swallows any exception from Disconnect, including the one a null cookie causes when
        /// CreateSink failed.
        /// </summary>
        protected override void DetachSink()
        {
            try {
                this.cookie.Disconnect();
            }
            catch (System.Exception) {
            }
        }

        /// <summary>
        /// Same as the basket version: a failed cast leaves ocx null, and the guards then throw on
        /// every member.
        /// </summary>
        protected override void AttachInterfaces()
        {
            try {
                this.ocx = ((ValreTra._DMiroliaOptChain)(this.GetOcx()));
            }
            catch (System.Exception) {
            }
        }

        /// <summary>
        /// Invokes the account handlers synchronously when any are subscribed; otherwise the event
        /// is dropped.
        /// </summary>
        internal void RaiseOnOnAccountChanged(object sender, _DMiroliaOptChainEvents_OnAccountChangedEvent e)
        {
            if ((this._DMiroliaOptChainEvents_OnAccountChangedEvent != null)) {
                this._DMiroliaOptChainEvents_OnAccountChangedEvent(sender, e);
            }
        }

        /// <summary>
        /// Same pattern for put/call changes; e.putCall holds the int the control sent.
        /// </summary>
        internal void RaiseOnOnPutCallChanged(object sender, _DMiroliaOptChainEvents_OnPutCallChangedEvent e)
        {
            if ((this._DMiroliaOptChainEvents_OnPutCallChangedEvent != null)) {
                this._DMiroliaOptChainEvents_OnPutCallChangedEvent(sender, e);
            }
        }

        /// <summary>
        /// Same pattern for underlier changes; e.underlier holds the string as received.
        /// </summary>
        internal void RaiseOnOnUnderlierChanged(object sender, _DMiroliaOptChainEvents_OnUnderlierChangedEvent e)
        {
            if ((this._DMiroliaOptChainEvents_OnUnderlierChangedEvent != null)) {
                this._DMiroliaOptChainEvents_OnUnderlierChangedEvent(sender, e);
            }
        }

        /// <summary>
        /// Same pattern for template changes; e.newTemplate holds the int as received.
        /// </summary>
        internal void RaiseOnOnOETemplateChanged(object sender, _DMiroliaOptChainEvents_OnOETemplateChangedEvent e)
        {
            if ((this._DMiroliaOptChainEvents_OnOETemplateChangedEvent != null)) {
                this._DMiroliaOptChainEvents_OnOETemplateChangedEvent(sender, e);
            }
        }

        /// <summary>
        /// Handlers receive all six values of the selection exactly as the control sent them,
        /// inside one argument object.
        /// </summary>
        internal void RaiseOnOnOptionSelected(object sender, _DMiroliaOptChainEvents_OnOptionSelectedEvent e)
        {
            if ((this._DMiroliaOptChainEvents_OnOptionSelectedEvent != null)) {
                this._DMiroliaOptChainEvents_OnOptionSelectedEvent(sender, e);
            }
        }
    }

    public class _DMiroliaOptChainEvents_OnAccountChangedEvent
    {
        /// <summary>
        /// The object as delivered by the control, stored without conversion.
        /// </summary>
        public object pNewAccount;

        public _DMiroliaOptChainEvents_OnAccountChangedEvent(object pNewAccount)
        {
            this.pNewAccount = pNewAccount;
        }
    }

    public class _DMiroliaOptChainEvents_OnPutCallChangedEvent
    {
        /// <summary>
        /// The int as delivered; nothing here limits its range.
        /// </summary>
        public int putCall;

        public _DMiroliaOptChainEvents_OnPutCallChangedEvent(int putCall)
        {
            this.putCall = putCall;
        }
    }

    public class _DMiroliaOptChainEvents_OnUnderlierChangedEvent
    {
        public string underlier;

        public _DMiroliaOptChainEvents_OnUnderlierChangedEvent(string underlier)
        {
            this.underlier = underlier;
        }
    }

    public class _DMiroliaOptChainEvents_OnOETemplateChangedEvent
    {
        public int newTemplate;

        public _DMiroliaOptChainEvents_OnOETemplateChangedEvent(int newTemplate)
        {
            this.newTemplate = newTemplate;
        }
    }

    /// <summary>
    /// Holds the six values of one selection as COM delivered them. dStrike is a double and the
    /// month, year and lParam are ints, all without a range check here.
    /// </summary>
    public class _DMiroliaOptChainEvents_OnOptionSelectedEvent
    {
        public string symbol;
        public double dStrike;
        public int putCall;
        public int lExpMonth;
        public int lExpYear;
        public int lParam;

        /// <summary>
        /// The parameter order must match the call in the multicaster: symbol, strike, putCall,
        /// month, year, lParam. Swapping two of the int arguments would still compile and silently
        /// mix up the fields.
        /// </summary>
        public _DMiroliaOptChainEvents_OnOptionSelectedEvent(string symbol, double dStrike, int putCall, int lExpMonth, int lExpYear, int lParam)
        {
            this.symbol = symbol;
            this.dStrike = dStrike;
            this.putCall = putCall;
            this.lExpMonth = lExpMonth;
            this.lExpYear = lExpYear;
            this.lParam = lParam;
        }
    }

    /// <summary>
    /// ClassInterface None for the same reason as the basket multicaster: COM sees only the
    /// _DMiroliaOptChainEvents interface.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class AxMiroliaOptChainEventMulticaster : ValreTra._DMiroliaOptChainEvents
    {

        /// <summary>
        /// The option-chain wrapper that receives the events; it is also passed as the sender of
        /// each one.
        /// </summary>
        private AxMiroliaOptChain parent;

        public AxMiroliaOptChainEventMulticaster(AxMiroliaOptChain parent)
        {
            this.parent = parent;
        }

        /// <summary>
        /// Wraps the account object and raises it with the parent wrapper as sender.
        /// </summary>
        public virtual void OnAccountChanged(object pNewAccount)
        {
            _DMiroliaOptChainEvents_OnAccountChangedEvent e = new _DMiroliaOptChainEvents_OnAccountChangedEvent(pNewAccount);
            this.parent.RaiseOnOnAccountChanged(this.parent, e);
        }

        /// <summary>
        /// Wraps the int and raises it through RaiseOnOnPutCallChanged.
        /// </summary>
        public virtual void OnPutCallChanged(int putCall)
        {
            _DMiroliaOptChainEvents_OnPutCallChangedEvent e = new _DMiroliaOptChainEvents_OnPutCallChangedEvent(putCall);
            this.parent.RaiseOnOnPutCallChanged(this.parent, e);
        }

        /// <summary>
        /// Wraps the string and raises it through RaiseOnOnUnderlierChanged.
        /// </summary>
        public virtual void OnUnderlierChanged(string underlier)
        {
            _DMiroliaOptChainEvents_OnUnderlierChangedEvent e = new _DMiroliaOptChainEvents_OnUnderlierChangedEvent(underlier);
            this.parent.RaiseOnOnUnderlierChanged(this.parent, e);
        }

        /// <summary>
        /// Wraps the int and raises it through RaiseOnOnOETemplateChanged.
        /// </summary>
        public virtual void OnOETemplateChanged(int newTemplate)
        {
            _DMiroliaOptChainEvents_OnOETemplateChangedEvent e = new _DMiroliaOptChainEvents_OnOETemplateChangedEvent(newTemplate);
            this.parent.RaiseOnOnOETemplateChanged(this.parent, e);
        }

        /// <summary>
        /// Copies all six arguments in order into one event-argument object before raising, so
        /// handlers get a single e instead of six parameters.
        /// </summary>
        public virtual void OnOptionSelected(string symbol, double dStrike, int putCall, int lExpMonth, int lExpYear, int lParam)
        {
            _DMiroliaOptChainEvents_OnOptionSelectedEvent e = new _DMiroliaOptChainEvents_OnOptionSelectedEvent(symbol, dStrike, putCall, lExpMonth, lExpYear, lParam);
            this.parent.RaiseOnOnOptionSelected(this.parent, e);
        }
    }

    /// <summary>
    /// Each handler delegate pairs sender, which the multicasters set to the wrapper control, with
    /// its own per-event argument class.
    /// </summary>
    public delegate void _DMiroliaBasketEvents_OnAccountChangedEventHandler(object sender, _DMiroliaBasketEvents_OnAccountChangedEvent e);

    public delegate void _DMiroliaBasketEvents_OnBasketChangedEventHandler(object sender, _DMiroliaBasketEvents_OnBasketChangedEvent e);

    /// <summary>
    /// The delegates from here on follow the same shape for other event interfaces, named by
    /// interface and event; only the basket and option-chain delegates are used by the wrappers
    /// above.
    /// </summary>
    public delegate void _DMiroliaL2Events_OnAccountChangedEventHandler(object sender, _DMiroliaL2Events_OnAccountChangedEvent e);

    public delegate void _DMiroliaL2Events_OnECNViewChangedEventHandler(object sender, _DMiroliaL2Events_OnECNViewChangedEvent e);

    public delegate void _DMiroliaL2Events_OnOEHeightChangedEventHandler(object sender, _DMiroliaL2Events_OnOEHeightChangedEvent e);

    public delegate void _DMiroliaL2Events_OnOETemplateChangedEventHandler(object sender, _DMiroliaL2Events_OnOETemplateChangedEvent e);

    public delegate void _DMiroliaL2Events_OnQQHeightChangedEventHandler(object sender, _DMiroliaL2Events_OnQQHeightChangedEvent e);

    public delegate void _DMiroliaL2Events_OnSymbolChangedEventHandler(object sender, _DMiroliaL2Events_OnSymbolChangedEvent e);

    public delegate void _DMiroliaL2Events_OnTickerWidthChangedEventHandler(object sender, _DMiroliaL2Events_OnTickerWidthChangedEvent e);

    public delegate void _DMiroliaMatEvents_OnAccountDblClkEventHandler(object sender, _DMiroliaMatEvents_OnAccountDblClkEvent e);

    public delegate void _DMiroliaMatEvents_OnActiveTabChangedEventHandler(object sender, _DMiroliaMatEvents_OnActiveTabChangedEvent e);

    public delegate void _DMiroliaMatEvents_OnMATGroupChangedEventHandler(object sender, _DMiroliaMatEvents_OnMATGroupChangedEvent e);

    public delegate void _DMiroliaMatEvents_OnSymbolChangedEventHandler(object sender, _DMiroliaMatEvents_OnSymbolChangedEvent e);

    public delegate void _DMiroliaOpenOrdersCtrlEvents_OnAccountChangedEventHandler(object sender, _DMiroliaOpenOrdersCtrlEvents_OnAccountChangedEvent e);

    public delegate void _DMiroliaOptChainEvents_OnAccountChangedEventHandler(object sender, _DMiroliaOptChainEvents_OnAccountChangedEvent e);

    public delegate void _DMiroliaOptChainEvents_OnOETemplateChangedEventHandler(object sender, _DMiroliaOptChainEvents_OnOETemplateChangedEvent e);

    public delegate void _DMiroliaOptChainEvents_OnOptionSelectedEventHandler(object sender, _DMiroliaOptChainEvents_OnOptionSelectedEvent e);

    public delegate void _DMiroliaOptChainEvents_OnPutCallChangedEventHandler(object sender, _DMiroliaOptChainEvents_OnPutCallChangedEvent e);

    public delegate void _DMiroliaOptChainEvents_OnUnderlierChangedEventHandler(object sender, _DMiroliaOptChainEvents_OnUnderlierChangedEvent e);

    public delegate void _DMiroliaOrderBookEvents_OnAccountChangedEventHandler(object sender, _DMiroliaOrderBookEvents_OnAccountChangedEvent e);

    public delegate void _DMiroliaOrderBookEvents_OnBookShowFlagsChangedEventHandler(object sender, _DMiroliaOrderBookEvents_OnBookShowFlagsChangedEvent e);

    public delegate void _DMiroliaOrderBookEvents_OnBookViewChangedEventHandler(object sender, _DMiroliaOrderBookEvents_OnBookViewChangedEvent e);

    public delegate void _DMiroliaPositionsEvents_OnAccountChangedEventHandler(object sender, _DMiroliaPositionsEvents_OnAccountChangedEvent e);

    public delegate void _DMiroliaPositionsEvents_OnBrowseToEventHandler(object sender, _DMiroliaPositionsEvents_OnBrowseToEvent e);

    public delegate void _DMiroliaPositionsEvents_OnManualSymbolFocusChangedEventHandler(object sender, _DMiroliaPositionsEvents_OnManualSymbolFocusChangedEvent e);

    public delegate void _DMiroliaPositionsEvents_OnOETemplateChangedEventHandler(object sender, _DMiroliaPositionsEvents_OnOETemplateChangedEvent e);

    public delegate void _DMiroliaWatchEvents_OnAccountChangedEventHandler(object sender, _DMiroliaWatchEvents_OnAccountChangedEvent e);

    public delegate void _DMiroliaWatchEvents_OnBrowseToEventHandler(object sender, _DMiroliaWatchEvents_OnBrowseToEvent e);

    public delegate void _DMiroliaWatchEvents_OnManualSymbolFocusChangedEventHandler(object sender, _DMiroliaWatchEvents_OnManualSymbolFocusChangedEvent e);

    public delegate void _DMiroliaWatchEvents_OnOETemplateChangedEventHandler(object sender, _DMiroliaWatchEvents_OnOETemplateChangedEvent e);

    /// <summary>
    /// Like every delegate here it returns void, so a handler cannot hand a result back to the
    /// control through the event.
    /// </summary>
    public delegate void _DMiroliaWatchEvents_OnWatchlistChangedEventHandler(object sender, _DMiroliaWatchEvents_OnWatchlistChangedEvent e);
}
