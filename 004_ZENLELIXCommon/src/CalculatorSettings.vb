' Holds a calculator's working state as plain get/set properties over private fields: its unit
' sets and unit type, the current input and result text, two memory slots, display format and
' decimals, angle mode and the flags for which panels are shown. The copy constructor and Clone
' both go through InitializeMeFrom. That method either copies every field from another
' CalculatorSettings, giving each non-Nothing unit set its own new cUnits built from the source's,
' or sets a fixed list of defaults when no source of this type is given. After either path, each
' unit set that already has a Container is pointed at this object. Read and Write both throw, so
' instances cannot be saved or loaded through the stream interfaces.
Option Strict On
Option Explicit On
Partial Public Class CalculatorSettings
    Inherits cModelBase
#Region " Construction "
    ''' <summary>
    ''' Chains to the Boolean overload with True, so a default-constructed instance always runs
    ''' Initialize.
    ''' </summary>
    Public Sub New()
        Me.New(True)
    End Sub
    ''' <summary>
    ''' The base is built with False, and this constructor then decides on its own whether to
    ''' initialize. With DoInitialize False, the fields keep their language defaults until the
    ''' caller sets them: Nothing for strings and unit sets, zero for numbers and enums, and False
    ''' for flags.
    ''' </summary>
    Public Sub New(ByVal DoInitialize As Boolean)
        MyBase.New(False)
        If (DoInitialize) Then Initialize()
    End Sub
    ''' <summary>
    ''' Fills this instance from value through InitializeMeFrom instead of Initialize. A Nothing
    ''' value falls through to the defaults path rather than throwing.
    ''' </summary>
    Public Sub New(ByVal value As CalculatorSettings)
        MyBase.New(False)
        InitializeMeFrom(value)
    End Sub
    ''' <summary>
    ''' Builds the clone with the copy constructor, so each unit set in the clone is a new cUnits
    ''' object. The result is typed as cModelBase, so callers must cast it back to
    ''' CalculatorSettings.
    ''' </summary>
    Public Overrides Function Clone() As cModelBase
        Return New CalculatorSettings(Me)
    End Function
    Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)
        ' MyInit starts True, so the defaults are applied unless a CalculatorSettings source is
        ' found. Both a Nothing value and a value of some other cModelBase subclass take the
        ' defaults path.
        Dim MyInit As Boolean = True
        ' The base class handles its own part with the same value before any field of this class
        ' is touched.
        MyBase.InitializeMeFrom(value)
        If (value IsNot Nothing) Then
            ' TryCast returns Nothing instead of throwing when value is a different cModelBase
            ' subclass, which sends that case to the defaults.
            Dim A As CalculatorSettings = TryCast(value, CalculatorSettings)
            If (A IsNot Nothing) Then
                MyInit = False
                Me.m_DBInteractiveColumnUnits = A.m_DBInteractiveColumnUnits
                ' Each unit-set field first takes the source's reference and then, if that
                ' reference is not Nothing, replaces it with a new cUnits built from it. This way
                ' the copy never holds the same cUnits reference as the source. A Nothing field in
                ' the source stays Nothing here, and the guards further down allow for that.
                If (Me.m_DBInteractiveColumnUnits IsNot Nothing) Then Me.m_DBInteractiveColumnUnits = New cUnits(Me.m_DBInteractiveColumnUnits)
                Me.m_DBSpecialUnitsConversionRequired = A.m_DBSpecialUnitsConversionRequired
                Me.m_UnitsBoxWasClicked = A.m_UnitsBoxWasClicked
                Me.m_CalculatorUnits = A.m_CalculatorUnits
                If (Me.m_CalculatorUnits IsNot Nothing) Then Me.m_CalculatorUnits = New cUnits(Me.m_CalculatorUnits)
                Me.m_LengthUnitSpecial = A.m_LengthUnitSpecial
                Me.m_PreviousCalculatorUnits = A.m_PreviousCalculatorUnits
                If (Me.m_PreviousCalculatorUnits IsNot Nothing) Then Me.m_PreviousCalculatorUnits = New cUnits(Me.m_PreviousCalculatorUnits)
                Me.m_SpecialCalculatorUnits = A.m_SpecialCalculatorUnits
                If (Me.m_SpecialCalculatorUnits IsNot Nothing) Then Me.m_SpecialCalculatorUnits = New cUnits(Me.m_SpecialCalculatorUnits)
                Me.m_CalculatorUnitType = A.m_CalculatorUnitType
                Me.m_CalculatorResultToBeInteger = A.m_CalculatorResultToBeInteger
                ' From here on, the fields are Booleans, numbers, enums and strings, so assignment
                ' alone gives the copy its own values.
                Me.m_CalculatorInput = A.m_CalculatorInput
                Me.m_CalculatorResult = A.m_CalculatorResult
                Me.m_IsCalculatedValue = A.m_IsCalculatedValue
                Me.m_CalculatorIsRunning = A.m_CalculatorIsRunning
                Me.m_CalculatorDefaultsSaved = A.m_CalculatorDefaultsSaved
                Me.m_Memory1 = A.m_Memory1
                Me.m_Memory2 = A.m_Memory2
                Me.m_AngleIsInDegrees = A.m_AngleIsInDegrees
                Me.m_CalculatorFormat = A.m_CalculatorFormat
                Me.m_CalculatorDecimals = A.m_CalculatorDecimals
                Me.m_CalculatorThousands = A.m_CalculatorThousands
                Me.m_CalculatorInDegrees = A.m_CalculatorInDegrees
                Me.m_FormatShowing = A.m_FormatShowing
                Me.m_FunctionShowing = A.m_FunctionShowing
                Me.m_MemoryShowing = A.m_MemoryShowing
                Me.m_SkipUnitsMessage = A.m_SkipUnitsMessage
                Me.m_CalculatorCexp = A.m_CalculatorCexp
            End If
        End If
        ' The defaults path creates fresh, empty cUnits objects, so a default-built instance never
        ' has a Nothing unit set.
        If (MyInit) Then
            Me.m_DBInteractiveColumnUnits = New cUnits
            Me.m_DBSpecialUnitsConversionRequired = False
            Me.m_UnitsBoxWasClicked = False
            Me.m_CalculatorUnits = New cUnits
            Me.m_LengthUnitSpecial = cDisplayUnit.eLengthSpecial.NotApplicable
            Me.m_PreviousCalculatorUnits = New cUnits
            Me.m_SpecialCalculatorUnits = New cUnits
            ' The defaults are a unitless double type, General format with 2 decimals, degrees for
            ' both angle flags, an input of 0, a Cexp of 1.0, and empty strings for the result and
            ' both memories.
            Me.m_CalculatorUnitType = cDisplayUnit.eType.UnitlessDouble
            Me.m_CalculatorResultToBeInteger = False
            Me.m_CalculatorInput = 0.0R
            Me.m_CalculatorResult = ""
            Me.m_IsCalculatedValue = False
            Me.m_CalculatorIsRunning = False
            Me.m_CalculatorDefaultsSaved = False
            Me.m_Memory1 = ""
            Me.m_Memory2 = ""
            ' AngleIsInDegrees and CalculatorInDegrees are separate fields that both default to
            ' True. No code in this class keeps them equal, so changing one leaves the other as it
            ' was.
            Me.m_AngleIsInDegrees = True
            Me.m_CalculatorFormat = Calculator.eFormat.General
            Me.m_CalculatorDecimals = 2
            Me.m_CalculatorThousands = False
            Me.m_CalculatorInDegrees = True
            Me.m_FormatShowing = False
            Me.m_FunctionShowing = False
            Me.m_MemoryShowing = False
            Me.m_SkipUnitsMessage = False
            Me.m_CalculatorCexp = 1.0R
        End If
        ' Rebinding happens only for a unit set that already has a Container, so one with none
        ' stays unowned. The copy path leaves a field Nothing when the source's was Nothing, so
        ' these four lines skip any unit set that is Nothing.
        If (Me.m_SpecialCalculatorUnits IsNot Nothing AndAlso Me.m_SpecialCalculatorUnits.Container IsNot Nothing) Then Me.m_SpecialCalculatorUnits.Container = Me
        If (Me.m_PreviousCalculatorUnits IsNot Nothing AndAlso Me.m_PreviousCalculatorUnits.Container IsNot Nothing) Then Me.m_PreviousCalculatorUnits.Container = Me
        If (Me.m_CalculatorUnits IsNot Nothing AndAlso Me.m_CalculatorUnits.Container IsNot Nothing) Then Me.m_CalculatorUnits.Container = Me
        If (Me.m_DBInteractiveColumnUnits IsNot Nothing AndAlso Me.m_DBInteractiveColumnUnits.Container IsNot Nothing) Then Me.m_DBInteractiveColumnUnits.Container = Me
    End Sub
#End Region
#Region " Properties "
    ' DBInteractiveColumnUnits - These were used by an AutoReinforcing routine with which this calculator didn't function 
    Public Property DBInteractiveColumnUnits() As cUnits
        Get
            DBInteractiveColumnUnits = Me.m_DBInteractiveColumnUnits
        End Get
        Set(ByVal value As cUnits)
            Me.m_DBInteractiveColumnUnits = value
        End Set
    End Property
    Private m_DBInteractiveColumnUnits As cUnits
    'DBSpecialUnitsConversionRequired - These were used by an AutoReinforcing routine with which this calculator didn't function 
    Public Property DBSpecialUnitsConversionRequired() As Boolean
        Get
            DBSpecialUnitsConversionRequired = Me.m_DBSpecialUnitsConversionRequired
        End Get
        Set(ByVal value As Boolean)
            Me.m_DBSpecialUnitsConversionRequired = value
        End Set
    End Property
    Private m_DBSpecialUnitsConversionRequired As Boolean
    Public Property UnitsBoxWasClicked() As Boolean
        Get
            UnitsBoxWasClicked = Me.m_UnitsBoxWasClicked
        End Get
        Set(ByVal value As Boolean)
            Me.m_UnitsBoxWasClicked = value
        End Set
    End Property
    Private m_UnitsBoxWasClicked As Boolean
    ''' <summary>
    ''' Unlike the copy path, this setter stores the caller's cUnits reference exactly as given. No
    ''' copy is made and its Container is not changed, so the caller and this object share the same
    ''' unit set.
    ''' </summary>
    Public Property CalculatorUnits() As cUnits
        Get
            CalculatorUnits = Me.m_CalculatorUnits
        End Get
        Set(ByVal value As cUnits)
            Me.m_CalculatorUnits = value
        End Set
    End Property
    Private m_CalculatorUnits As cUnits
    Public Property LengthUnitSpecial() As cDisplayUnit.eLengthSpecial
        Get
            LengthUnitSpecial = Me.m_LengthUnitSpecial
        End Get
        Set(ByVal value As cDisplayUnit.eLengthSpecial)
            Me.m_LengthUnitSpecial = value
        End Set
    End Property
    Private m_LengthUnitSpecial As cDisplayUnit.eLengthSpecial
    Public Property PreviousCalculatorUnits() As cUnits
        Get
            PreviousCalculatorUnits = Me.m_PreviousCalculatorUnits
        End Get
        Set(ByVal value As cUnits)
            Me.m_PreviousCalculatorUnits = value
        End Set
    End Property
    Private m_PreviousCalculatorUnits As cUnits
    Public Property SpecialCalculatorUnits() As cUnits
        Get
            SpecialCalculatorUnits = Me.m_SpecialCalculatorUnits
        End Get
        Set(ByVal value As cUnits)
            Me.m_SpecialCalculatorUnits = value
        End Set
    End Property
    Private m_SpecialCalculatorUnits As cUnits
    ''' <summary>
    ''' The unit type is stored apart from the unit sets, and nothing here checks that the two
    ''' agree.
    ''' </summary>
    Public Property CalculatorUnitType() As cDisplayUnit.eType
        Get
            CalculatorUnitType = Me.m_CalculatorUnitType
        End Get
        Set(ByVal value As cDisplayUnit.eType)
            Me.m_CalculatorUnitType = value
        End Set
    End Property
    Private m_CalculatorUnitType As cDisplayUnit.eType
    Public Property CalculatorResultToBeInteger() As Boolean
        Get
            CalculatorResultToBeInteger = Me.m_CalculatorResultToBeInteger
        End Get
        Set(ByVal value As Boolean)
            Me.m_CalculatorResultToBeInteger = value
        End Set
    End Property
    Private m_CalculatorResultToBeInteger As Boolean
    ''' <summary>
    ''' The input is held as a Double, while the result below is held as text.
    ''' </summary>
    Public Property CalculatorInput() As Double
        Get
            CalculatorInput = Me.m_CalculatorInput
        End Get
        Set(ByVal value As Double)
            Me.m_CalculatorInput = value
        End Set
    End Property
    Private m_CalculatorInput As Double
    ''' <summary>
    ''' The result is kept as a string, empty by default. The setter accepts Nothing without any
    ''' check.
    ''' </summary>
    Public Property CalculatorResult() As String
        Get
            CalculatorResult = Me.m_CalculatorResult
        End Get
        Set(ByVal value As String)
            Me.m_CalculatorResult = value
        End Set
    End Property
    Private m_CalculatorResult As String
    Public Property IsCalculatedValue() As Boolean
        Get
            IsCalculatedValue = Me.m_IsCalculatedValue
        End Get
        Set(ByVal value As Boolean)
            Me.m_IsCalculatedValue = value
        End Set
    End Property
    Private m_IsCalculatedValue As Boolean
    'Execution flags
    Public Property CalculatorIsRunning() As Boolean
        Get
            CalculatorIsRunning = Me.m_CalculatorIsRunning
        End Get
        Set(ByVal value As Boolean)
            Me.m_CalculatorIsRunning = value
        End Set
    End Property
    Private m_CalculatorIsRunning As Boolean
    Public Property CalculatorDefaultsSaved() As Boolean
        Get
            CalculatorDefaultsSaved = Me.m_CalculatorDefaultsSaved
        End Get
        Set(ByVal value As Boolean)
            Me.m_CalculatorDefaultsSaved = value
        End Set
    End Property
    Private m_CalculatorDefaultsSaved As Boolean
    ''' <summary>
    ''' Both memory slots hold text rather than numbers and start as empty strings.
    ''' </summary>
    Public Property Memory1() As String
        Get
            Memory1 = Me.m_Memory1
        End Get
        Set(ByVal value As String)
            Me.m_Memory1 = value
        End Set
    End Property
    Private m_Memory1 As String
    Public Property Memory2() As String
        Get
            Memory2 = Me.m_Memory2
        End Get
        Set(ByVal value As String)
            Me.m_Memory2 = value
        End Set
    End Property
    Private m_Memory2 As String
    Public Property AngleIsInDegrees() As Boolean
        Get
            AngleIsInDegrees = Me.m_AngleIsInDegrees
        End Get
        Set(ByVal value As Boolean)
            Me.m_AngleIsInDegrees = value
        End Set
    End Property
    Private m_AngleIsInDegrees As Boolean
    Public Property CalculatorFormat() As Calculator.eFormat
        Get
            CalculatorFormat = Me.m_CalculatorFormat
        End Get
        Set(ByVal value As Calculator.eFormat)
            Me.m_CalculatorFormat = value
        End Set
    End Property
    Private m_CalculatorFormat As Calculator.eFormat
    ''' <summary>
    ''' The setter accepts any Integer, including negative numbers, with no range check. The default
    ''' is 2.
    ''' </summary>
    Public Property CalculatorDecimals() As Integer
        Get
            CalculatorDecimals = Me.m_CalculatorDecimals
        End Get
        Set(ByVal value As Integer)
            Me.m_CalculatorDecimals = value
        End Set
    End Property
    Private m_CalculatorDecimals As Integer
    Public Property CalculatorThousands() As Boolean
        Get
            CalculatorThousands = Me.m_CalculatorThousands
        End Get
        Set(ByVal value As Boolean)
            Me.m_CalculatorThousands = value
        End Set
    End Property
    Private m_CalculatorThousands As Boolean
    Public Property CalculatorInDegrees() As Boolean
        Get
            CalculatorInDegrees = Me.m_CalculatorInDegrees
        End Get
        Set(ByVal value As Boolean)
            Me.m_CalculatorInDegrees = value
        End Set
    End Property
    Private m_CalculatorInDegrees As Boolean
    'Re-size flags for calling from the menu item and sub-menu check items
    Public Property FormatShowing() As Boolean
        Get
            FormatShowing = Me.m_FormatShowing
        End Get
        Set(ByVal value As Boolean)
            Me.m_FormatShowing = value
        End Set
    End Property
    Private m_FormatShowing As Boolean
    Public Property FunctionShowing() As Boolean
        Get
            FunctionShowing = Me.m_FunctionShowing
        End Get
        Set(ByVal value As Boolean)
            Me.m_FunctionShowing = value
        End Set
    End Property
    Private m_FunctionShowing As Boolean
    Public Property MemoryShowing() As Boolean
        Get
            MemoryShowing = Me.m_MemoryShowing
        End Get
        Set(ByVal value As Boolean)
            Me.m_MemoryShowing = value
        End Set
    End Property
    Private m_MemoryShowing As Boolean
    Public Property SkipUnitsMessage() As Boolean
        Get
            SkipUnitsMessage = Me.m_SkipUnitsMessage
        End Get
        Set(ByVal value As Boolean)
            Me.m_SkipUnitsMessage = value
        End Set
    End Property
    Private m_SkipUnitsMessage As Boolean
    ''' <summary>
    ''' The default is 1.0 rather than 0, set on the defaults path and copied as is on the copy
    ''' path.
    ''' </summary>
    Public Property CalculatorCexp() As Double
        Get
            CalculatorCexp = Me.m_CalculatorCexp
        End Get
        Set(ByVal value As Double)
            Me.m_CalculatorCexp = value
        End Set
    End Property
    Private m_CalculatorCexp As Double
#End Region
#Region " I/O "
    ''' <summary>
    ''' Throws unconditionally. The message is built from GetType at run time, so a subclass reports
    ''' its own type name.
    ''' </summary>
    Public Overrides Sub Read(ByVal stream As IStreamRead)
        Throw New ApplicationException(Me.GetType().ToString + " is not intended to be Read/Written")
    End Sub
    ''' <summary>
    ''' Throws in the same way as Read, so an instance is never written to a stream through this
    ''' override.
    ''' </summary>
    Public Overrides Sub Write(ByVal stream As IStreamWrite)
        Throw New ApplicationException(Me.GetType().ToString + " is not intended to be Read/Written")
    End Sub
#End Region
End Class
