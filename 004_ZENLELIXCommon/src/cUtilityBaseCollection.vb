''' <summary>
''' A list of cUtilityBase items that the collection owns: each item added, set or read gets this
''' collection as its Container, and a copy clones the items instead of sharing them. Items live in
''' m_Data, a List(Of T) whose capacity grows in steps of m_IncrementCapacity. The untyped
''' IUtilityBaseCollection members forward to the typed ones. Write records the count, increment and
''' caption, then each item; Read rebuilds the list in that order and adds each item through Add.
''' </summary>
Public MustInherit Class cUtilityBaseCollection(Of T As cUtilityBase)
    Inherits _
        cUtilityBase
    Implements _
        IEnumerable(Of T), _
        IUtilityBaseCollection

#Region "Common Constructors"

#Region " New() "

    Public Sub New()

        MyClass.New(True)

    End Sub

#End Region

#Region " New(ByVal DoInitialize As Boolean) "

    Public Sub New(ByVal DoInitialize As Boolean)

        MyBase.New(False)
        ' m_Data stays Nothing when DoInitialize is False, so Count, Add and the enumerators need
        ' InitializeMeFrom or Read to create the list first.
        m_Data = Nothing
        If DoInitialize Then
            Initialize()
        End If

    End Sub

#End Region

#Region " New(ByVal value As cUtilityBaseCollection) "

    Public Sub New(ByVal value As cUtilityBaseCollection(Of T))

        MyBase.New(False)
        InitializeMeFrom(value)

    End Sub

#End Region

#Region " Interface Clone / Initialize "

    Private Function _
        IUtilityBaseCollection_Clone() As cUtilityBase _
        Implements IUtilityBaseCollection.Clone

        Return Clone()

    End Function

    Private Sub _
        IUtilityBaseCollection_Initialize() _
        Implements IUtilityBaseCollection.Initialize

        Initialize()

    End Sub

    Private Sub _
        IUtilityBaseCollection_InitializeFrom(ByVal value As cUtilityBase) _
        Implements IUtilityBaseCollection.InitializeFrom

        InitializeFrom(value)

    End Sub

#End Region

#Region " InitializeMeFrom(ByVal value As cUtilityBaseCollection) "

    ''' <summary>
    ''' A source of the same collection type has its caption, increment and capacity copied and its
    ''' items cloned, so both collections hold separate items. A source whose list is Nothing leaves
    ''' this list Nothing. Anything else, including Nothing, resets to an empty caption, an
    ''' increment of 10 and an empty list with capacity 10.
    ''' </summary>
    Protected Overrides Sub _
        InitializeMeFrom(ByVal value As cUtilityBase)

        ' Call base member function;
        '  it will copy the base class data members.
        MyBase.InitializeMeFrom(value)

        If Not value Is Nothing Then
            Dim aCollection = TryCast(value, cUtilityBaseCollection(Of T))
            If Not aCollection Is Nothing Then
                m_FormCaption = aCollection.m_FormCaption
                m_IncrementCapacity = aCollection.m_IncrementCapacity
                If aCollection.m_Data Is Nothing Then
                    m_Data = Nothing
                    Exit Sub
                End If

                ' Deep copy of the items.
                m_Data = New List(Of T)
                m_Data.Capacity = aCollection.m_Data.Capacity
                For Each source As T In aCollection.m_Data
                    ' The source items keep their own owner; only the clones are attached to this
                    ' collection.
                    Dim copy As T = DirectCast(source.Clone(), T)
                    copy.Container = Me
                    m_Data.Add(copy)
                Next
                Exit Sub
            End If
        End If

        m_FormCaption = ""
        m_IncrementCapacity = 10
        m_Data = New List(Of T)
        m_Data.Capacity = m_IncrementCapacity

    End Sub

#End Region

#End Region

#Region " Properties "

#Region " ItemType "

    Public ReadOnly Property _
        ItemType() As String _
        Implements IUtilityBaseCollection.ItemType
        Get
            Return GetType(T).ToString()
        End Get
    End Property

#End Region

#Region " Item "

    Default Public Overridable Property Item(ByVal n As Integer) As T
        Get
            Return m_Data(n)
        End Get
        Set(ByVal value As T)
            ' Container is set first, so a value owned by another container, or Nothing, throws
            ' before the slot changes.
            value.Container = Me
            m_Data(n) = value
        End Set
    End Property

    ' Returns -1 if the object is not in the collection.
    Protected ReadOnly Property _
        Index(ByVal obj As cUtilityBase) As Integer
        Get
            ' An object that is not a T casts to Nothing. Add and Item never store Nothing, so
            ' IndexOf also returns -1 for it.
            If obj Is Nothing Then
                Return -1
            End If
            Return m_Data.IndexOf(TryCast(obj, T))
        End Get
    End Property

    Private Property _
        IUtilityBaseCollection_Item(ByVal n As Integer) As cUtilityBase _
        Implements IUtilityBaseCollection.Item
        Get
            Return m_Data(n)
        End Get
        Set(ByVal value As cUtilityBase)
            ' Through the overridable Item, so the collection owns the value. A value that is not
            ' a T throws.
            Me(n) = DirectCast(value, T)
        End Set
    End Property

#End Region

#Region " Count "

    Public ReadOnly Property _
        Count() As Integer _
        Implements IUtilityBaseCollection.Count
        Get
            Return m_Data.Count
        End Get
    End Property

#End Region

#Region " Capacity "

    Public Property _
        Capacity() As Integer _
        Implements IUtilityBaseCollection.Capacity
        Get
            Return m_Data.Capacity
        End Get
        Set(ByVal value As Integer)
            ' List(Of T) throws ArgumentOutOfRangeException if capacity is set below Count.
            m_Data.Capacity = value
        End Set
    End Property

#End Region

#Region " FormCaption "

    Public Property _
        FormCaption() As String _
        Implements IUtilityBaseCollection.FormCaption
        Get
            Return m_FormCaption
        End Get
        Set(ByVal value As String)
            m_FormCaption = value
        End Set
    End Property

#End Region

#End Region

#Region " Methods "

#Region " Add() "

    Public Overridable Function _
        Add(ByVal value As T) As Integer

        If value Is Nothing Then
            Throw New cException(cException.eType.NullPointer)
        End If

        ' Grows in fixed steps. With the default increment of 10 and 10 items held, the 11th Add
        ' raises capacity to 20. A list read with 0 items has capacity 0, so its first Add raises
        ' capacity to the increment.
        If m_Data.Count = m_Data.Capacity Then
            m_Data.Capacity = m_Data.Capacity + m_IncrementCapacity
        End If

        value.Container = Me
        m_Data.Add(value)

        Return m_Data.Count - 1

    End Function

    Private Function _
        IUtilityBaseCollection_Add(ByVal value As cUtilityBase) As Integer _
        Implements IUtilityBaseCollection.Add

        If value Is Nothing Then
            Throw New cException(cException.eType.NullPointer)
        End If

        ' DirectCast throws InvalidCastException for a cUtilityBase that is not a T.
        Return Add(DirectCast(value, T))

    End Function

#End Region

#Region " Clear() "

    Public Overridable Sub _
        Clear() _
        Implements IUtilityBaseCollection.Clear

        m_Data.Clear()

    End Sub

#End Region

#Region " Enumerators "

    ''' <summary>
    ''' Both enumerators come straight from the list, so adding or removing items during a For Each
    ''' throws InvalidOperationException.
    ''' </summary>
    Public Function _
        GetEnumeratorGeneric() As IEnumerator(Of T)

        Dim anEnumerator As IEnumerator(Of T) = m_Data.GetEnumerator()
        Return anEnumerator

    End Function

    Private Function _
        IEnumerable_GetEnumerator() As IEnumerator(Of T) _
        Implements IEnumerable(Of T).GetEnumerator

        Return Me.GetEnumeratorGeneric()

    End Function

    Public Function _
        GetEnumerator() As IEnumerator _
        Implements IEnumerable.GetEnumerator

        Return m_Data.GetEnumerator()

    End Function

#End Region

#Region " ToString() "

    Public Overrides Function _
        ToString() As String

        Dim DataCount As Integer = m_Data.Count
        If DataCount = 0 Then
            Return "None"
        End If
        ' For example, three items give "3 Defined".
        Return CStr(DataCount) & Space(1) & "Defined"

    End Function

#End Region

#End Region

#Region "IStreamWriteRead"

#Region "Read"

    Public Overrides Sub Read( _
            ByVal stream As IStreamRead)

        If stream Is Nothing Then
            Throw New cException(cException.eType.NullPointer)
        End If

        Dim ReadVersion As Integer
        Dim DataCount As Integer
        Dim anItem As T = Nothing
        Dim i As Integer

        With stream

            .ReadStart()

            .Read("s_ClassVersion", ReadVersion)
            If ReadVersion > s_ClassVersion Then
                Throw New cException(cException.eType.UnknownVersion)
            End If

            ' Version 1 members
            If ReadVersion = 1 Then

                MyBase.Read(stream)

                m_Data = New List(Of T)
                ' Fields are read in the order Write wrote them: base members, count, increment,
                ' caption, then the items.
                .Read("m_Data.Count", DataCount)
                .Read("m_IncrementCapacity", m_IncrementCapacity)
                .Read("m_FormCaption", m_FormCaption)
                ' Capacity is set to the stored count before the loop, so Add's growth check does
                ' not fire while the items load.
                m_Data.Capacity = DataCount
                For i = 0 To DataCount - 1
                    ' Each item is read into anItem and passed to Add, which rejects Nothing and
                    ' makes this collection the item's owner.
                    .ReadUtilityObject(Of T)("item", anItem)
                    Add(anItem)
                Next

            Else
                Throw New cException(cException.eType.UnknownVersion)
            End If

            .ReadEnd()

        End With

    End Sub

#End Region

#Region "Write"

    Public Overrides Sub Write( _
            ByVal stream As IStreamWrite)

        If stream Is Nothing Then
            Throw New cException(cException.eType.NullPointer)
        End If

        With stream

            .WriteStart(Me.GetType.ToString())

            ' Version 1 members
            .Write("s_ClassVersion", s_ClassVersion)
            MyBase.Write(stream)
            .Write("m_Data.Count", m_Data.Count)
            .Write("m_IncrementCapacity", m_IncrementCapacity)
            .Write("m_FormCaption", m_FormCaption)
            For Each anItem As T In m_Data
                .WriteUtilityObject("item", anItem)
            Next

            .WriteEnd()

        End With

    End Sub

#End Region

#End Region

#Region "Members"
    Private Const s_ClassVersion As Integer = 1
    Protected m_Data As List(Of T)
    Protected m_IncrementCapacity As Integer
    Private m_FormCaption As String
#End Region

End Class
