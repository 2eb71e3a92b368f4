''' <summary>
''' A drawable that lives only for a while, such as a missile or an explosion; it raises
''' NoLongerInUse when done, and its owner then removes and disposes it.
''' </summary>
Public Interface ITemporaryDrawableEntity
    Inherits IDrawableEntity, IDisposable

    Event NoLongerInUse(ByRef drawable As ITemporaryDrawableEntity)
End Interface
