' Declares the event callback signature and a status enumeration in which only Running is
' positive.
Namespace Iso_Modul

    Public Delegate Sub IsoEventHandler(ByVal e As EventIsoArgs)

    Public Enum Status
        Running = 1
        InvalidHandle = -1
        NoDevice = -2
        NotEnoughMemory = -3
        LimitExceeded = -4
        NotReady = -5
    End Enum

End Namespace
