' Models optimisation constraints and a growable array-backed collection of them. The abstract
' base stores each constraint's identity (name, component, location), its sense, target, stage,
' benefit and tolerance. Subclasses supply the type text, the validity check and the way a value
' is read through the plugin. The collection splits constraints into goals (sense "=") and limits
' (any other sense). It exposes per-field arrays whose index i always matches the constraint at
' position i. It also selects one load case for output before reading every value, turns those
' values into target-minus-value errors, and writes all constraints as text lines.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.IO

<Serializable(), Global.System.Runtime.InteropServices.ComVisible(False)> _
Public MustInherit Class ConstraintDefinitionBase

#Region "Variable declarations"

    Private _Name As String
    Private _Component As String
    Private _Location As String
    Private _Sense As String
    Private _TargetValue As Double
    Private _Stage As Integer
    Private _Benefit As Double
    Private _AbsoluteTolerance As Double

#End Region

#Region "Public interface"

    ''' <summary>
    ''' This text is the first field written by Write and the first word of each label built by the
    ''' collection.
    ''' </summary>
    Public MustOverride ReadOnly Property Type() As String

    Public MustOverride Function CheckValidity(ByRef plugin As cPlugin) As Boolean

    ''' <summary>
    ''' The collection calls this once per constraint, only after it has chosen the load case whose
    ''' results are to be read.
    ''' </summary>
    Public MustOverride Function RetrieveConstraintValue(ByRef plugin As cPlugin) As Double

#End Region

#Region "Properties"

    Public Property Name() As String
        Get
            Name = _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property Component() As String
        Get
            Component = _Component
        End Get
        Set(ByVal value As String)
            _Component = value
        End Set
    End Property

    Public Property Location() As String
        Get
            Location = _Location
        End Get
        Set(ByVal value As String)
            _Location = value
        End Set
    End Property

    ''' <summary>
    ''' The collection treats the exact string "=" as a goal. Every other value, including Nothing,
    ''' makes the constraint a limit.
    ''' </summary>
    Public Property Sense() As String
        Get
            Sense = _Sense
        End Get
        Set(ByVal value As String)
            _Sense = value
        End Set
    End Property

    Public Property TargetValue() As Double
        Get
            TargetValue = _TargetValue
        End Get
        Set(ByVal value As Double)
            _TargetValue = value
        End Set
    End Property

    Public Property Stage() As Integer
        Get
            Stage = _Stage
        End Get
        Set(ByVal value As Integer)
            _Stage = value
        End Set
    End Property

    Public Property Benefit() As Double
        Get
            Benefit = _Benefit
        End Get
        Set(ByVal value As Double)
            _Benefit = value
        End Set
    End Property

    Public Property AbsoluteTolerance() As Double
        Get
            AbsoluteTolerance = _AbsoluteTolerance
        End Get
        Set(ByVal value As Double)
            _AbsoluteTolerance = value
        End Set
    End Property

#End Region

