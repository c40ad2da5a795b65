Imports System.Reflection
Imports System.Text
Imports Cc = ZENLELIX.Common
''' <summary>
''' Named list with unique names. A sorted dictionary maps each name to its list index, and names
''' compare case-insensitively under the current culture. Rename notices arrive through IUpdate so
''' the dictionary stays in step.
''' </summary>
Public MustInherit Class cModelNamedCollection(Of T As cModelNamed)
    Inherits _
        cModelBaseCollection(Of T)
    Implements _
        Cc.cModelNamed.IUpdate, _
        INamedCollection

#Region "Common Constructors"

#Region " New() "

    Public Sub New()

        MyClass.New(True)

    End Sub

#End Region

#Region " New(ByVal DoInitialize As Boolean) "

    Public Sub New(ByVal DoInitialize As Boolean)

        MyBase.New(False)
        If DoInitialize Then
            Initialize()
        End If

    End Sub

#End Region

#Region " New(ByVal value As cModelNamedCollection) "

    Public Sub New(ByVal value As cModelNamedCollection(Of T))

        MyBase.New(False)
        InitializeMeFrom(value)

    End Sub

#End Region

#Region " Clone()"

#End Region

#Region " InitializeMeFrom(ByVal value As cModelNameCollection) "

    Protected Overrides Sub _
        InitializeMeFrom(ByVal value As cModelBase)

        Const MethodName As String = "InitializeMeFrom"

        ' Call base member function;
        '  it will copy the base class data members.
        MyBase.InitializeMeFrom(value)

        If Not value Is Nothing Then
            Dim aCollection = TryCast(value, cModelNamedCollection(Of T))
            If Not aCollection Is Nothing Then
                With aCollection
                    m_RootName = .m_RootName
                    m_RootNameIncrement = .m_RootNameIncrement
                    m_SortedData = .m_SortedData
                    If Not (m_SortedData Is Nothing) Then
                        ' The dictionary is copied with the source's comparer, so the copy keeps
                        ' the same name matching and does not share entries with the source.
                        m_SortedData = New SortedDictionary(Of String, Integer)(m_SortedData, m_SortedData.Comparer)
                    End If
                End With
                Exit Sub
            End If
        End If

        ' Default name matching ignores case, so "Beam1" and "beam1" count as the same name.
        m_RootName = ""
        m_RootNameIncrement = 1
        m_SortedData = New SortedDictionary(Of String, Integer)(
            System.StringComparer.CurrentCultureIgnoreCase)

    End Sub

#End Region

#End Region

#Region " Interface INamedcollection "

#Region "Properties"

#Region " item "

    Private Property _
        INamedCollection_Item(ByVal n As Integer) As cModelNamed _
        Implements INamedCollection.Item
        Get
            ' Routed through the overriding Item so the name dictionary is updated. A value that
            ' is not a T throws.
            Return Me(n)
        End Get
        Set(ByVal value As cModelNamed)
            Me(n) = CType(value, T)
        End Set
    End Property

    Default Public Overrides Property Item(ByVal n As Integer) As T
        Get
            Return MyBase.Item(n)
        End Get
        Set(ByVal value As T)

            ' Remove the item, change the name, and then reinsert it.
            '  This is important if the name is being changed to input
            '  keys that are beyond the valid range.
            Dim temp As T
            temp = MyBase.Item(n)
            ' A case-only change keeps the existing key, since the dictionary already matches it.
            ' A new name held by another item makes the dictionary Add throw before the old key is
            ' removed and the slot is replaced.
            If String.Compare(temp.Name, value.Name, True) <> 0 Then
                m_SortedData.Add(value.Name, n)
                m_SortedData.Remove(temp.Name)
            End If
            MyBase.Item(n) = value

        End Set
    End Property

#End Region

#Region " Count "

#End Region

#Region " Capacity "

#End Region

#Region " Xml Function "

#End Region

#End Region


#Region "Name Management"

#Region " CreateNewName() "

#End Region

#Region " RootName() "

#End Region

#Region " RootNameIncrement() "

#End Region

#Region " GetDefaultName() "

    ''' <summary>
    ''' Returns the root followed by the smallest positive number not yet used as a name. For
    ''' example, with root "Beam" and "Beam1" taken, it returns "Beam2". An empty RootName falls
    ''' back to m_RootName.
    ''' </summary>
    Public Function _
        GetDefaultName(Optional ByVal RootName As String = "") As String _
        Implements INamedCollection.GetDefaultName

        Dim Root As String
        Dim Counter As Integer = 0
        If RootName = "" Then
            Root = m_RootName
        Else
            Root = RootName
        End If

        Dim RootLength As Integer = Len(Root)
        Dim Suffix As String = "0"
        Dim NewName As New StringBuilder(Root & Suffix)

        Do
            ' Replace the numeric suffix with the next number.
            NewName.Remove(RootLength, Len(Suffix))
            Counter += 1
            ' Bounds the search so a full name space ends in an exception instead of overflowing
            ' Counter.
            If Counter > 99999999 Then
                Throw New cException("Error getting default name for item in Named Collection!")
            End If
            Suffix = CStr(Counter)
            NewName.Append(Suffix)
            If Not m_SortedData.ContainsKey(NewName.ToString()) Then
                Return NewName.ToString()
            End If
        Loop

    End Function

