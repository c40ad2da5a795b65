Imports System.IO

''' <summary>
''' The abstract base for a data set. Subclasses supply the load case operations that depend on the
''' host.
''' </summary>
<Serializable(), System.Runtime.InteropServices.ComVisible(False)> _
Public MustInherit Class LoadOptimizationDataBase

    ''' <summary>
    ''' The version starts at "1.00" and has no setter, so only code inside this class can change
    ''' it.
    ''' </summary>
    Private _VersionID As String = "1.00"
    Public ReadOnly Property VersionID() As String
        Get
            Return _VersionID
        End Get
    End Property

    ''' <summary>
    ''' This field is Private, unlike the Protected fields below, so subclasses reach the model name
    ''' only through the property.
    ''' </summary>
    Private _PhysicalModelNameOnly As String
    Public Property PhysicalModelNameOnly() As String
        Get
            Return _PhysicalModelNameOnly
        End Get
        Set(ByVal value As String)
            _PhysicalModelNameOnly = value
        End Set
    End Property

    Protected _Name As String
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Protected _BaseLoadCaseName As String
    Public Property BaseLoadCaseName() As String
        Get
            Return _BaseLoadCaseName
        End Get
        Set(ByVal value As String)
            _BaseLoadCaseName = value
        End Set
    End Property

    ''' <summary>
    ''' Each subclass fixes this value. Write prints it between the data set name and the base load
    ''' case name.
    ''' </summary>
    Public MustOverride ReadOnly Property BaseLoadCaseType() As String

    Protected _ObjectiveFunctionType As String
    Public Property ObjectiveFunctionType() As String
        Get
            Return _ObjectiveFunctionType
        End Get
        Set(ByVal value As String)
            _ObjectiveFunctionType = value
        End Set
    End Property

    ''' <summary>
    ''' The setters for this field, the tolerance and the iteration count do no range or sign
    ''' checks. Write prints whatever is stored, so a count of 0 is written as "Maximum Iterations:
    ''' 0".
    ''' </summary>
    Protected _ACCELERATION_FACTOR As Double
    Public Property ACCELERATION_FACTOR() As Double
        Get
            Return _ACCELERATION_FACTOR
        End Get
        Set(ByVal value As Double)
            _ACCELERATION_FACTOR = value
        End Set
    End Property

    Protected _CONVERGENCE_TOLERANCE As Double
    Public Property CONVERGENCE_TOLERANCE() As Double
        Get
            Return _CONVERGENCE_TOLERANCE
        End Get
        Set(ByVal value As Double)
            _CONVERGENCE_TOLERANCE = value
        End Set
    End Property

    Protected _MAXIMUM_ITERATIONS As Integer
    Public Property MAXIMUM_ITERATIONS() As Integer
        Get
            Return _MAXIMUM_ITERATIONS
        End Get
        Set(ByVal value As Integer)
            _MAXIMUM_ITERATIONS = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor fills this field, but the setter also accepts Nothing. Write and any caller
    ''' that reads the collection's data assume the field is not Nothing.
    ''' </summary>
    Protected _LoadAssignments As LoadAssignmentCollection
    Public Property LoadAssignments() As LoadAssignmentCollection
        Get
            Return _LoadAssignments
        End Get
        Set(ByVal value As LoadAssignmentCollection)
            _LoadAssignments = value
        End Set
    End Property

    ''' <summary>
    ''' CheckConstraintsValidity walks this collection's Data, and Write prints it under "Goals and
    ''' Limits". Replacing it through the setter changes what both methods see.
    ''' </summary>
    Protected _ConstraintDefinitions As ConstraintDefinitionCollection
    Public Property ConstraintDefinitions() As ConstraintDefinitionCollection
        Get
            Return _ConstraintDefinitions
        End Get
        Set(ByVal value As ConstraintDefinitionCollection)
            _ConstraintDefinitions = value
        End Set
    End Property

    ''' <summary>
    ''' An omitted source load case arrives as an empty string. Each subclass decides how it treats
    ''' that case when copying into the destination.
    ''' </summary>
    Public MustOverride Sub CopyLoadCase(ByRef plugin As cPlugin, ByVal destinationLoadCase As String, _
                                         Optional ByVal sourceLoadCase As String = "")

    ''' <summary>
    ''' The path and file name are only stored here. Write takes a writer that is already open and
    ''' does not read either of them.
    ''' </summary>
    Private _OutputPath As String

    Public Property OutputPath() As String
        Get
            Return _OutputPath
        End Get
        Set(ByVal value As String)
            _OutputPath = value
        End Set
    End Property

    Private _OutputFileName As String

    Public Property OutputFileName() As String
        Get
            Return _OutputFileName
        End Get
        Set(ByVal value As String)
            _OutputFileName = value
        End Set
    End Property

    ''' <summary>
    ''' The assignments come in as a parameter rather than from LoadAssignments, so a caller can
    ''' apply a collection that is not the stored one.
    ''' </summary>
    Public MustOverride Sub UpdateScaleFactors(ByRef plugin As cPlugin, ByVal loadCaseName As String, ByVal loadAssigns As LoadAssignmentCollection)

    ''' <summary>
    ''' Stops at the first invalid constraint; an empty collection gives True.
    ''' </summary>
    Public Function CheckConstraintsValidity(ByRef plugin As cPlugin) As Boolean
        ' Each definition runs its own check against the plugin. The loop reads through the
        ' ConstraintDefinitions property, so a collection set through the setter is the one
        ' checked.
        For Each constraintDefinition In ConstraintDefinitions.Data
            If constraintDefinition.CheckValidity(plugin) = False Then
                Return False
            End If
        Next
        Return True
    End Function

    Public MustOverride Function CheckLoadAssignsValidity(ByRef plugin As cPlugin) As Boolean

    Public MustOverride Function RetrieveLoadCases(ByRef plugin As cPlugin) As String()

    ''' <summary>
    ''' This class never stores the returned collection in LoadAssignments. Keeping it is left to
    ''' the caller.
    ''' </summary>
    Public MustOverride Function RetrieveLoadAssignments(ByRef plugin As cPlugin) As LoadAssignmentCollection

    ''' <summary>
    ''' Starts with empty collections, so Write and the validity checks work before any data is
    ''' loaded.
    ''' </summary>
    Public Sub New()
        _LoadAssignments = New LoadAssignmentCollection()
        _ConstraintDefinitions = New ConstraintDefinitionCollection()
    End Sub

    ''' <summary>
    ''' The write order is fixed: basic data, then load assignments, then goals and limits. CStr
    ''' formats numbers by the current culture. A Nothing name is written as an empty value.
    ''' </summary>
    Public Sub Write(ByVal writer As StreamWriter)
        '' write basic data
        writer.WriteLine()
        writer.WriteLine("Data Set Name: " + _Name)
        writer.WriteLine()
        ' This value comes from the subclass override, not from a field, so it cannot be changed
        ' on an instance.
        writer.WriteLine("Base Load Case Type: " + BaseLoadCaseType)
        writer.WriteLine()
        writer.WriteLine("Base Load Case Name: " + _BaseLoadCaseName)
        writer.WriteLine()
        writer.WriteLine("Maximum Iterations: " + CStr(_MAXIMUM_ITERATIONS))
        writer.WriteLine()
        ' CStr uses the current culture, so a factor of 1.5 is written as "1,5" under a culture
        ' that uses a comma as the decimal separator.
        writer.WriteLine("Acceleration Factor: " + CStr(_ACCELERATION_FACTOR))
        writer.WriteLine()
        ' No blank line follows the tolerance. The collection sections come next, and each
        ' collection writes its own heading and layout.
        writer.WriteLine("Relative Convergence Tolerance: " + CStr(_CONVERGENCE_TOLERANCE))

        '' write load assignments
        _LoadAssignments.Write(writer, "Load Assignments")

        '' write constraint definitions
        _ConstraintDefinitions.Write(writer, "Goals and Limits")
    End Sub

End Class
