' Holds one process-wide clsGlobal instance, created when the module is first used.
Option Strict Off
Option Explicit On
Module modGlobalObjectInstance

    Public gobGlobals As New clsGlobal

End Module
