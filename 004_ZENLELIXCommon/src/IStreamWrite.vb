' Contract for writing tagged values to a stream, mirroring IStreamRead: each Write overload pairs
' an item tag with a value of one supported type. WriteStart takes a string and WriteEnd closes
' the write. The Nothing properties and ItemText match the read side, so that data written by one
' implementation can be read back by the other.
Option Strict On
Option Explicit On
Public Interface IStreamWrite
    Sub WriteStart(ByVal value As String)
    Sub WriteEnd()
    Sub Write(ByVal itemTag As String, ByVal value As String)
    Sub Write(ByVal itemTag As String, ByVal value As Integer)
    Sub Write(ByVal itemTag As String, ByVal value() As Integer)
    Sub Write(ByVal itemTag As String, ByVal value As Double)
    Sub Write(ByVal itemTag As String, ByVal value(,) As Double)
    Sub Write(ByVal itemTag As String, ByVal value() As Double)
    Sub Write(ByVal itemTag As String, ByVal value As Single)
    Sub Write(ByVal itemTag As String, ByVal value As Boolean)
    Sub Write(ByVal itemTag As String, ByVal value() As Boolean)
    ''' <summary>
    ''' Declared with a separate name to mirror ReadUtilityObject on the reader, so utility objects
    ''' are written and read through matching calls.
    ''' </summary>
    Sub WriteUtilityObject(ByVal itemTag As String, ByVal value As cUtilityBase)
    Sub Write(ByVal itemTag As String, ByVal value As cModelBase)
    Sub Write(ByVal itemTag As String, ByVal value As System.Drawing.Font)
    Sub Write(ByVal itemTag As String, ByVal value As System.Drawing.Color)
    ''' <summary>
    ''' These must return the same markers as the reader's properties, or absent values will not
    ''' round-trip.
    ''' </summary>
    ReadOnly Property NothingString As String
    ReadOnly Property NothingObject As String
    ReadOnly Property ItemText As String
    ReadOnly Property NothingInt As Integer

End Interface
