''' <summary>
''' A window the device presents to through a swap chain. A device subclasses it for its own
''' window handles.
''' </summary>
Public MustInherit Class GraphicsWindow
    Inherits GraphicsBase

    Public MustOverride ReadOnly Property ClientSize As GraphicsSize

    ''' <summary>
    ''' Raised by the subclass, through OnClientSizeChanged, when ClientSize changes.
    ''' </summary>
    Public Event ClientSizeChanged(ByVal sender As Object, ByVal e As EventArgs)

    Protected Sub OnClientSizeChanged()
        RaiseEvent ClientSizeChanged(Me, EventArgs.Empty)
    End Sub
End Class
