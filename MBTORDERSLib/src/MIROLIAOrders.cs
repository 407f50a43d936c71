/*
 * Declares an account-state enum and four delegate types, each taking one open order marshaled as
 * a COM interface.
 */
using System;
using System.Runtime.InteropServices;

namespace MBTORDERSLib
{
    /// <summary>
    /// Members take implicit values zero to four in declaration order; reordering them changes the
    /// numbers callers see.
    /// </summary>
    [Guid("1588AF7A-7641-4B37-8BB6-7C6BA03561E9")]
    public enum enumAcctState
    {
        asUnloaded,
        asLoading,
        asReloading,
        asLoaded,
        asUnavailable
    }

    /// <summary>
    /// ComVisible(false) keeps these delegates out of COM exports.
    /// </summary>
    [ComVisible(false)]
    public delegate void _IMiroliaOrderClientEvents_OnRemoveEventHandler([In, MarshalAs(UnmanagedType.Interface)] MiroliaOpenOrder pOrd);

    [ComVisible(false)]
    public delegate void _IMiroliaOrderClientEvents_OnReplacePlacedEventHandler([In, MarshalAs(UnmanagedType.Interface)] MiroliaOpenOrder pOrd);

    [ComVisible(false)]
    public delegate void _IMiroliaOrderClientEvents_OnReplaceRejectedEventHandler([In, MarshalAs(UnmanagedType.Interface)] MiroliaOpenOrder pOrd);

    [ComVisible(false)]
    public delegate void _IMiroliaOrderClientEvents_OnSubmitEventHandler([In, MarshalAs(UnmanagedType.Interface)] MiroliaOpenOrder pOrd);
}