#End Region


#End Region

#Region "Default container member"

#Region " this(Name) "
    Default Public Overloads ReadOnly Property _
        Item(ByVal name As String) As T
        Get
            Dim Index As Integer
            Index = GetIndex(name)
            If Index >= 0 Then
                Return Me.Item(Index)
            Else
                Return Nothing
            End If
        End Get

    End Property

#End Region

#End Region

#Region "Methods"

#Region " Add()"

    Public Overrides Function _
        Add(ByVal value As T) As Integer

        If value Is Nothing Then
            Throw New cException(cException.eType.NullPointer)
        End If

        ' Give the item a default name if it has none
        '  or if its name is already in the collection.
        If Count > 0 Then
            If value.Name = "" Then
                ' Renaming happens before MyBase.Add sets the Container, so this collection is not
                ' notified of a name it has not yet registered.
                value.Name = GetDefaultName("")
            ElseIf m_SortedData.ContainsKey(value.Name) Then
                value.Name = GetDefaultName("")
            End If
        End If

        Dim NewIndex As Integer = MyBase.Add(value)
        ' Registered after the base Add so the stored index is the item's actual position.
        m_SortedData.Add(value.Name, NewIndex)
        Return NewIndex

    End Function

#End Region

#Region " GetIndex()"
    ' The GetIndex function returns -1 if the name
    '  is not in the collection.
    Public Function _
        GetIndex(ByVal name As String) As Integer _
        Implements INamedCollection.GetIndex

        ' Does the sorted dictionary contain the
        '  name.
        Dim Index As Integer
        ' A Nothing name throws from SortedDictionary.
        If m_SortedData.TryGetValue(name, Index) Then
            Return Index
        End If

        ' Name not found.
        Return -1

    End Function

#End Region

#End Region

#End Region

