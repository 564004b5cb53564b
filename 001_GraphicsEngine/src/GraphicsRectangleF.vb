''' <summary>
''' A simple Rectangle structure
''' </summary>
Public Structure GraphicsRectangleF
    ''' <summary>
    ''' Width and Height are never checked, so a negative size is kept as given. Right and Bottom
    ''' then fall to the left of or above X and Y.
    ''' </summary>
    Public X As Single
    Public Y As Single
    Public Width As Single
    Public Height As Single
    ''' <summary>
    ''' A new rectangle
    ''' </summary>
    ''' <param name="sx">X position</param>
    ''' <param name="sy">Y position</param>
    ''' <param name="sw">Width</param>
    ''' <param name="sh">Height</param>
    Public Sub New(ByVal sx As Single, ByVal sy As Single, ByVal sw As Single, ByVal sh As Single)
        X = sx
        Y = sy
        Width = sw
        Height = sh
    End Sub
    Public ReadOnly Property Left As Single
        Get
            Return X
        End Get
    End Property
    Public ReadOnly Property Right As Single
        Get
            Return X + Width
        End Get
    End Property
    Public ReadOnly Property Bottom As Single
        Get
            Return Y + Height
        End Get
    End Property
    Public ReadOnly Property Top As Single
        Get
            Return Y
        End Get
    End Property
    ''' <summary>
    ''' Empty Rectangle
    ''' </summary>
    Public Shared ReadOnly Property Empty As GraphicsRectangleF
        Get
            ' All four fields are zero, the same as the default value of the structure.
            Return New GraphicsRectangleF()
        End Get
    End Property
    Public Shared Operator <>(ByVal x As GraphicsRectangleF, ByVal y As GraphicsRectangleF) As Boolean
        Return Not (x = y)
    End Operator

    ''' <summary>
    ''' Equality compares all four Single fields exactly, so values that differ only by rounding are
    ''' unequal. A rectangle holding NaN is not even equal to itself.
    ''' </summary>
    Public Shared Operator =(ByVal x As GraphicsRectangleF, ByVal y As GraphicsRectangleF) As Boolean
        Return x.X = y.X AndAlso x.Y = y.Y AndAlso x.Width = y.Width AndAlso x.Height = y.Height
    End Operator
    ''' <summary>
    ''' Gets the smallest rectangle that contains both rectangles.
    ''' </summary>
    ''' <param name="a">Rectangle</param>
    ''' <param name="b">Rectangle</param>
    ''' <returns>Rectangle</returns>
    Public Shared Function Union(ByVal a As GraphicsRectangleF, ByVal b As GraphicsRectangleF) As GraphicsRectangleF
        ' Empty rectangles are not skipped, so a union with Empty stretches to the origin.
        ' Example: (0,0,2,2) with (5,1,1,4) gives (0,0,6,5).
        Dim minx As Single = Math.Min(a.X, b.X)
        Dim maxx As Single = Math.Max(a.X + a.Width, b.X + b.Width)
        Dim miny As Single = Math.Min(a.Y, b.Y)
        Dim maxy As Single = Math.Max(a.Y + a.Height, b.Y + b.Height)
        Return New GraphicsRectangleF(minx, miny, maxx - minx, maxy - miny)
    End Function
    ''' <summary>
    ''' Gets the offsets between the two rectangles, with the smaller rectangle first.
    ''' </summary>
    ''' <param name="smaller">Rectangle</param>
    ''' <param name="larger">Rectangle</param>
    ''' <returns>Rectangle</returns>
    Public Shared Function Offsets(ByVal smaller As GraphicsRectangleF, ByVal larger As GraphicsRectangleF) As GraphicsRectangleF
        ' Each field is larger minus smaller, with no check of which is bigger. Example: smaller
        ' (1,1,2,2) and larger (0,0,4,4) give (-1,-1,2,2).
        Return New GraphicsRectangleF(larger.X - smaller.X, larger.Y - smaller.Y, larger.Width - smaller.Width, larger.Height - smaller.Height)
    End Function
    ''' <summary>
    ''' Returns a string that represents the current object.
    ''' </summary>
    ''' <returns>String</returns>
    Public Overrides Function ToString() As String
        Return "{x=" & X & ",y=" & Y & ",width=" & Width & ",height=" & Height & "}"
    End Function
    ''' <summary>
    ''' Checks if a point is contained by the rectangle
    ''' </summary>
    ''' <param name="p">Point</param>
    ''' <returns>True if contained</returns>
    Public Function Contains(ByVal p As GraphicsVector2) As Boolean
        ' Edges count as inside, so a point exactly on Right or Bottom is contained.
        Return p.X >= X AndAlso p.Y >= Y AndAlso p.X <= Right AndAlso p.Y <= Bottom
    End Function

    ''' <summary>
    ''' Gets an array of points that represents the rectangle 
    ''' </summary>
    Public Function GetPoints() As GraphicsVector2()
        ' Corners run top-left, top-right, bottom-right, bottom-left, which is clockwise when Y
        ' grows downward.
        Dim results(3) As GraphicsVector2
        results(0).X = Me.X
        results(0).Y = Me.Y
        results(1).X = Me.Right
        results(1).Y = Me.Y
        results(2).X = Me.Right
        results(2).Y = Me.Bottom
        results(3).X = Me.X
        results(3).Y = Me.Bottom
        Return results
    End Function
    ''' <summary>
    ''' Gets an array of points that represents the rectangle 
    ''' </summary>
    Public Function GetPointsWithCenter() As GraphicsVector2()
        ' The same four corners in the same order, then the center at index 4. Example: (0,0,10,4)
        ' has its center at (5,2).
        Dim results(4) As GraphicsVector2
        results(0).X = Me.X
        results(0).Y = Me.Y
        results(1).X = Me.Right
        results(1).Y = Me.Y
        results(2).X = Me.Right
        results(2).Y = Me.Bottom
        results(3).X = Me.X
        results(3).Y = Me.Bottom
        results(4).X = Me.X + (Me.Width / 2S)
        results(4).Y = Me.Y + (Me.Height / 2S)

        Return results
    End Function
    ''' <summary>
    ''' The two points may be any pair of opposite corners, in either order. Width and height are
    ''' never negative. Example: (4,1) and (1,3) give (1,1,3,2).
    ''' </summary>
    Public Shared Function FromPoints(ByVal a As GraphicsVector2, ByVal b As GraphicsVector2) As GraphicsRectangleF
        Dim w As Single
        Dim h As Single
        w = Math.Abs(a.X - b.X)
        h = Math.Abs(a.Y - b.Y)


        Dim x As Single
        Dim y As Single
        x = Math.Min(a.X, b.X)
        y = Math.Min(a.Y, b.Y)
        Return New GraphicsRectangleF(x, y, w, h)
    End Function
    Public ReadOnly Property Location As GraphicsVector2
        Get
            Return New GraphicsVector2(X, Y)
        End Get
    End Property
End Structure