#Region "File IO"

    ''' <summary>
    ''' Emits one line with fields separated by " , ", except that sense and target are joined by a
    ''' single space. For example, sense "&lt;=" and target 12.5 give "... , &lt;= 12.5 , ...".
    ''' Location is written before component.
    ''' </summary>
    Public Sub Write(ByVal writer As StreamWriter)
        writer.Write(Me.Type)
        writer.Write(" , ")
        writer.Write(_Name)
        writer.Write(" , ")
        writer.Write(_Location)
        writer.Write(" , ")
        writer.Write(_Component)
        writer.Write(" , ")
        writer.Write(_Sense)
        writer.Write(" ")
        writer.Write(_TargetValue)
        writer.Write(" , ")
        writer.Write(_Stage)
        writer.Write(" , ")
        writer.Write(_Benefit)
        writer.Write(" , ")
        writer.Write(_AbsoluteTolerance)
        writer.WriteLine()
    End Sub

#End Region

End Class

<Serializable(), Global.System.Runtime.InteropServices.ComVisible(False)> _
Public Class ConstraintDefinitionCollection

#Region "Properties"

    ''' <summary>
    ''' The getter returns the internal array itself, so changing its elements changes the
    ''' collection. The setter replaces the array outright.
    ''' </summary>
    Public Overloads Property Data() As ConstraintDefinitionBase()
        Get
            Data = _Data
        End Get
        Set(ByVal value As ConstraintDefinitionBase())
            _Data = value
        End Set
    End Property

    Public Overloads Property Data(ByVal index As Integer) As ConstraintDefinitionBase
        Get
            Data = _Data(index)
        End Get
        Set(ByVal value As ConstraintDefinitionBase)
            _Data(index) = value
        End Set
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As ConstraintDefinitionBase
        Get
            Return _Data(index)
        End Get
    End Property

#End Region

#Region "Variable declarations"

    Private _Data() As ConstraintDefinitionBase

#End Region

#Region "Public interface"

    Public Sub New()
        ' A bound of -1 gives a zero-length array rather than Nothing. Every loop and Length call
        ' therefore works on an empty collection.
        ReDim _Data(-1)
    End Sub

    Public Sub Clear()
        ReDim _Data(-1)
    End Sub

    Public Sub Add(ByVal constraintDef As ConstraintDefinitionBase)
        ' Grows the array by exactly one slot on each call. For example, length 3 becomes upper
        ' bound 3 (length 4), and the new item goes into index 3. Each Add copies the whole array.
        ReDim Preserve _Data(_Data.Length)
        _Data(_Data.Length - 1) = constraintDef
    End Sub

    ''' <summary>
    ''' Returns a new collection that shares the same constraint objects, not copies of them. If
    ''' nothing matches, ToArray yields an empty array, so the result is still usable.
    ''' </summary>
    Public Function GetGoals() As ConstraintDefinitionCollection
        Dim list As New ArrayList

        For i = 0 To _Data.Length - 1
            If _Data(i).Sense = "=" Then
                list.Add(_Data(i))
            End If
        Next

        Dim collection As New ConstraintDefinitionCollection
        collection.Data = list.ToArray(GetType(ConstraintDefinitionBase))
        Return collection
    End Function

    Public Function GetLimits() As ConstraintDefinitionCollection
        Dim list As New ArrayList
        For i = 0 To _Data.Length - 1
            ' This uses the exact complement of the goal test. Between them, GetGoals and
            ' GetLimits place each constraint in exactly one of the two results.
            If _Data(i).Sense <> "=" Then
                list.Add(_Data(i))
            End If
        Next

        Dim collection As New ConstraintDefinitionCollection
        collection.Data = list.ToArray(GetType(ConstraintDefinitionBase))
        Return collection
    End Function

    Public Function GetTargetValues() As Double()
        ' An empty collection gives Dim data(-1), which is a zero-length result.
        Dim data(_Data.Length - 1) As Double
        For i = 0 To _Data.Length - 1
            data(i) = _Data(i).TargetValue
        Next
        Return data
    End Function

    Public Function GetSenses() As String()
        Dim data(_Data.Length - 1) As String
        For i = 0 To _Data.Length - 1
            data(i) = _Data(i).Sense
        Next
        Return data
    End Function

    Public Function GetBenefits() As Double()
        Dim data(_Data.Length - 1) As Double
        For i = 0 To _Data.Length - 1
            data(i) = _Data(i).Benefit
        Next
        Return data
    End Function

    Public Function GetAbsoluteTolerances() As Double()
        Dim data(_Data.Length - 1) As Double
        For i = 0 To _Data.Length - 1
            data(i) = _Data(i).AbsoluteTolerance
        Next
        Return data
    End Function

    Public Function GetLabels(Optional ByVal width As Integer = 16) As String()
        Dim data(_Data.Length - 1) As String
        For i = 0 To _Data.Length - 1
            ' Joins type, name, location and component with single spaces. A Nothing part becomes
            ' an empty string and leaves a double space in the label.
            data(i) = _Data(i).Type & " " & _
            _Data(i).Name & " " & _
            _Data(i).Location & " " & _
            _Data(i).Component
        Next
        Return data
    End Function

    Public Function RetrieveConstraintValues( _
        ByRef plugin As cPlugin, _
        ByVal loadCaseName As String) _
        As Double()
        Dim ret As Integer
        ' Clears all output selections before selecting only the named case. The values read in
        ' the loop below then come from that case alone. The status codes returned by these calls
        ' are stored but never examined.
        ret = plugin.sapModel.Results.Setup.DeselectAllCasesAndCombosForOutput
        ret = plugin.sapModel.Results.Setup.SetOptionNLStatic(3)
        ret = plugin.sapModel.Results.Setup.SetCaseSelectedForOutput(loadCaseName, True)

        Dim values(_Data.Length - 1) As Double
        For i = 0 To _Data.Length - 1
            values(i) = _Data(i).RetrieveConstraintValue(plugin)
        Next

        Return values
    End Function

    Public Function CalculateConstraintErrors(ByVal constraintValues() As Double) _
        As Double()
        Dim errors(_Data.Length - 1) As Double
        For i = 0 To _Data.Length - 1
            ' Error is target minus measured value. For example, target 10 and value 7.5 give
            ' +2.5, so a positive error means the value is below target. constraintValues must
            ' follow this collection's order and be at least as long, as the array from
            ' RetrieveConstraintValues is.
            errors(i) = _Data(i).TargetValue - constraintValues(i)
        Next
        Return errors
    End Function

    ''' <summary>
    ''' Writes all constraints to disk
    ''' </summary>
    ''' <param name="writer">The StreamWriter to write to</param>
    Public Sub Write( _
        ByVal writer As StreamWriter, _
        Optional ByVal name As String = "Goals and Limits")
        ' Writes a blank line, then a heading line such as "Goals and Limits:", then one line per
        ' constraint in array order.
        writer.WriteLine()
        writer.WriteLine(name & ":")
        For Each constraintDef As ConstraintDefinitionBase In _Data
            constraintDef.Write(writer)
        Next
    End Sub

#End Region

End Class
