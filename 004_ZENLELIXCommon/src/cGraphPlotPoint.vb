' Models a single X/Y point of a plotted series, and the collection that holds those points. A
' point carries two doubles that default to 0. They are shown in the property grid, copied by
' InitializeMeFrom, and streamed after the base data under class version 1. ToString renders both
' values through cDisplayUnit. The collection has no fields of its own and adds only its own
' version tag around the base collection's streaming.
Option Strict On
Option Explicit On
''' <summary>
''' Plot point model class for the <see cref="cGraph"></see> object
''' </summary>
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> Partial Public Class cGraphPlotPoint
  Inherits cModelBase
  ''' <summary>
  ''' Version tag that Write stores first. Read throws UnknownVersion for any stored value other
  ''' than 1.
  ''' </summary>
  Private Const s_ClassVersion As Int32 = 1
#Region " Data "
  Private m_X As Double
  Private m_Y As Double
#End Region
#Region " Construction and Destruction "
  Public Sub New()
    MyClass.New(True)
  End Sub
  Public Sub New(ByVal DoInitialize As Boolean)
    MyBase.New(False)
    If DoInitialize = True Then
      Initialize()
    End If
  End Sub
  ''' <summary>
  ''' Copy constructor. A Nothing argument yields a point at (0, 0).
  ''' </summary>
  Public Sub New(ByVal value As cGraphPlotPoint)
    MyBase.New(False)
    InitializeMeFrom(value)
  End Sub
  Public Overrides Function Clone() As cModelBase
    Return New cGraphPlotPoint(Me)
  End Function
  ''' <summary>
  ''' Copies the base part first. It then copies X and Y from another point and exits; for Nothing
  ''' or any other type it falls through and resets both to zero.
  ''' </summary>
  Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)
    MyBase.InitializeMeFrom(value)
    If (value IsNot Nothing) Then
      Dim it As cGraphPlotPoint
      it = TryCast(value, cGraphPlotPoint)
      If (it IsNot Nothing) Then
        m_X = it.m_X
        m_Y = it.m_Y
        Exit Sub
      End If
    End If
    m_X = 0.0#
    m_Y = 0.0#
  End Sub
