/*
 * Declares the interop enumerations for the history library: error codes, event kinds and two tick
 * filters, all int-backed with implicit values except one explicit jump, so reordering or
 * inserting members changes the numbers carried across the boundary.
 */
namespace MBTHISTLib
{
    using System;
    using System.Runtime.InteropServices;

    [Guid("5C5674C1-29F0-42DE-9147-58B63A916C27")]
    public enum enumHistErrorType
    {
        /// <summary>
        /// errNoError is 0, so it is also the value of a default or unset field.
        /// </summary>
        errNoError,
        errClientSideConnect,
        errClientSideTimeout,
        errClientSideSend,
        errClientSideRecv,
        errClientSideMemoryAlloc,
        errClientSideDecompress,
        errClientSideParsing,
        /// <summary>
        /// The explicit 11 leaves 8 to 10 unassigned: client-side codes take 0 to 7, and
        /// server-side codes run 11 to 21, so any code of 11 or more is server-side.
        /// </summary>
        errServerSideMaintInProgress = 11,
        errServerSideInvalidRequest,
        errServerSideDataLoad,
        errServerSideMemoryAlloc,
        errServerSideNoRequestData,
        errServerSideCompress,
        errServerSideFormatting,
        errServerSideInvalidUserOrPwd,
        errServerSideLockedOut,
        errServerSideInternalDatabaseError,
        errServerSideNotEntitled
    }

    [Guid("5C5674C1-29F0-42DE-9147-58B63A916C25")]
    public enum enumHistEventType
    {
        hetInitial,
        hetNew,
        hetUpdate
    }

    /// <summary>
    /// Same members and values 0 to 4 as enumTickTypeFilter, so a value casts between the two
    /// unchanged; only that one carries a Guid.
    /// </summary>
    public enum enumTickRequestFilter
    {
        trfAllTicks,
        trfTradesTicks,
        trfBidAskTicks,
        trfBidTicks,
        trfAskTicks
    }

    [Guid("5C5674C1-29F0-42DE-9147-58B63A916C23")]
    public enum enumTickTypeFilter
    {
        trfAllTicks,
        trfTradesTicks,
        trfBidAskTicks,
        trfBidTicks,
        trfAskTicks
    }
}
