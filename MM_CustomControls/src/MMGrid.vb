Namespace MMGrid

    ''' <summary>Event data of DocGrid.ImageClick; the clicked ImageButton is the sender.</summary>
    Public Class MM_Event_Args
        Inherits EventArgs
    End Class

End Namespace