#End Region
#Region " Properties "
  ''' <summary>
  ''' X and Y share the same grid setup: calculator editor, global converter, unitless double
  ''' display and the General category.
  ''' </summary>
  <cCategory("General")>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.TypeConverter(GetType(cGlobalConverter))>
  <System.ComponentModel.Editor(GetType(cCalculatorEditor), GetType(System.Drawing.Design.UITypeEditor))>
  <cUnit(cDisplayUnit.eType.UnitlessDouble, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0.0#, 0.0#, 0)>
  <cDisplayName("X")>
  <cDescription("Horizontal axis coordinate")>
  Public Property X() As Double
    Get
      Return m_X
    End Get
    Set(ByVal Value As Double)
      m_X = Value
    End Set
  End Property
  <System.ComponentModel.Browsable(True)>
  <cDisplayName("Y")>
  <cCategory("General")>
  <System.ComponentModel.TypeConverter(GetType(cGlobalConverter))>
  <cUnit(cDisplayUnit.eType.UnitlessDouble, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0.0#, 0.0#, 0)>
  <cDescription("Vertical axis coordinate")>
  <System.ComponentModel.Editor(GetType(cCalculatorEditor), GetType(System.Drawing.Design.UITypeEditor))>
  Public Property Y() As Double
    Get
      Return m_Y
    End Get
    Set(ByVal Value As Double)
      m_Y = Value
    End Set
  End Property
#End Region
#Region " Streaming "
  ''' <summary>
  ''' Reads the version, the base data, then X and Y, which is the order Write uses. Changing the
  ''' order on only one side breaks data stored earlier.
  ''' </summary>
  Public Overrides Sub Read(ByVal stream As IStreamRead)
    If (stream Is Nothing) Then Throw New cException(cException.eType.NullPointer)
    Dim lClassVersion As Int32
    With stream
      .ReadStart()
      .Read("s_ClassVersion", lClassVersion)
      If (lClassVersion > s_ClassVersion) Then Throw New cException(cException.eType.UnknownVersion)
      If (lClassVersion = 1) Then
        MyBase.Read(stream)
        .Read("m_X", m_X)
        .Read("m_Y", m_Y)
      Else
        Throw New cException(cException.eType.UnknownVersion)
      End If
      .ReadEnd()
    End With
  End Sub
  ''' <summary>
  ''' Writes the runtime type name before the version, so a derived point records its own type.
  ''' </summary>
  Public Overrides Sub Write(ByVal stream As IStreamWrite)
    If (stream Is Nothing) Then Throw New cException(cException.eType.NullPointer)
    With stream
      .WriteStart(Me.GetType.ToString)
      .Write("s_ClassVersion", s_ClassVersion)
      MyBase.Write(stream)
      .Write("m_X", m_X)
      .Write("m_Y", m_Y)
      .WriteEnd()
    End With
  End Sub
#End Region
  ''' <summary>
  ''' Shows both coordinates as unitless doubles without unit conversion. They are joined by a
  ''' semicolon and the two spaces from Space(2).
  ''' </summary>
  Public Overrides Function ToString() As String
    Return "X=" & cDisplayUnit.GetDisplayValueWithNoConversion(X, cDisplayUnit.eType.UnitlessDouble) & _
        ";" & Space(2) & "Y=" & cDisplayUnit.GetDisplayValueWithNoConversion(Y, cDisplayUnit.eType.UnitlessDouble)
  End Function
#Region " Descriptive Attributes "
  ''' <summary>
  ''' These nested attributes take over the common attribute names within this class, so the
  ''' cDescription, cCategory and cDisplayName on X and Y resolve here. Each one reports cGraphAxis
  ''' as MyType.
  ''' </summary>
  Public Class cDescriptionAttribute
    Inherits Global.ZENLELIX.Common.cDescriptionAttribute
    Public Sub New(ByVal Description As String)
      MyBase.New(Description)
    End Sub
    Protected Overrides ReadOnly Property MyType() As System.Type
      Get
        Return GetType(cGraphAxis)
      End Get
    End Property
  End Class
  Public Class cCategoryAttribute
    Inherits Global.ZENLELIX.Common.cCategoryAttribute
    Public Sub New(ByVal CategoryData As String)
      MyBase.New(CategoryData)
    End Sub
    Protected Overrides ReadOnly Property MyType() As System.Type
      Get
        Return GetType(cGraphAxis)
      End Get
    End Property
  End Class
  Public Class cDisplayNameAttribute
    Inherits Global.ZENLELIX.Common.cDisplayNameAttribute
    Public Sub New(ByVal DisplayText As String)
      MyBase.New(DisplayText)
    End Sub
    Protected Overrides ReadOnly Property MyType() As System.Type
      Get
        Return GetType(cGraphAxis)
      End Get
    End Property
  End Class
  Public Class cTableAttribute
    Inherits Global.ZENLELIX.Common.cTableAttribute
    Public Sub New(ByVal DefaultUserFieldName As String, Optional ByVal RepeatFieldAtTableBreaks As Boolean = False)
      MyBase.New(DefaultUserFieldName, RepeatFieldAtTableBreaks)
    End Sub
    Protected Overrides ReadOnly Property MyType() As System.Type
      Get
        Return GetType(cGraphAxis)
      End Get
    End Property
  End Class
#End Region
End Class
''' <summary>
''' Plot point collection model class for the <see cref="cGraph"></see> object
''' </summary>
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> Partial Public Class cGraphPlotPointCollection
  Inherits cModelBaseCollection(Of cGraphPlotPoint)
  ''' <summary>
  ''' The point collection's own stream version, kept separate from the point's version.
  ''' </summary>
  Private Const s_ClassVersion As Int32 = 1
#Region " Construction and Destruction "
  Public Sub New()
    MyClass.New(True)
  End Sub
  Public Sub New(ByVal DoInitialize As Boolean)
    MyBase.New(False)
    If DoInitialize = True Then
      Initialize()
    End If
  End Sub
  Public Sub New(ByVal value As cGraphPlotPointCollection)
    MyBase.New(False)
    InitializeMeFrom(value)
  End Sub
  Public Overrides Function Clone() As cModelBase
    Return New cGraphPlotPointCollection(Me)
  End Function
  ''' <summary>
  ''' Only the base copy runs here. The type check leads to no further work because the collection
  ''' holds no extra fields.
  ''' </summary>
  Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)
    MyBase.InitializeMeFrom(value)
    If (value IsNot Nothing) Then
      Dim it As cGraphPlotPointCollection
      it = TryCast(value, cGraphPlotPointCollection)
      If (it IsNot Nothing) Then
        Exit Sub
      End If
    End If
  End Sub
#End Region
#Region " Streaming "
  Public Overrides Sub Read(ByVal stream As IStreamRead)
    If (stream Is Nothing) Then Throw New cException(cException.eType.NullPointer)
    Dim lClassVersion As Int32
    With stream
      .ReadStart()
      .Read("s_ClassVersion", lClassVersion)
      If (lClassVersion > s_ClassVersion) Then Throw New cException(cException.eType.UnknownVersion)
      If (lClassVersion = 1) Then
        MyBase.Read(stream)
      Else
        Throw New cException(cException.eType.UnknownVersion)
      End If
      .ReadEnd()
    End With
  End Sub
  ''' <summary>
  ''' Unlike the plot function collection, this writes the base data directly, with no Clean call
  ''' beforehand.
  ''' </summary>
  Public Overrides Sub Write(ByVal stream As IStreamWrite)
    If (stream Is Nothing) Then Throw New cException(cException.eType.NullPointer)
    With stream
      .WriteStart(Me.GetType.ToString)
      .Write("s_ClassVersion", s_ClassVersion)
      MyBase.Write(stream)
      .WriteEnd()
    End With
  End Sub
#End Region
End Class
