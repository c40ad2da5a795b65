Option Explicit On
Option Strict On

Imports System.ComponentModel


''' <summary>
''' ExpandableObjectConverter lets the property grid expand the collection into its members.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter))>
Public Class cGraphLineCollection
    Inherits cModelNamedCollection(Of cGraphLine)

    ''' <summary>
    ''' Serialization version of the collection wrapper; Read rejects anything greater.
    ''' </summary>
    Private Const s_ClassVersion As Integer = 1  'The class version number used for serialization

    Public Sub New()
        Me.New(True)
    End Sub

    Public Sub New(ByVal DoInitialize As Boolean)
        MyBase.new(False) 'Call the base constructor but DONT call its initialize method so that this objects initialize method will be the one that gets called.
        'To prevent base classes from calling Initialize() which will cause problems when this object is only partially constructed, include the parameter DoInitialize in this classes constructors.
        If DoInitialize Then Me.Initialize()
    End Sub

    Public Sub New(ByVal value As cGraphLineCollection)
        MyBase.New(False)
        Me.InitializeMeFrom(value)
    End Sub

    Public Overrides Function Clone() As cModelBase
        Return New cGraphLineCollection(Me)
    End Function

    ''' <summary>
    ''' The collection has no fields of its own, so everything copied comes from the base class.
    ''' </summary>
    Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)
        MyBase.InitializeMeFrom(value) 'Initialize base class first

        If Not value Is Nothing Then
            'Get the object to copy from, but just return if the copy from object can't be obtained
            Dim CopyFrom As cGraphLineCollection = TryCast(value, cGraphLineCollection)
            If Not CopyFrom Is Nothing Then
                Return
            End If
        End If

    End Sub

    ''' <summary>
    ''' The base class collection data is wrapped in this class's own versioned record; Write
    ''' must keep the same layout.
    ''' </summary>
    Public Overrides Sub Read(ByVal stream As IStreamRead)

        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)

        Dim Version As Integer
        With stream
            .ReadStart()
            .Read("s_ClassVersion", Version)
            If Version > s_ClassVersion Then Throw New cException(cException.eType.UnknownVersion)

            If Version = 1 Then
                MyBase.Read(stream) 'Read the base class
            Else
                Throw New cException(cException.eType.UnknownVersion)
            End If

            .ReadEnd()
        End With

    End Sub

    Public Overrides Sub Write(ByVal stream As IStreamWrite)

        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)

        With stream
            .WriteStart(Me.GetType.ToString)
            .Write("s_ClassVersion", s_ClassVersion)

            MyBase.Write(stream) 'Write the base class

            .WriteEnd()
        End With

    End Sub

    ''' <summary>
    ''' Every line added through the collection is marked Alive, using the index the base Add
    ''' returns to find it.
    ''' </summary>
    Public Overrides Function Add(ByVal value As cGraphLine) As Integer
        Add = MyBase.Add(value)

        Me.Item(Add).Alive = True

    End Function


End Class
