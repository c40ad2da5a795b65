' Holds one load assignment for the optimization: its stage, the object and load it applies to, a
' scale factor, a flag marking it as a variable, a sign, a cost and a perturbation factor.
' LoadAssignmentCollection filters on Variable = "Variable" to pick out the entries that are
' optimized. It also reads Cost, ScaleFactor, LoadType and LoadName from those entries to build
' its parallel arrays. Each assignment can write itself as one delimited text line for the logs.
Imports System.IO

<Serializable(), System.Runtime.InteropServices.ComVisible(False)> _
Public Class LoadAssignment

    ''' <summary>
    ''' The arguments are stored in the fields unchanged, with no checks.
    ''' </summary>
    Public Sub New(ByVal stage As Integer, ByVal operationType As Integer, ByVal objectType As String, _
                   ByVal objectName As String, ByVal loadType As String, ByVal loadName As String, _
                   ByVal scaleFactor As Double, ByVal variable As String, ByVal sign As String, _
                   ByVal cost As Double, ByVal perturbationFactor As Double)

        _Stage = stage
        _OperationType = operationType
        _ObjectType = objectType
        _ObjectName = objectName
        _LoadType = loadType
        _LoadName = loadName
        _ScaleFactor = scaleFactor
        _Variable = variable
        _Sign = sign
        _Cost = cost
        _PerturbationFactor = perturbationFactor
    End Sub

    ''' <summary>
    ''' Leaves every field at its default (0 or Nothing) so that the properties can be set one at a
    ''' time.
    ''' </summary>
    Public Sub New()

    End Sub

    Private _Stage As Integer
    Public Property Stage() As Integer
        Get
            Return _Stage
        End Get
        Set(ByVal value As Integer)
            _Stage = value
        End Set
    End Property

    Private _OperationType As Integer
    Public Property OperationType() As Integer
        Get
            Return _OperationType
        End Get
        Set(ByVal value As Integer)
            _OperationType = value
        End Set
    End Property

    Private _ObjectType As String
    Public Property ObjectType() As String
        Get
            Return _ObjectType
        End Get
        Set(ByVal value As String)
            _ObjectType = value
        End Set
    End Property

    Private _ObjectName As String
    Public Property ObjectName() As String
        Get
            Return _ObjectName
        End Get
        Set(ByVal value As String)
            _ObjectName = value
        End Set
    End Property

    Private _LoadType As String
    Public Property LoadType() As String
        Get
            Return _LoadType
        End Get
        Set(ByVal value As String)
            _LoadType = value
        End Set
    End Property

    Private _LoadName As String
    Public Property LoadName() As String
        Get
            Return _LoadName
        End Get
        Set(ByVal value As String)
            _LoadName = value
        End Set
    End Property

    Private _ScaleFactor As Double
    Public Property ScaleFactor() As Double
        Get
            Return _ScaleFactor
        End Get
        Set(ByVal value As Double)
            _ScaleFactor = value
        End Set
    End Property

    ''' <summary>
    ''' Only the exact, case-sensitive text "Variable" marks an entry as optimized in
    ''' LoadAssignmentCollection.
    ''' </summary>
    Private _Variable As String
    Public Property Variable() As String
        Get
            Return _Variable
        End Get
        Set(ByVal value As String)
            _Variable = value
        End Set
    End Property

    Private _Sign As String
    Public Property Sign() As String
        Get
            Return _Sign
        End Get
        Set(ByVal value As String)
            _Sign = value
        End Set
    End Property

    ''' <summary>
    ''' Copied into the cost array that the collection returns for variable entries.
    ''' </summary>
    Private _Cost As Double
    Public Property Cost() As Double
        Get
            Return _Cost
        End Get
        Set(ByVal value As Double)
            _Cost = value
        End Set
    End Property

    Private _PerturbationFactor As Double
    Public Property PerturbationFactor() As Double
        Get
            Return _PerturbationFactor
        End Get
        Set(ByVal value As Double)
            _PerturbationFactor = value
        End Set
    End Property

    ''' <summary>
    ''' The arguments are ignored and the result is always True, so no assignment is ever rejected
    ''' here.
    ''' </summary>
    Public Function CheckIfStillValid(ByRef plugin As cPlugin, ByVal loadCaseType As String, ByVal loadCaseName As String) As Boolean
        ' skip this check
        Return True
    End Function

    ''' <summary>
    ''' Writes the fields on one line, separated by " , ". OperationType is not written. Numbers are
    ''' formatted by the writer's format provider.
    ''' </summary>
    Public Sub Write(ByVal writer As StreamWriter)
        writer.Write(_Stage)
        writer.Write(" , ")
        writer.Write(_ObjectType)
        writer.Write(" , ")
        writer.Write(_ObjectName)
        writer.Write(" , ")
        writer.Write(_LoadType)
        writer.Write(" , ")
        writer.Write(_LoadName)
        writer.Write(" , ")
        writer.Write(_ScaleFactor)
        writer.Write(" , ")
        writer.Write(_Variable)
        writer.Write(" , ")
        writer.Write(_Sign)
        writer.Write(" , ")
        writer.Write(_Cost)
        writer.Write(" , ")
        writer.Write(_PerturbationFactor)
        writer.WriteLine()
    End Sub

End Class
