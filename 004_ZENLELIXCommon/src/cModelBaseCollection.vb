' Generic list of cModelBase items that is itself a cModelBase, so it has its own GUID, can be
' nested, and is saved as one versioned block. Item, Add, Read and the copy in InitializeMeFrom
' each set the stored item's Container to this collection. Capacity grows in steps of
' m_IncrementCapacity. Items are marked dead through Alive instead of being removed. Clean
' compacts the list and reports where each old index went, and ToString and CheckAnyAlive count
' only live items. The untyped IBaseCollection members forward to the typed ones.
Imports ZENLELIX.xForm
Public MustInherit Class cModelBaseCollection(Of T As cModelBase)
    Inherits cModelBase
    Implements System.Collections.Generic.IEnumerable(Of T)
    Implements IBaseCollection
    ''' <summary>
    ''' Version of this class's own block. The nested base block carries its own version.
    ''' </summary>
    Private Const s_ClassVersion As Int32 = 1
    '
    Protected m_Data As List(Of T)
    ''' <summary>
    ''' Amount added to Capacity when Add finds the list full. It is copied, written and read along
    ''' with the collection, and a fresh collection sets it to 10.
    ''' </summary>
    Protected m_IncrementCapacity As Int32
    Private m_FormCaption As String
    '==================================================================================================================

#Region " New "
    Public Sub New()
        Me.New(True)
    End Sub
    '
    Public Sub New(ByVal DoInitialize As Boolean)
        ' Base initialization is deferred so that Initialize below runs the whole override chain
        ' once, after m_Data has been cleared here.
        MyBase.New(False)
        '
        m_Data = Nothing
        '
        If DoInitialize Then
            Initialize()
        End If
    End Sub
    '
    Public Sub New(ByVal value As cModelBaseCollection(Of T))
        MyBase.New(False)
        ' Goes through this class's InitializeMeFrom, which deep-copies the items.
        InitializeMeFrom(value)
    End Sub
    '
    Private Function ICloneable_Clone() As cModelBase Implements IBaseCollection.Clone
        Return Clone()
    End Function
    '
    Private Sub IBaseCollection_Initialize() Implements IBaseCollection.Initialize
        Initialize()
    End Sub
    '
    Private Sub IBaseCollection_InitializeFrom(ByVal value As cModelBase) Implements IBaseCollection.InitializeFrom
        InitializeFrom(value)
    End Sub
    '
    Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)
        Dim MyT As T
        Dim MyItem As T
        Dim ToCopy As cModelBaseCollection(Of T)
        '
        MyBase.InitializeMeFrom(value)
        If value IsNot Nothing Then
            ' Only another collection of the same T is copied. Any other cModelBase keeps the GUID
            ' and Alive copied above but falls through to the fresh defaults below.
            ToCopy = TryCast(value, cModelBaseCollection(Of T))
            If ToCopy IsNot Nothing Then
                m_FormCaption = ToCopy.m_FormCaption
                m_IncrementCapacity = ToCopy.m_IncrementCapacity
                If ToCopy.m_Data Is Nothing Then
                    m_Data = Nothing
                    Exit Sub
                Else
                    m_Data = New List(Of T)
                    m_Data.Capacity = ToCopy.m_Data.Capacity
                    For Each MyT In ToCopy.m_Data
                        ' Items are cloned, not shared, and each clone is reparented to this
                        ' collection. The source's capacity is kept, so growth continues from the
                        ' same size.
                        MyItem = CType(MyT.Clone, T)
                        MyItem.Container = Me
                        m_Data.Add(MyItem)
                    Next
                End If
                Exit Sub
            End If
        End If
        'Should only arrive here if Constructing
        m_FormCaption = ""
        ' Fresh state is an empty caption, an increment of 10, and an empty list with capacity 10.
        m_IncrementCapacity = 10
        m_Data = New List(Of T)
        m_Data.Capacity = m_IncrementCapacity
    End Sub
    '
#End Region

#Region " Properties "
    Public ReadOnly Property ItemType() As String Implements IBaseCollection.ItemType
        Get
            Return (GetType(T).ToString)
        End Get
    End Property
    '
    Default Public Overridable Property Item(ByVal n As Int32) As T
        Get
            Return (m_Data.Item(n))
        End Get
        Set(ByVal value As T)
            ' The new item is reparented before it is stored.
            value.Container = Me
            m_Data.Item(n) = value
        End Set
    End Property
    '
    '
    Protected ReadOnly Property Index(ByVal obj As cModelBase) As Int32
        Get
            If obj Is Nothing Then Return (-1)
            ' Returns -1 for Nothing, for an object that is not a T (TryCast gives Nothing), and
            ' for an object that is not in the list.
            Return (m_Data.IndexOf(TryCast(obj, T)))
        End Get
    End Property
    Private Property Item2(ByVal n As Int32) As cModelBase Implements IBaseCollection.Item
        Get
            Return (m_Data.Item(n))
        End Get
        Set(ByVal value As cModelBase)
            ' Set through Item, so the container (and a named collection's name index) is set. A
            ' value that is not a T makes CType throw.
            Item(n) = CType(value, T)
        End Set
    End Property

    '
    Public ReadOnly Property Count() As Int32 Implements IBaseCollection.Count
        Get
            Return (m_Data.Count)
        End Get
    End Property
    '
    Public Property Capacity() As Int32 Implements IBaseCollection.Capacity
        Get
            Return (m_Data.Capacity)
        End Get
        Set(ByVal value As Int32)
            m_Data.Capacity = value
        End Set
    End Property
    '
    Public Property FormCaption() As String Implements IBaseCollection.FormCaption
        Get
            Return (m_FormCaption)
        End Get
        Set(ByVal value As String)
            m_FormCaption = value
        End Set
    End Property
#End Region

#Region " Add/Remove "
    Public Overridable Function Add(ByVal value As T) As Int32
        If value Is Nothing Then Throw New cException(cException.eType.NullPointer)
        '
        If m_Data.Count = m_Data.Capacity Then
            ' Example: with count 10, capacity 10 and increment 10, the capacity becomes 20 before
            ' the add.
            m_Data.Capacity = m_Data.Capacity + m_IncrementCapacity
        End If
        value.Container = Me
        m_Data.Add(value)
        ' The return value is the new item's index, which is the last position.
        Add = m_Data.Count - 1
    End Function
    Private Function Add1(ByVal value As cModelBase) As Integer Implements IBaseCollection.Add
        If value Is Nothing Then Throw New cException(cException.eType.NullPointer)
        ' CType throws when the item is not a T.
        Return (Add(CType(value, T)))
    End Function
#End Region

#Region " Read/Write "
    Public Overrides Sub Read(ByVal stream As IStreamRead)
        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)
        '
        Dim scriptVersion As Int32
        Dim i, n As Int32
        Dim MyItem As T
        '
        With stream
            .ReadStart()
            '
            .Read("s_ClassVersion", scriptVersion)
            If scriptVersion > s_ClassVersion Then
                Throw New cException(cException.eType.UnknownVersion)
            ElseIf scriptVersion = s_ClassVersion Then
                '
                MyBase.Read(stream)
                ' The list is replaced, not appended to. Items are added through Add, so each is
                ' reparented to this collection, and growth uses the increment read below.
                m_Data = New List(Of T)
                '
                .Read("m_Data.Count", n)
                .Read("m_IncrementCapacity", m_IncrementCapacity)
                .Read("m_FormCaption", m_FormCaption)
                ' Capacity is set to the count first, so reading n items needs no growth. For n =
                ' 0 the loop does not run.
                m_Data.Capacity = n
                For i = 0 To n - 1
                    .Read(Of T)("item", MyItem)
                    Me.Add(MyItem)
                Next
                '
            Else
                Throw New cException(cException.eType.UnknownVersion)
            End If
            .ReadEnd()
        End With
    End Sub
    '
    Public Overrides Sub Write(ByVal stream As IStreamWrite)
        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)
        Dim MyItem As T
        '
        With stream
            .WriteStart(Me.GetType.ToString)
            .Write("s_ClassVersion", s_ClassVersion)
            Call MyBase.Write(stream)
            ' The count is written before the items so that Read knows how many item blocks
            ' follow.
            .Write("m_Data.Count", m_Data.Count)
            .Write("m_IncrementCapacity", m_IncrementCapacity)
            .Write("m_FormCaption", m_FormCaption)
            For Each MyItem In m_Data
                ' Dead items are written too; only Clean removes them.
                .Write("item", CType(MyItem, cModelBase))
            Next
            .WriteEnd()
        End With
    End Sub
#End Region

#Region " Delete/Compact "
    Public Overridable Sub Clear() Implements IBaseCollection.Clear
        ' Empties the list only. The items' Container links and the list's capacity are left
        ' unchanged.
        m_Data.Clear()
    End Sub
    ''' <summary>
    ''' Compacts the list in place and keeps live items in order. newPointers(i) gets the new index
    ''' of old item i, or 0 for a dead item. Example: Alive = True, False, True gives newPointers =
    ''' 0, 0, 1; item 2 moves to slot 1, and RemoveRange(2, 1) drops the tail so the count becomes
    ''' 2.
    ''' </summary>
    Protected Overridable Sub Clean(ByRef newPointers() As Int32)
        Dim MyItem As T
        Dim D, D2, i As Int32
        '
        If m_Data.Count = 0 Then Exit Sub
        ReDim newPointers(m_Data.Count - 1)
        D = -1
        D2 = -1
        For i = 0 To m_Data.Count - 1
            MyItem = m_Data(i)
            D = D + 1
            newPointers(D) = 0
            If MyItem.Alive Then
                D2 = D2 + 1
                newPointers(D) = D2
                ' D2 never gets past D, so a live item only moves down into a slot that has
                ' already been read.
                If D <> D2 Then m_Data(D2) = MyItem
            End If
        Next
        ' D - D2 is the number of dead items. They are removed from the end after the live items
        ' have moved forward, and TrimExcess then shrinks the capacity.
        Call m_Data.RemoveRange(D2 + 1, D - D2)
        Call m_Data.TrimExcess()
    End Sub
    Private Sub IBaseCollection_Clean(ByRef newPointers() As Int32) Implements IBaseCollection.Clean
        Me.Clean(newPointers)
    End Sub
#End Region

#Region " IEnumerable "
    Public Function GetEnumeratorGeneric() As System.Collections.Generic.IEnumerator(Of T)
        GetEnumeratorGeneric = CType(m_Data.GetEnumerator(), Global.System.Collections.Generic.IEnumerator(Of T))
    End Function

    Private Function GetEnumerator1() As Global.System.Collections.Generic.IEnumerator(Of T) Implements Global.System.Collections.Generic.IEnumerable(Of T).GetEnumerator
        Return GetEnumeratorGeneric()
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = m_Data.GetEnumerator
    End Function
#End Region

#Region " ToString "
    Public Overrides Function ToString() As String
        Dim ret As Int32
        Dim MyItem As T
        '
        ret = 0
        ' Only live items are counted. For example, three live and two dead items give "3
        ' Defined", and no live items give "None".
        For Each MyItem In m_Data
            If MyItem.Alive Then ret = ret + 1
        Next
        If ret = 0 Then
            ToString = "None"
        Else
            ToString = CStr(ret) & Space(1) & "Defined"
        End If
    End Function
#End Region

#Region " Methods "
    Public Function CheckAnyAlive() As Boolean
        Dim MyItem As T
        '
        For Each MyItem In m_Data
            ' Returns at the first live item found.
            If MyItem.Alive Then Return (True)
        Next
        Return (False)
    End Function
#End Region

End Class
