' Minimal lifecycle contract: an engine exposes only Initialize and Terminate.
Option Explicit On
Option Strict On

Public Interface IStoreEngine

    Sub Initialize()

    Sub Terminate()

End Interface
