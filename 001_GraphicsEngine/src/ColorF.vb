''' <summary>
''' </summary>
<ColorFAnimator()> _
Public Structure ColorF
    ''' <summary>
    ''' Channels are nominally in the range 0 to 1, but nothing here clamps them except ToString. A
    ''' default ColorF has all four channels at zero, which is what Transparent uses.
    ''' </summary>
    Public R, G, B, A As Single

#Region "Static Colors"
    ''' <summary>
    ''' </summary>
    Public Shared ReadOnly White As New ColorF(1.0F, 1.0F, 1.0F, 1.0F)
    ''' <summary>
    ''' </summary>
    Public Shared ReadOnly Red As New ColorF(1.0F, 0.0F, 0.0F, 1.0F)
    ''' <summary>
    ''' </summary>
    Public Shared ReadOnly Black As New ColorF(0.0F, 0.0F, 0.0F, 1.0F)
    ''' <summary>
    ''' </summary>
    Public Shared ReadOnly Transparent As New ColorF()
    ''' <summary>
    ''' </summary>
    Public Shared ReadOnly Blue As New ColorF(0.0F, 0.0F, 1.0F, 1.0F)
    ''' <summary>
    ''' </summary>
    Public Shared ReadOnly Green As New ColorF(0.0F, 1.0F, 0.0F, 1.0F)
    ''' <summary>
    ''' </summary>
    Public Shared ReadOnly Yellow As New ColorF(1.0F, 1.0F, 0.0F, 1.0F)
    ''' <summary>
    ''' </summary>
    Public Shared ReadOnly DarkGray As New ColorF(0.6627451F, 0.6627451F, 0.6627451F, 1.0F)
    ''' <summary>
    ''' </summary>
    Public Shared ReadOnly MediumGray As New ColorF(0.7490196F, 0.7490196F, 0.7490196F, 1.0F)
    ''' <summary>
    ''' </summary>
    Public Shared ReadOnly LightGray As New ColorF(0.827451F, 0.827451F, 0.827451F, 1.0F)
    ''' <summary>
    ''' </summary>
    Public Shared ReadOnly LightestGray As New ColorF(0.88235295F, 0.88235295F, 0.88235295F, 1.0F)
    ''' <summary>
    ''' </summary>
    Public Shared ReadOnly DarkerGray As New ColorF(0.2509804F, 0.2509804F, 0.2509804F, 1.0F)

    ''' <summary>
    ''' </summary>
    Public Shared ReadOnly DarkGreen As New ColorF(0.0F, 0.6627451F, 0.0F, 1.0F)

    ''' <summary>
    ''' </summary>
    Public Shared ReadOnly DarkBlue As New ColorF(0.0F, 0.0F, 0.6627451F, 1.0F)
#End Region

    ''' <summary>
    ''' </summary>
    Public Sub New(ByVal rr As Single, ByVal gg As Single, ByVal bb As Single, ByVal aa As Single)
        Me.R = rr
        Me.G = gg
        Me.B = bb
        Me.A = aa
    End Sub

    ''' <summary>
    ''' </summary>
    Public Shared Function FromARGB(ByVal aa As Single, ByVal rr As Single, ByVal gg As Single, ByVal bb As Single) As ColorF
        ' Does the same as the constructor, but takes alpha first to match the #AARRGGBB order.
        Return New ColorF With {.A = aa, .R = rr, .G = gg, .B = bb}
    End Function

    ''' <summary>
    ''' </summary>
    Public Shared Function Invert(ByVal c As ColorF) As ColorF
        ' Mirrors each color channel around 1 and keeps alpha. For example, (0.2, 0.5, 1, 0.8)
        ' becomes (0.8, 0.5, 0, 0.8).
        Return New ColorF With {.R = 1.0F - c.R, .G = 1.0F - c.G, .B = 1.0F - c.B, .A = c.A}
    End Function

    ''' <summary>
    ''' </summary>
    Public Shared Function FromHTML(ByVal htmlColor As String) As ColorF
        ' Starts from all zeros, so a string that FromString does not accept yields fully
        ' transparent black.
        Dim c As New ColorF()
        c.FromString(htmlColor)
        Return c
    End Function

    ''' <summary>
    ''' </summary>
    Public Shared Operator <>(ByVal x As ColorF, ByVal y As ColorF) As Boolean
        Return Not (x = y)
    End Operator
    ''' <summary>
    ''' </summary>
    Public Shared Operator =(ByVal x As ColorF, ByVal y As ColorF) As Boolean
        ' Compares all four floats exactly, so colors that differ only by rounding, such as
        ' animated results, compare unequal.
        Return (x.R = y.R AndAlso x.G = y.G AndAlso x.B = y.B AndAlso x.A = y.A)
    End Operator

    ''' <summary>
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Return the ColorF object as a string in standard hex (#AARRGGBB) format
        Dim data As Integer() = {CInt(A * 255), CInt(R * 255), CInt(G * 255), CInt(B * 255)}
        ' Each channel is scaled to 0–255 and clamped. R = 1.2 gives 306, clamped to 255, and a
        ' negative channel gives 0. CInt rounds halves to even, so 0.5 × 255 = 127.5 becomes 128.
        For x As Integer = 0 To data.Length - 1
            If (data(x) > 255) Then data(x) = 255
            If (data(x) < 0) Then data(x) = 0
        Next
        ' Alpha comes first, so opaque red formats as #FFFF0000.
        Return "#" & data(0).ToString("X2") & data(1).ToString("X2") & data(2).ToString("X2") & data(3).ToString("X2")
    End Function
    ''' <summary>
    ''' </summary>
    Public Sub FromString(ByVal value As String)
        ' Read a color from a standard hex string (#AARRGGBB)
        If ((value IsNot Nothing) AndAlso value.Length > 0) Then
            ' Only a nine-character string starting with # is read. Any other input leaves the
            ' color unchanged, and non-hex digits make Convert.ToInt32 throw.
            If ((value(0) = "#"c) AndAlso value.Length = 9) Then
                ' Each hex pair is divided by 255 to return to the 0–1 range. For example, 80 is
                ' 128, which gives about 0.502.
                A = Convert.ToInt32(value.Substring(1, 2), 16) / 255
                R = Convert.ToInt32(value.Substring(3, 2), 16) / 255
                G = Convert.ToInt32(value.Substring(5, 2), 16) / 255
                B = Convert.ToInt32(value.Substring(7, 2), 16) / 255
            End If
        End If
    End Sub
End Structure
