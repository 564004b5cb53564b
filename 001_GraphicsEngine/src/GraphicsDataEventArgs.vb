''' <summary>
''' Passes the changed item to ItemChanged handlers; setting Handled stops the owner from queuing it
''' as pending.
''' </summary>
Public Class GraphicsDataEventArgs
    Inherits EventArgs

    Public Item As IGraphicsDataItem
    Public Handled As Boolean
End Class
