' Stores LoadAssignment objects in a growable array and gives index access and filtered views.
' GetCostsForVariable, GetLabelsForVariable and GetScaleFactors each keep only the entries whose
' Variable is "Variable", in stored order. Their results are therefore parallel arrays whose
' length is GetNumVariables. The Write methods send all entries, or only the variable ones, to a
' log.
Imports System.IO

<Serializable(), System.Runtime.InteropServices.ComVisible(False)> _
Public Class LoadAssignmentCollection

    Private _Data() As LoadAssignment
    Public Property Data() As LoadAssignment()
        Get
            Return _Data
        End Get
        Set(ByVal value() As LoadAssignment)
            _Data = value
        End Set
    End Property
    Public Property Data(ByVal index As Integer) As LoadAssignment
        Get
            Return _Data(index)
        End Get
        Set(ByVal value As LoadAssignment)
            _Data(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Default indexer, so collection(i) returns the i-th assignment without going through Data.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As LoadAssignment
        Get
            Return _Data(index)
        End Get
    End Property

    Public Sub New()
        ' ReDim with −1 gives an empty array rather than Nothing, so Length and For Each work on a
        ' new collection.
        ReDim _Data(-1)
    End Sub

    Public Sub Clear()
        ReDim _Data(-1)
    End Sub

    Public Sub Add(ByVal loadAssign As LoadAssignment)
        ' Grows the array by one slot, copying the existing entries each time an item is added.
        ReDim Preserve _Data(_Data.Length)

        _Data(_Data.Length - 1) = loadAssign
    End Sub

    Public Function GetCostsForVariable() As Double()
        Dim costArray As New System.Collections.ArrayList()

        For i = 0 To _Data.Length - 1
            If _Data(i).Variable = "Variable" Then
                costArray.Add(_Data(i).Cost)
            End If
        Next
        Return DirectCast(costArray.ToArray(GetType(Double)), Double())
    End Function

    Public Function GetLabelsForVariable() As String()
        Dim nameArray As New System.Collections.ArrayList()

        For i = 0 To _Data.Length - 1
            If _Data(i).Variable = "Variable" Then
                ' Each label is the load type and the load name joined by a space, for example
                ' "Dead D1".
                nameArray.Add(_Data(i).LoadType & " " & _Data(i).LoadName)
            End If
        Next
        Return DirectCast(nameArray.ToArray(GetType(String)), String())
    End Function

    Public Function GetScaleFactors() As Double()
        Dim scaleFactorArray As New System.Collections.ArrayList()

        For i = 0 To _Data.Length - 1
            If _Data(i).Variable = "Variable" Then
                scaleFactorArray.Add(_Data(i).ScaleFactor)
            End If
        Next
        Return DirectCast(scaleFactorArray.ToArray(GetType(Double)), Double())
    End Function

    Public Function GetLastStage() As Integer
        ' Starts at 0, so an empty collection, or one with only zero or negative stages, returns
        ' 0.
        Dim lastStage As Integer = 0
        For Each loadAssign In _Data
            If loadAssign.Stage > lastStage Then
                lastStage = loadAssign.Stage
            End If
        Next

        Return lastStage
    End Function

    Public Function GetNumVariables() As Integer
        Dim numVariables As Integer = 0
        For i = 0 To _Data.Length - 1
            If _Data(i).Variable = "Variable" Then
                numVariables = numVariables + 1
            End If
        Next
        Return numVariables
    End Function

    Public Sub Write(ByVal writer As StreamWriter, Optional name As String = "Load Assignments")
        writer.WriteLine()
        writer.WriteLine(name + ":")

        For Each loadAssign In _Data
            loadAssign.Write(writer)
        Next
    End Sub

    Public Sub WriteVariables(ByVal writer As StreamWriter, Optional name As String = "Variable Load Assignments")
        writer.WriteLine()
        writer.WriteLine(name + ":")

        For Each loadAssign In _Data
            If loadAssign.Variable = "Variable" Then
                loadAssign.Write(writer)
            End If
        Next
    End Sub

End Class
