' Declares one writable Boolean feature flag.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("30C6D1E1-E521-430b-8B55-EA2832E5DC77")> _
Public Interface IDataServer

#Region "Properties"

    Property UIDetectorFeatureEnabled As Boolean

#End Region

End Interface
