''' <summary>
''' Rigid link at one end of a line, from the end point (x1, y1, z1) to the offset point
''' (x2, y2, z2).
''' </summary>
Friend Structure rvtRigidLink
    Public x1, y1, z1 As Double
    Public x2, y2, z2 As Double

    ''' <summary>
    ''' A link exists when its two points differ; a link left at its end point offsets nothing.
    ''' </summary>
    Public ReadOnly Property alive As Boolean
        Get
            Return x1 <> x2 OrElse y1 <> y2 OrElse z1 <> z2
        End Get
    End Property
End Structure
