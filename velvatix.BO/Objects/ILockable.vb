' velvatix.BO core: ILockable as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Public Interface ILockable
        Property LockingMessage As Object
        Property isLocked As Object
        Property isLockedBy As Object
    End Interface

End Namespace
