' Builds a lookup of display-unit entries and holds a set of display switches carried by a model
' object. InitializeUnitSet fills a sorted dictionary supplied by the caller with one cDisplayUnit
' per eType key. Each entry is built from its own key and a Boolean. The Boolean is True for the
' first block of types and False for all later blocks. cUnitDisplaySettings is a cModelBase
' holding five Boolean switches and one Double. Its copy constructor and Clone both go through
' InitializeMeFrom, which copies those six fields from another instance or resets them to
' defaults.
Option Strict On
Option Explicit On

''' <summary>
''' Holds only a shared method, so callers use it without creating an instance.
''' </summary>
Public Class cDisplayUnitSetInitialization

    ''' <summary>
    ''' Adds entries to the dictionary it is given rather than creating a new one, so the caller
    ''' owns the collection and any entries already in it. SortedDictionary.Add throws
    ''' ArgumentException on a key that is already present. Calling this twice on the same
    ''' dictionary, or on one that already holds any of these types, therefore stops at the first
    ''' duplicate and leaves the entries added before it in place. Passing Nothing fails on the
    ''' first Add.
    ''' </summary>
    Public Shared Function InitializeUnitSet(ByRef DisplayUnits As SortedDictionary(Of cDisplayUnit.eType, cDisplayUnit)) As Boolean

        ' Each cDisplayUnit receives the same eType as its key, so a lookup by type returns the
        ' entry built for that type. SortedDictionary enumerates by key value, not by the order of
        ' these calls. For example, Length5 is added after RotInert, yet it appears wherever its
        ' enum value places it among the keys.
        DisplayUnits.Add(cDisplayUnit.eType.Coordinates, New cDisplayUnit(cDisplayUnit.eType.Coordinates, True))
        DisplayUnits.Add(cDisplayUnit.eType.AbsDist, New cDisplayUnit(cDisplayUnit.eType.AbsDist, True))
        DisplayUnits.Add(cDisplayUnit.eType.RelDist, New cDisplayUnit(cDisplayUnit.eType.RelDist, True))
        DisplayUnits.Add(cDisplayUnit.eType.Angles, New cDisplayUnit(cDisplayUnit.eType.Angles, True))
        DisplayUnits.Add(cDisplayUnit.eType.Length, New cDisplayUnit(cDisplayUnit.eType.Length, True))
        DisplayUnits.Add(cDisplayUnit.eType.Length2, New cDisplayUnit(cDisplayUnit.eType.Length2, True))
        DisplayUnits.Add(cDisplayUnit.eType.Length3, New cDisplayUnit(cDisplayUnit.eType.Length3, True))
        DisplayUnits.Add(cDisplayUnit.eType.Length4, New cDisplayUnit(cDisplayUnit.eType.Length4, True))
        DisplayUnits.Add(cDisplayUnit.eType.Length6, New cDisplayUnit(cDisplayUnit.eType.Length6, True))
        DisplayUnits.Add(cDisplayUnit.eType.RebarAreas, New cDisplayUnit(cDisplayUnit.eType.RebarAreas, True))
        DisplayUnits.Add(cDisplayUnit.eType.RebarAreasOverL, New cDisplayUnit(cDisplayUnit.eType.RebarAreasOverL, True))
        DisplayUnits.Add(cDisplayUnit.eType.DisplTrans, New cDisplayUnit(cDisplayUnit.eType.DisplTrans, True))
        DisplayUnits.Add(cDisplayUnit.eType.DisplRot, New cDisplayUnit(cDisplayUnit.eType.DisplRot, True))
        DisplayUnits.Add(cDisplayUnit.eType.Drift, New cDisplayUnit(cDisplayUnit.eType.Drift, True))
        DisplayUnits.Add(cDisplayUnit.eType.LengthOverRad, New cDisplayUnit(cDisplayUnit.eType.LengthOverRad, True))
        DisplayUnits.Add(cDisplayUnit.eType.RadOverLength, New cDisplayUnit(cDisplayUnit.eType.RadOverLength, True))
        DisplayUnits.Add(cDisplayUnit.eType.Force, New cDisplayUnit(cDisplayUnit.eType.Force, True))
        DisplayUnits.Add(cDisplayUnit.eType.FOverL, New cDisplayUnit(cDisplayUnit.eType.FOverL, True))
        DisplayUnits.Add(cDisplayUnit.eType.FOverL2, New cDisplayUnit(cDisplayUnit.eType.FOverL2, True))
        DisplayUnits.Add(cDisplayUnit.eType.Moment, New cDisplayUnit(cDisplayUnit.eType.Moment, True))
        DisplayUnits.Add(cDisplayUnit.eType.MomentOverL, New cDisplayUnit(cDisplayUnit.eType.MomentOverL, True))
        DisplayUnits.Add(cDisplayUnit.eType.TempAbsolute, New cDisplayUnit(cDisplayUnit.eType.TempAbsolute, True))
        DisplayUnits.Add(cDisplayUnit.eType.TempChange, New cDisplayUnit(cDisplayUnit.eType.TempChange, True))
        DisplayUnits.Add(cDisplayUnit.eType.TempOverL, New cDisplayUnit(cDisplayUnit.eType.TempOverL, True))
        DisplayUnits.Add(cDisplayUnit.eType.StressInput, New cDisplayUnit(cDisplayUnit.eType.StressInput, True))
        DisplayUnits.Add(cDisplayUnit.eType.StressOutput, New cDisplayUnit(cDisplayUnit.eType.StressOutput, True))
        DisplayUnits.Add(cDisplayUnit.eType.StiffnessTrans, New cDisplayUnit(cDisplayUnit.eType.StiffnessTrans, True))
        DisplayUnits.Add(cDisplayUnit.eType.StiffnessRot, New cDisplayUnit(cDisplayUnit.eType.StiffnessRot, True))
        DisplayUnits.Add(cDisplayUnit.eType.StiffnessTransRot, New cDisplayUnit(cDisplayUnit.eType.StiffnessTransRot, True))
        DisplayUnits.Add(cDisplayUnit.eType.StiffnessTransOverL, New cDisplayUnit(cDisplayUnit.eType.StiffnessTransOverL, True))
        DisplayUnits.Add(cDisplayUnit.eType.StiffnessRotOverL, New cDisplayUnit(cDisplayUnit.eType.StiffnessRotOverL, True))
        DisplayUnits.Add(cDisplayUnit.eType.StiffnessTransOverL2, New cDisplayUnit(cDisplayUnit.eType.StiffnessTransOverL2, True))
        DisplayUnits.Add(cDisplayUnit.eType.Period, New cDisplayUnit(cDisplayUnit.eType.Period, True))
        DisplayUnits.Add(cDisplayUnit.eType.Frequency, New cDisplayUnit(cDisplayUnit.eType.Frequency, True))
        DisplayUnits.Add(cDisplayUnit.eType.AccelTrans, New cDisplayUnit(cDisplayUnit.eType.AccelTrans, True))
        DisplayUnits.Add(cDisplayUnit.eType.AccelRot, New cDisplayUnit(cDisplayUnit.eType.AccelRot, True))
        DisplayUnits.Add(cDisplayUnit.eType.VelocityTrans, New cDisplayUnit(cDisplayUnit.eType.VelocityTrans, True))
        DisplayUnits.Add(cDisplayUnit.eType.VelocityRot, New cDisplayUnit(cDisplayUnit.eType.VelocityRot, True))
        DisplayUnits.Add(cDisplayUnit.eType.OtherTime, New cDisplayUnit(cDisplayUnit.eType.OtherTime, True))
        DisplayUnits.Add(cDisplayUnit.eType.Mass, New cDisplayUnit(cDisplayUnit.eType.Mass, True))
        DisplayUnits.Add(cDisplayUnit.eType.MassOverL, New cDisplayUnit(cDisplayUnit.eType.MassOverL, True))
        DisplayUnits.Add(cDisplayUnit.eType.MassOverL2, New cDisplayUnit(cDisplayUnit.eType.MassOverL2, True))
        DisplayUnits.Add(cDisplayUnit.eType.MassOverL3, New cDisplayUnit(cDisplayUnit.eType.MassOverL3, True))
        DisplayUnits.Add(cDisplayUnit.eType.Weight, New cDisplayUnit(cDisplayUnit.eType.Weight, True))
        DisplayUnits.Add(cDisplayUnit.eType.WeightOverL3, New cDisplayUnit(cDisplayUnit.eType.WeightOverL3, True))
        DisplayUnits.Add(cDisplayUnit.eType.WeightTimesL2, New cDisplayUnit(cDisplayUnit.eType.WeightTimesL2, True))
        DisplayUnits.Add(cDisplayUnit.eType.RotInert, New cDisplayUnit(cDisplayUnit.eType.RotInert, True))
        DisplayUnits.Add(cDisplayUnit.eType.Length5, New cDisplayUnit(cDisplayUnit.eType.Length5, True))
        DisplayUnits.Add(cDisplayUnit.eType.ModParTrans, New cDisplayUnit(cDisplayUnit.eType.ModParTrans, True))
        DisplayUnits.Add(cDisplayUnit.eType.ModParRot, New cDisplayUnit(cDisplayUnit.eType.ModParRot, True))
        DisplayUnits.Add(cDisplayUnit.eType.ModStiff, New cDisplayUnit(cDisplayUnit.eType.ModStiff, True))
        DisplayUnits.Add(cDisplayUnit.eType.ParMassRatio, New cDisplayUnit(cDisplayUnit.eType.ParMassRatio, True))
        DisplayUnits.Add(cDisplayUnit.eType.ModMass, New cDisplayUnit(cDisplayUnit.eType.ModMass, True))
        DisplayUnits.Add(cDisplayUnit.eType.DampEffTrans, New cDisplayUnit(cDisplayUnit.eType.DampEffTrans, True))
        DisplayUnits.Add(cDisplayUnit.eType.DampEffRot, New cDisplayUnit(cDisplayUnit.eType.DampEffRot, True))
        DisplayUnits.Add(cDisplayUnit.eType.DampTransRot, New cDisplayUnit(cDisplayUnit.eType.DampTransRot, True))
        DisplayUnits.Add(cDisplayUnit.eType.DampNLTrans, New cDisplayUnit(cDisplayUnit.eType.DampNLTrans, True))
        DisplayUnits.Add(cDisplayUnit.eType.DampNLRot, New cDisplayUnit(cDisplayUnit.eType.DampNLRot, True))
        DisplayUnits.Add(cDisplayUnit.eType.DampEffTransOverL, New cDisplayUnit(cDisplayUnit.eType.DampEffTransOverL, True))
        DisplayUnits.Add(cDisplayUnit.eType.DampEffTransOverL2, New cDisplayUnit(cDisplayUnit.eType.DampEffTransOverL2, True))
        DisplayUnits.Add(cDisplayUnit.eType.DampRatio, New cDisplayUnit(cDisplayUnit.eType.DampRatio, True))
        DisplayUnits.Add(cDisplayUnit.eType.OneOverLength, New cDisplayUnit(cDisplayUnit.eType.OneOverLength, True))
        DisplayUnits.Add(cDisplayUnit.eType.Energy, New cDisplayUnit(cDisplayUnit.eType.Energy, True))
        DisplayUnits.Add(cDisplayUnit.eType.ThermCoeff, New cDisplayUnit(cDisplayUnit.eType.ThermCoeff, True))
        DisplayUnits.Add(cDisplayUnit.eType.SliderRate, New cDisplayUnit(cDisplayUnit.eType.SliderRate, True))

        ' From here on every entry is built with False as the second argument, unlike the True
        ' used for all entries above. Moving a type between blocks changes only that argument.
        DisplayUnits.Add(cDisplayUnit.eType.Power, New cDisplayUnit(cDisplayUnit.eType.Power, False))
        DisplayUnits.Add(cDisplayUnit.eType.PowerOverTemp, New cDisplayUnit(cDisplayUnit.eType.PowerOverTemp, False))
        DisplayUnits.Add(cDisplayUnit.eType.PowerOverTemp4, New cDisplayUnit(cDisplayUnit.eType.PowerOverTemp4, False))
        DisplayUnits.Add(cDisplayUnit.eType.PowerOverL, New cDisplayUnit(cDisplayUnit.eType.PowerOverL, False))
        DisplayUnits.Add(cDisplayUnit.eType.PowerOverL2, New cDisplayUnit(cDisplayUnit.eType.PowerOverL2, False))
        DisplayUnits.Add(cDisplayUnit.eType.PowerOverL3, New cDisplayUnit(cDisplayUnit.eType.PowerOverL3, False))
        DisplayUnits.Add(cDisplayUnit.eType.PowerOverTempL, New cDisplayUnit(cDisplayUnit.eType.PowerOverTempL, False))
        DisplayUnits.Add(cDisplayUnit.eType.PowerOverTemp4L, New cDisplayUnit(cDisplayUnit.eType.PowerOverTemp4L, False))
        DisplayUnits.Add(cDisplayUnit.eType.PowerOverTempL2, New cDisplayUnit(cDisplayUnit.eType.PowerOverTempL2, False))
        DisplayUnits.Add(cDisplayUnit.eType.PowerOverTemp4L2, New cDisplayUnit(cDisplayUnit.eType.PowerOverTemp4L2, False))
        DisplayUnits.Add(cDisplayUnit.eType.EnergyOverTemp, New cDisplayUnit(cDisplayUnit.eType.EnergyOverTemp, False))
        DisplayUnits.Add(cDisplayUnit.eType.EnergyOverTempL3, New cDisplayUnit(cDisplayUnit.eType.EnergyOverTempL3, False))
        DisplayUnits.Add(cDisplayUnit.eType.TempOverTime, New cDisplayUnit(cDisplayUnit.eType.TempOverTime, False))
        DisplayUnits.Add(cDisplayUnit.eType.FrequencyRadPerSec, New cDisplayUnit(cDisplayUnit.eType.FrequencyRadPerSec, False))
        DisplayUnits.Add(cDisplayUnit.eType.EigenValue, New cDisplayUnit(cDisplayUnit.eType.EigenValue, False))
        DisplayUnits.Add(cDisplayUnit.eType.kM, New cDisplayUnit(cDisplayUnit.eType.kM, False))
        DisplayUnits.Add(cDisplayUnit.eType.mph, New cDisplayUnit(cDisplayUnit.eType.mph, False))
        DisplayUnits.Add(cDisplayUnit.eType.kpa, New cDisplayUnit(cDisplayUnit.eType.kpa, False))
        DisplayUnits.Add(cDisplayUnit.eType.mps, New cDisplayUnit(cDisplayUnit.eType.mps, False))

        ' The text entries are keyed and built the same way as the numeric ones. They also take
        ' False.
        DisplayUnits.Add(cDisplayUnit.eType.TextShort, New cDisplayUnit(cDisplayUnit.eType.TextShort, False))
        DisplayUnits.Add(cDisplayUnit.eType.TextRegular, New cDisplayUnit(cDisplayUnit.eType.TextRegular, False))
        DisplayUnits.Add(cDisplayUnit.eType.TextLong, New cDisplayUnit(cDisplayUnit.eType.TextLong, False))
        DisplayUnits.Add(cDisplayUnit.eType.TextVeryLong, New cDisplayUnit(cDisplayUnit.eType.TextVeryLong, False))
        DisplayUnits.Add(cDisplayUnit.eType.TextVeryVeryLong, New cDisplayUnit(cDisplayUnit.eType.TextVeryVeryLong, False))
        DisplayUnits.Add(cDisplayUnit.eType.TextLongest, New cDisplayUnit(cDisplayUnit.eType.TextLongest, False))
        DisplayUnits.Add(cDisplayUnit.eType.TextYesNo, New cDisplayUnit(cDisplayUnit.eType.TextYesNo, False))

        ' The unitless entries close the table. They also take False, so the True group ends at
        ' SliderRate.
        DisplayUnits.Add(cDisplayUnit.eType.UnitlessLong, New cDisplayUnit(cDisplayUnit.eType.UnitlessLong, False))
        DisplayUnits.Add(cDisplayUnit.eType.UnitlessSingle, New cDisplayUnit(cDisplayUnit.eType.UnitlessSingle, False))
        DisplayUnits.Add(cDisplayUnit.eType.UnitlessDouble, New cDisplayUnit(cDisplayUnit.eType.UnitlessDouble, False))
        DisplayUnits.Add(cDisplayUnit.eType.UnitlessEFormat, New cDisplayUnit(cDisplayUnit.eType.UnitlessEFormat, False))
        DisplayUnits.Add(cDisplayUnit.eType.UnitlessPercent, New cDisplayUnit(cDisplayUnit.eType.UnitlessPercent, False))
        DisplayUnits.Add(cDisplayUnit.eType.UnitlessOneOverSec, New cDisplayUnit(cDisplayUnit.eType.UnitlessOneOverSec, False))
        DisplayUnits.Add(cDisplayUnit.eType.UnitlessOneOverSec2, New cDisplayUnit(cDisplayUnit.eType.UnitlessOneOverSec2, False))
    End Function

End Class


Partial Public Class cUnitDisplaySettings

    Inherits cModelBase

#Region " Shared Constants and Read-only Variables "

    Private Const s_ClassVersion As Integer = 1
    ''' <summary>
    ''' The five Boolean switches and NLDampCExp are the only state this class adds to cModelBase.
    ''' InitializeMeFrom copies or resets all six together, so a new field must be added to both
    ''' branches there.
    ''' </summary>
    Private m_DoNotConvertUnits As Boolean
    Private m_ShowUnformatted As Boolean

    Private m_DBInteractive As Boolean
    Private m_CreatingTablesForDBInteractive As Boolean

    Private m_IgnoreCurrentTableControl As Boolean

    ''' <summary>
    ''' InitializeMeFrom resets this to 1.0, while the Boolean switches reset to False. An instance
    ''' built with New(False) never runs InitializeMeFrom, so it keeps the Double default of 0.0
    ''' here.
    ''' </summary>
    Private m_NLDampCExp As Double

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Chains to New(True), so a parameterless instance always runs Initialize.
    ''' </summary>
    Public Sub New()

        Me.New(True)
        Return

    End Sub

    ''' <summary>
    ''' MyBase.New(False) runs before any field work here, so the base object exists before
    ''' Initialize is called. With DoInitialize False, none of the fields are set beyond language
    ''' defaults: every switch is False and NLDampCExp is 0.0.
    ''' </summary>
    Public Sub New(ByVal DoInitialize As Boolean)

        MyBase.New(False)

        If DoInitialize Then

            Me.Initialize()

        End If

        Return

    End Sub

    ''' <summary>
    ''' Builds the copy through the same InitializeMeFrom path that Clone relies on. Passing Nothing
    ''' therefore yields the reset defaults instead of an exception.
    ''' </summary>
    Public Sub New(ByVal value As cUnitDisplaySettings)

        MyBase.New(False)

        Me.InitializeMeFrom(value)

        Return

    End Sub

#End Region

#Region " Base Class Property and Method Overrides "

    ''' <summary>
    ''' Returns a separate instance. Every field copied is a Boolean or a Double, so later changes
    ''' to either object do not show in the other.
    ''' </summary>
    Public Overrides Function Clone() As cModelBase

        Dim new_value As New cUnitDisplaySettings(Me)

        Return new_value

    End Function

    ''' <summary>
    ''' Runs the base copy first, then handles this class's fields. A value that is Nothing, or a
    ''' cModelBase of some other type, falls through to the reset block. For example, cloning an
    ''' instance with NLDampCExp 2.5 gives 2.5 in the copy. Passing Nothing gives 1.0 and all
    ''' switches False.
    ''' </summary>
    Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)

        MyBase.InitializeMeFrom(value)

        If Not (value Is Nothing) Then

            ' TryCast returns Nothing instead of throwing when value is another cModelBase type.
            ' That case is why the reset block below runs.
            Dim right_value As cUnitDisplaySettings = TryCast(value, cUnitDisplaySettings)
            If Not right_value Is Nothing Then
                Me.m_DoNotConvertUnits = right_value.m_DoNotConvertUnits
                Me.m_ShowUnformatted = right_value.m_ShowUnformatted
                Me.m_DBInteractive = right_value.m_DBInteractive
                Me.m_CreatingTablesForDBInteractive = right_value.m_CreatingTablesForDBInteractive
                Me.m_IgnoreCurrentTableControl = right_value.m_IgnoreCurrentTableControl
                Me.m_NLDampCExp = right_value.m_NLDampCExp
                ' The early Return keeps the reset block below from overwriting the values just
                ' copied.
                Return
            End If
        End If

        ' Reached only when there is nothing of this type to copy from. All switches are cleared,
        ' so the result does not depend on what the fields held before.
        Me.m_DoNotConvertUnits = False
        Me.m_ShowUnformatted = False
        Me.m_DBInteractive = False
        Me.m_CreatingTablesForDBInteractive = False
        Me.m_IgnoreCurrentTableControl = False
        Me.m_NLDampCExp = 1.0#

    End Sub

#End Region

#Region " Read/Write Methods "

    Public Overrides Sub Read(ByVal stream As Common.IStreamRead)

        Throw New cException(cException.eType.NotImplemented)

    End Sub

    Public Overrides Sub Write(ByVal stream As Common.IStreamWrite)

        Throw New cException(cException.eType.NotImplemented)

    End Sub

#End Region

    ''' <summary>
    ''' Each property below reads and writes its field directly, with no checks and no side effects.
    ''' Nothing in this class links one switch to another.
    ''' </summary>
    Public Property DoNotConvertUnits() As Boolean
        Get
            Return m_DoNotConvertUnits
        End Get
        Set(ByVal Value As Boolean)
            m_DoNotConvertUnits = Value
        End Set
    End Property

    Public Property ShowUnformatted() As Boolean
        Get
            Return m_ShowUnformatted
        End Get
        Set(ByVal Value As Boolean)
            m_ShowUnformatted = Value
        End Set
    End Property

    Public Property DBInteractive() As Boolean
        Get
            Return Me.m_DBInteractive
        End Get
        Set(ByVal Value As Boolean)
            Me.m_DBInteractive = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored apart from DBInteractive. Setting one does not change the other, so callers must keep
    ''' the pair consistent themselves.
    ''' </summary>
    Public Property CreatingTablesForDBInteractive() As Boolean
        Get
            Return Me.m_CreatingTablesForDBInteractive
        End Get
        Set(ByVal Value As Boolean)
            Me.m_CreatingTablesForDBInteractive = Value
        End Set
    End Property

    Public Property IgnoreCurrentTableControl() As Boolean
        Get
            Return Me.m_IgnoreCurrentTableControl
        End Get
        Set(ByVal Value As Boolean)
            Me.m_IgnoreCurrentTableControl = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores any Double as given, including zero, negative values or NaN. No range is
    ''' enforced here.
    ''' </summary>
    Public Property NLDampCExp() As Double
        Get
            Return Me.m_NLDampCExp
        End Get
        Set(ByVal Value As Double)
            Me.m_NLDampCExp = Value
        End Set
    End Property

End Class
