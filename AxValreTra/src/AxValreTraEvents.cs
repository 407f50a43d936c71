/*
 * Defines plain data holders for control events: each class carries either one public field, an
 * account object or an integer template number, copied in by its only constructor, or no data at
 * all. A caller builds an instance with the value and reads the field directly. No method, check
 * or shared state links the classes.
 */
namespace AxValreTra
{
    // Event argument classes named by the delegates at the end of AxValreTra.cs for the controls
    // this assembly has no wrapper for (L2, Mat, OpenOrdersCtrl, OrderBook, Positions, Watch).
    // Nothing here raises them. OnAccountChanged and OnOETemplateChanged take the same fields as
    // the same-named basket and option chain events in AxValreTra.cs; for the rest the file shows
    // no parameters, so those classes are left empty.

    public class _DMiroliaL2Events_OnAccountChangedEvent
    {
        /// <summary>
        /// Typed object, so whatever is passed is stored as is, null included, and readers must
        /// cast it themselves.
        /// </summary>
        public object pNewAccount;

        /// <summary>
        /// This is the only constructor, so the payload cannot be built without the account
        /// argument; the public field can still be reassigned afterwards.
        /// </summary>
        public _DMiroliaL2Events_OnAccountChangedEvent(object pNewAccount)
        {
            this.pNewAccount = pNewAccount;
        }
    }

    /// <summary>
    /// Empty payloads keep only the implicit parameterless constructor and carry no data.
    /// </summary>
    public class _DMiroliaL2Events_OnECNViewChangedEvent { }

    public class _DMiroliaL2Events_OnOEHeightChangedEvent { }

    public class _DMiroliaL2Events_OnOETemplateChangedEvent
    {
        /// <summary>
        /// A raw int with no range check, so zero or negative template numbers pass through
        /// unchanged.
        /// </summary>
        public int newTemplate;

        public _DMiroliaL2Events_OnOETemplateChangedEvent(int newTemplate)
        {
            this.newTemplate = newTemplate;
        }
    }

    public class _DMiroliaL2Events_OnQQHeightChangedEvent { }

    public class _DMiroliaL2Events_OnSymbolChangedEvent { }

    public class _DMiroliaL2Events_OnTickerWidthChangedEvent { }

    public class _DMiroliaMatEvents_OnAccountDblClkEvent { }

    public class _DMiroliaMatEvents_OnActiveTabChangedEvent { }

    public class _DMiroliaMatEvents_OnMATGroupChangedEvent { }

    public class _DMiroliaMatEvents_OnSymbolChangedEvent { }

    /// <summary>
    /// Same shape as the L2 account payload: a single object field set once by the constructor.
    /// </summary>
    public class _DMiroliaOpenOrdersCtrlEvents_OnAccountChangedEvent
    {
        public object pNewAccount;

        public _DMiroliaOpenOrdersCtrlEvents_OnAccountChangedEvent(object pNewAccount)
        {
            this.pNewAccount = pNewAccount;
        }
    }

    public class _DMiroliaOrderBookEvents_OnAccountChangedEvent
    {
        public object pNewAccount;

        public _DMiroliaOrderBookEvents_OnAccountChangedEvent(object pNewAccount)
        {
            this.pNewAccount = pNewAccount;
        }
    }

    public class _DMiroliaOrderBookEvents_OnBookShowFlagsChangedEvent { }

    public class _DMiroliaOrderBookEvents_OnBookViewChangedEvent { }

    public class _DMiroliaPositionsEvents_OnAccountChangedEvent
    {
        public object pNewAccount;

        public _DMiroliaPositionsEvents_OnAccountChangedEvent(object pNewAccount)
        {
            this.pNewAccount = pNewAccount;
        }
    }

    public class _DMiroliaPositionsEvents_OnBrowseToEvent { }

    public class _DMiroliaPositionsEvents_OnManualSymbolFocusChangedEvent { }

    /// <summary>
    /// Same shape as the L2 template payload: the constructor stores any int unchecked.
    /// </summary>
    public class _DMiroliaPositionsEvents_OnOETemplateChangedEvent
    {
        public int newTemplate;

        public _DMiroliaPositionsEvents_OnOETemplateChangedEvent(int newTemplate)
        {
            this.newTemplate = newTemplate;
        }
    }

    public class _DMiroliaWatchEvents_OnAccountChangedEvent
    {
        public object pNewAccount;

        public _DMiroliaWatchEvents_OnAccountChangedEvent(object pNewAccount)
        {
            this.pNewAccount = pNewAccount;
        }
    }

    public class _DMiroliaWatchEvents_OnBrowseToEvent { }

    public class _DMiroliaWatchEvents_OnManualSymbolFocusChangedEvent { }

    /// <summary>
    /// The int is copied as given, so every template payload holds exactly what its caller
    /// supplied.
    /// </summary>
    public class _DMiroliaWatchEvents_OnOETemplateChangedEvent
    {
        public int newTemplate;

        public _DMiroliaWatchEvents_OnOETemplateChangedEvent(int newTemplate)
        {
            this.newTemplate = newTemplate;
        }
    }

    /// <summary>
    /// Carries no data, like the other empty payloads.
    /// </summary>
    public class _DMiroliaWatchEvents_OnWatchlistChangedEvent { }
}
