' Contract for reading tagged values back from a stream. Each Read overload takes an item tag and
' returns the value through a ByRef parameter, one overload per supported type. ReadStart and
' ReadEnd bracket a read. The Nothing properties supply the markers an implementation uses for
' absent strings, objects and integers.
Option Strict On
Option Explicit On
Public Interface IStreamRead

    Sub ReadStart()
    Sub ReadEnd()

    Sub Read(ByVal itemTag As String, ByRef value As String)
    Sub Read(ByVal itemTag As String, ByRef value As Integer)
    Sub Read(ByVal itemTag As String, ByRef value() As Integer)
    Sub Read(ByVal itemTag As String, ByRef value As Double)
    Sub Read(ByVal itemTag As String, ByRef value(,) As Double)
    Sub Read(ByVal itemTag As String, ByRef value() As Double)
    Sub Read(ByVal itemTag As String, ByRef value As Single)
    Sub Read(ByVal itemTag As String, ByRef value As Boolean)
    Sub Read(ByVal itemTag As String, ByRef value() As Boolean)
    ''' <summary>
    ''' This has its own name rather than being a Read overload, because its generic signature would
    ''' clash with the cModelBase overload below. The ByRef T parameter lets the caller's variable
    ''' of the concrete type receive the result directly.
    ''' </summary>
    Sub ReadUtilityObject(Of T As cUtilityBase)(ByVal itemTag As String, ByRef value As T)
    Sub Read(Of T As cModelBase)(ByVal itemTag As String, ByRef value As T)
    Sub Read(ByVal itemTag As String, ByRef value As System.Drawing.Font)
    Sub Read(ByVal itemTag As String, ByRef value As System.Drawing.Color)

    ''' <summary>
    ''' These properties let readers and writers agree on how missing values appear in the stream.
    ''' </summary>
    ReadOnly Property NothingString As String
    ReadOnly Property NothingObject As String
    ReadOnly Property ItemText As String
    ReadOnly Property NothingInt As Integer

End Interface