#Region " Interface and local IUpdate "

    ''' <summary>
    ''' Must be called before the item stores the new name, because namedItem.Name is used as the
    ''' key to remove. If the new name is already taken, the dictionary Add throws, which stops the
    ''' rename.
    ''' </summary>
    Private Sub _
        IUpdate_UpdateName(ByVal namedItem As Cc.cModelNamed, ByRef name As String) _
        Implements Cc.cModelNamed.IUpdate.UpdateName


        ' Throw an exception for no pointer.
        If namedItem Is Nothing Then
            Throw New System.ArgumentException("Null pointer")
        End If

        ' Get the index for the named result.
        '   The Index property returns -1 if the
        '   item is not in the collection.
        Dim Index As Integer
        Index = Me.Index(namedItem)
        If Index < 0 Then
            Throw New cException(cException.eType.NotContainedInCollection)
        End If

        ' Get name of item on entry.
        Dim oldName As String
        oldName = namedItem.Name

        ' Has the name been changed?
        If String.Compare(oldName, name, True) <> 0 Then

            ' Update the dictionary. A name another item holds throws before the old key goes.
            m_SortedData.Add(name, Index)
            m_SortedData.Remove(oldName)

        End If
    End Sub

#End Region

#Region " Is Name in Collection "

    Public Function _
        IsDuplicateName _
        (ByVal NewName As String, Optional ByVal CurrentIndex As Integer = -1, _
         Optional ByVal SkipMessage As Boolean = False) As Boolean _
        Implements INamedCollection.IsDuplicateName

        ' A name counts as a duplicate only if another index holds it. Passing an item's own index
        ' lets it keep its current name while being edited.
        If m_SortedData.ContainsKey(NewName) AndAlso _
           GetIndex(NewName) <> CurrentIndex Then
            If Not SkipMessage Then
                xGlobal.PgmMsgBox(NewName & Space(1) & _
                  "is a duplicate name!", MsgBoxStyle.Exclamation, "", False)
            End If
            Return True
        Else
            Return False
        End If

    End Function

#End Region

#Region " Read and Write "

#Region " Read() "

    Public Overrides Sub Read( _
            ByVal stream As IStreamRead)

        If stream Is Nothing Then
            Throw New cException(cException.eType.NullPointer)
        End If

        With stream

            Const MethodName As String = "Read"
            .ReadStart()

            Dim ReadVersion As Integer
            .Read("s_ClassVersion", ReadVersion)
            ' Must mirror Write: version, root name, increment, then the base block.
            If ReadVersion > 1 Then
                Throw New cException(cException.eType.UnknownVersion)
            End If

            ' Version 1 members
            If ReadVersion = 1 Then

                .Read("m_RootName", m_RootName)
                .Read("m_RootNameIncrement", m_RootNameIncrement)
                ' Cleared before the base read because the base read re-adds every item through
                ' Add, which registers each name again.
                m_SortedData.Clear()
                MyBase.Read(stream)

            Else
                Throw New cException(cException.eType.UnknownVersion)

            End If

            .ReadEnd()

        End With

    End Sub

#End Region

#Region " Write() "

    Public Overrides Sub Write( _
            ByVal stream As Cc.IStreamWrite)

        If stream Is Nothing Then
            Throw New cException(cException.eType.NullPointer)
        End If

        With stream

            Const MethodName As String = "Write"
            .WriteStart(Me.GetType.ToString())

            ' Version 1 members
            .Write("s_ClassVersion", s_ClassVersion)
            .Write("m_RootName", m_RootName)
            .Write("m_RootNameIncrement", m_RootNameIncrement)
            MyBase.Write(stream)

            .WriteEnd()

        End With

    End Sub

#End Region

#End Region

#Region " Clear() "

    Public Overrides Sub _
        Clear()

        ' Names are dropped with the items so they can be reused.
        m_SortedData.Clear()

        MyBase.Clear()

    End Sub

#End Region

#Region " Clean(ByRef newPointers As Integer()) "

    Protected Overrides Sub _
        Clean(ByRef newPointers As Integer())

        Dim val As T
        For Each val In Me
            ' Names of dead items are removed while the items are still in the list, before the
            ' base Clean runs; the names kept then get their new indexes.
            If Not val Is Nothing AndAlso Not val.Alive Then
                m_SortedData.Remove(val.Name)
            End If
        Next
        MyBase.Clean(newPointers)
        For Each val In Me
            m_SortedData(val.Name) = Index(val)
        Next

    End Sub

#End Region

#Region "Members"
    Protected m_RootName As String
    Protected m_RootNameIncrement As Integer
    Private Const s_ClassVersion As Integer = 1

    ' Sorted dictionary for name lookup
    '   Keys are the element names
    '   Item is the index
    Private m_SortedData As SortedDictionary(Of String, Integer)

#End Region

End Class
