''' <summary>
''' Base for utility objects that can be expanded in a property grid, cloned, streamed and owned by
''' one container. Construction funnels into the overridable InitializeMeFrom: New() and Initialize
''' pass Nothing to reset, while the copy constructor and InitializeFrom pass a source. Derived
''' classes override InitializeMeFrom, call the base first, then copy or reset their own fields.
''' Read and Write frame each object with start and end markers around a version number, and derived
''' versions nest the base call inside their own frame.
''' </summary>
Public MustInherit Class cUtilityBase
    Inherits _
        System.ComponentModel.ExpandableObjectConverter
    Implements _
        ICloneable

#Region "Common Constructors"

#Region " New() "

    ' The Clone() function handles creating the memory
    '    for the specific componet.
    Public MustOverride Function Clone() As cUtilityBase

    Public Sub New()

        MyClass.New(True)

    End Sub

#End Region

#Region " New(ByVal DoInitialize As Boolean) "

    ''' <summary>
    ''' Derived constructors pass False here and call Initialize themselves after resetting their
    ''' own fields. The reset therefore runs once and reaches the most-derived InitializeMeFrom.
    ''' </summary>
    Public Sub New(ByVal DoInitialize As Boolean)

        MyBase.New()
        m_Container = Nothing
        If DoInitialize Then Initialize()

    End Sub

#End Region

#Region " New(ByVal value As cUtilityBase) "

    Public Sub New(ByVal value As cUtilityBase)

        InitializeMeFrom(value)

    End Sub

#End Region

#Region " Clone() "

    ''' <summary>
    ''' Maps ICloneable.Clone to the typed Clone that each derived class must supply.
    ''' </summary>
    Private Function _
        Clone1() As Object _
        Implements _
        System.ICloneable.Clone
        Return Clone()
    End Function

#End Region

#Region " Initialize()"

    Public Sub _
        Initialize()

        InitializeMeFrom(Nothing)

    End Sub

#End Region

#Region " InitializeFrom(ByVal value As cUtilityBase)"

    Public Sub _
        InitializeFrom(ByVal value As cUtilityBase)

        InitializeMeFrom(value)

    End Sub

#End Region

#Region " InitializeMeFrom(ByVal value as cUtilityBase) "

    Protected Overridable Sub _
        InitializeMeFrom(ByVal value As cUtilityBase)


        If Not value Is Nothing Then

        End If

    End Sub

#End Region

#End Region

#Region " Members "
    Protected Const CategoryMisc As String = "Miscellaneous\0"

    Private Const s_ClassVersion As Integer = 1
#End Region

#Region " Properties "

#Region " Container "
''' <summary>
''' An owner can be set once. Assigning the same owner again does nothing and a different one
''' throws. Assigning Nothing releases the object so another container can take it.
''' </summary>
<System.ComponentModel.Browsable(False),
         System.ComponentModel.ReadOnly(False)> _
    Public Overridable Property _
        Container() As cUtilityBase
        Get
            Return m_Container
        End Get
        Set(ByVal value As cUtilityBase)
            If value Is Nothing Then
                m_Container = Nothing
            Else
                If m_Container Is Nothing Then
                    m_Container = value
                Else
                    If Not ReferenceEquals(value, m_Container) Then
                        Throw New cException("Component already owned by a container")
                    End If
                End If
            End If
        End Set
    End Property
    Private m_Container As cUtilityBase

#End Region

#End Region

#Region " Methods "

#Region " Read() "

    Public Overridable Sub Read(ByVal stream As IStreamRead)

        If stream Is Nothing Then
            Throw New cException(cException.eType.NullPointer)
        End If

        With stream

            Const MethodName As String = "Read"
            .ReadStart()

            Dim ReadVersion As Integer
            .Read("s_ClassVersion", ReadVersion)
            ' Only version 1 is accepted: larger numbers throw here, and smaller ones, such as 0,
            ' throw in the Else branch.
            If ReadVersion > s_ClassVersion Then
                Throw New cException(cException.eType.UnknownVersion)
            End If

            ' Version 1 members
            If ReadVersion = 1 Then

            Else
                Throw New cException(cException.eType.UnknownVersion)
            End If

            .ReadEnd()

        End With

    End Sub

#End Region

#Region " Write() "
    Public Overridable Sub Write( _
            ByVal stream As IStreamWrite)

        If stream Is Nothing Then
            Throw New cException(cException.eType.NullPointer)
        End If

        With stream

            Const MethodName As String = "Write"

            ' The start marker carries the runtime type name, so a derived object records its own
            ' class rather than cUtilityBase.
            .WriteStart(Me.GetType.ToString())

            ' Version 1 members
            .Write("s_ClassVersion", s_ClassVersion)

            .WriteEnd()

        End With

    End Sub

#End Region

#Region " PropertyValueChanged() "
    ' Do nothing by default.
    Public Overridable Sub PropertyValueChanged( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs)

    End Sub

#End Region

#Region " SetAttributes() "
    ' Do nothing by default.
    Public Overridable Sub _
        SetAttributes( _
            Optional ByVal PropertyName As String = "")
    End Sub

#End Region

#End Region


End Class
