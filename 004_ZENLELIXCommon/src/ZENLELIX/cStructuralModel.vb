' Holds a model's file name, its database units, the current display unit set, a collection of
' saved display unit sets, and an undo stack. InitializeMeFrom either copies the four unit and
' name members from another cStructuralModel or builds empty ones. It then points the three unit
' objects at this model and always starts a fresh undoer. Read and Write stream the members after
' the base class's members, in one fixed order. SaveCurrentDisplayUnitSet snapshots the current
' set into the collection, either at a chosen slot or at the end.
Imports ZENLELIX.Common
Imports Cc = ZENLELIX.Common
Namespace Global.ZENLELIX
Public Class cStructuralModel
    Inherits _
         Cc.cModelNamed

#Region "Common Constructors"

    ' AAAAAAAAAAAAAAAAAAA  !!!!!!!!!!!!!!!!!!!!!!
    '  Make sure to update InitializeMeFrom() after
    '  adding data members to this class!
    '                     - *** -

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

#Region "* New(ByVal value As cModel): Deep copy "

    ''' <summary>
    ''' Copy constructor used by Clone. InitializeMeFrom builds new unit objects from value's
    ''' through their copy constructors. A value of Nothing gives the same empty members as a new
    ''' model.
    ''' </summary>
    Public Sub New(ByVal value As cStructuralModel)

        MyBase.New(False)
        InitializeMeFrom(value)

    End Sub

#End Region

#Region "* Clone() : Deep copy "

    Public Overrides Function Clone() As Cc.cModelBase

        ' Returns a separate instance built by the copy constructor. Undo history does not carry
        ' over, because InitializeMeFrom always creates a new undoer.
        Return New cStructuralModel(Me)

    End Function

#End Region

#Region "* InitializeMeFrom(ByVal value As Model) "

    ''' <summary>
    ''' Runs the base copy first. It then copies from a cStructuralModel, or resets to an empty file
    ''' name and new unit objects when value is Nothing or some other cModelBase.
    ''' </summary>
    Protected Overrides Sub InitializeMeFrom(ByVal value As ZENLELIX.Common.cModelBase)

        ' Call base classes InitializeMeFrom first.
        MyBase.InitializeMeFrom(value)

        Dim IsNew As Boolean = True
        If Not value Is Nothing Then
            Dim Model = TryCast(value, cStructuralModel)
            If Not Model Is Nothing Then

                ' Deep copy of objects.
                IsNew = False

                ' Always copy the value types.
                m_FileName = Model.m_FileName

                ' Deep copy of units.
                m_DatabaseUnits = New Cc.cUnits(Model.m_DatabaseUnits)

                ' Display Units
                m_CurrentDisplayUnitSet _
                    = New Cc.cDisplayUnitSet(Model.m_CurrentDisplayUnitSet)

                ' A new collection object is built from the source's collection rather than
                ' shared, so Add or Clear on this model's collection does not act on the source's
                ' collection object.
                m_DisplayUnitSets _
                    = New Cc.cDisplayUnitSetCollection(Model.m_DisplayUnitSets)

            End If
        End If

        ' Initialize all value type data members and
        '  construct new objects.
        If IsNew Then

            m_FileName = ""

            ' Create new unit info
            m_DatabaseUnits = New Cc.cUnits
            m_CurrentDisplayUnitSet = New Cc.cDisplayUnitSet
            m_DisplayUnitSets = New Cc.cDisplayUnitSetCollection

        End If

        ' Runs after either branch, so the freshly created unit objects always point back at this
        ' model.
        m_DatabaseUnits.Container = Me
        m_CurrentDisplayUnitSet.Container = Me
        m_DisplayUnitSets.Container = Me


        ' The Undoer is not the invention of the user.
        '  In other words, the current instantation of undoer
        '  is not a candidate for copy;
        '  So set the default state no matter the input.
        m_Undoer = New Cc.cUndoer

    End Sub

#End Region

#End Region


#Region " Model Name "

    Public Property _
        FileName() As String
        Get
            Return m_FileName
        End Get
        Set(ByVal value As String)
            m_FileName = value
        End Set
    End Property
    Private m_FileName As String

#End Region

#Region " Default Units "

    ' Database Unit
    Public Property _
        DatabaseUnits() As Cc.cUnits
        Get
            Return m_DatabaseUnits
        End Get
        Set(ByVal value As Cc.cUnits)
            m_DatabaseUnits = value
            ' Called only after the new units are stored. The display unit set setters do not call
            ' it.
            Cc.cDisplayUnit.UpdateAllDisplayUnitConversionFactors()

        End Set
    End Property
    Private m_DatabaseUnits As Cc.cUnits

#End Region

#Region " NumberDisplayUnitSets "

    ' Number of the Display Unit Sets
    Public ReadOnly Property _
        NumberDisplayUnitSets() As Integer
        Get
            Return m_DisplayUnitSets.Count
        End Get
    End Property

#End Region

#Region " CurrentDisplayUnitSet "

    ' Current Display Unit Set
    Public Property _
        CurrentDisplayUnitSet() As Cc.cDisplayUnitSet
        Get
            Return m_CurrentDisplayUnitSet
        End Get
        Set(ByVal value As Cc.cDisplayUnitSet)
            m_CurrentDisplayUnitSet = value
        End Set
    End Property
    Private m_CurrentDisplayUnitSet As Cc.cDisplayUnitSet

#End Region

#Region " DisplayUnitSets "

    ' Display Unit Sets
    Public Property _
        DisplayUnitSets() As Cc.cDisplayUnitSetCollection
        Get
            Return m_DisplayUnitSets
        End Get
        Set(ByVal value As Cc.cDisplayUnitSetCollection)
            m_DisplayUnitSets = value
        End Set
    End Property
    Private m_DisplayUnitSets As Cc.cDisplayUnitSetCollection

#End Region

#Region " Undo "

    ''' <summary>
    ''' Every undo member forwards to m_Undoer. m_Undoer is replaced on each construction and copy
    ''' and is left out of Read and Write, so undo history lasts only for this instance.
    ''' </summary>
    Public Function _
        StartNextUndo _
        (ByVal name As String) _
      As Cc.cUndoGroup
        Return m_Undoer.StartNextUndo(name)
    End Function

    Public Sub _
        Redo()

        m_Undoer.Redo()

    End Sub

    Public Sub _
        Undo()

        ' Undo the next group of tasks.

        m_Undoer.Undo()

    End Sub

    Public Sub _
        UndoForm()

        ' Undo the form on top of the stack.
        m_Undoer.UndoForm()

    End Sub

    Public Sub _
        KillUndo()

        m_Undoer.KillUndo()

    End Sub

    ''' <summary>
    ''' name is ByRef, so any value the undoer assigns to it reaches the caller.
    ''' </summary>
    Public Function _
        CanUndo(ByRef name As String) As Boolean

        Return m_Undoer.CanUndo(name)

    End Function

    Public Function _
        CanRedo(ByRef name As String) As Boolean

        Return m_Undoer.CanRedo(name)

    End Function

    Private m_Undoer As Cc.cUndoer


#End Region

#Region "IStreamWriteRead"

#Region "Members"
    Private Const s_ClassVersion As Integer = 1
#End Region

#Region "Read"

    Public Overrides Sub _
        Read(ByVal stream As Cc.IStreamRead)

        If stream Is Nothing Then
            Throw New Cc.cException(Cc.cException.eType.NullPointer)
        End If

        With stream

            Const MethodName As String = "Read"
            .ReadStart()

            Dim ReadVersion As Integer
            .Read("s_ClassVersion", ReadVersion)
            ' Only version 1 is accepted. Larger numbers throw here, and any other value, such as
            ' 0, throws in the Else branch.
            If ReadVersion > s_ClassVersion Then
                Throw New Cc.cException(Cc.cException.eType.UnknownVersion)
            End If

            ' Version 1 members
            If ReadVersion = 1 Then

                ' The read order must match Write exactly: base members, file name, database
                ' units, current set, then the set collection.
                MyBase.Read(stream)

                .Read("m_FileName", m_FileName)
                .Read(Of Cc.cUnits)("m_DatabaseUnits", m_DatabaseUnits)
                .Read(Of Cc.cDisplayUnitSet)("m_CurrentDisplayUnitSet", m_CurrentDisplayUnitSet)
                .Read(Of Cc.cDisplayUnitSetCollection)("m_DisplayUnitSets", m_DisplayUnitSets)

            Else
                Throw New Cc.cException(Cc.cException.eType.UnknownVersion)
            End If

            .ReadEnd()

        End With

    End Sub

#End Region

#Region "Write"

    Public Overrides Sub _
        Write(ByVal stream As Cc.IStreamWrite)

        If stream Is Nothing Then
            Throw New Cc.cException(Cc.cException.eType.NullPointer)
        End If

        With stream

            Const MethodName As String = "Write"
            .WriteStart(Me.GetType.ToString())

            ' Version 1 members
            .Write("s_ClassVersion", s_ClassVersion)
            MyBase.Write(stream)

            .Write("m_FileName", m_FileName)

            ' Database Units
            .Write("m_DatabaseUnits", m_DatabaseUnits)

            ' Current Display Unit Set
            .Write("m_CurrentDisplayUnitSet", m_CurrentDisplayUnitSet)

            ' Display Unit Sets
            .Write("m_DisplayUnitSets", m_DisplayUnitSets)

            .WriteEnd()

        End With

    End Sub

#End Region

#End Region


#Region "Display Unit Sets"

    ''' <summary>
    ''' Saves a copy of the current display set, marked Alive and given name. If IndexToOverwrite is
    ''' between 0 and Count - 1, that slot is replaced and the index returned; otherwise the copy is
    ''' appended and Add's result returned. With the default 0 and three saved sets, slot 0 is
    ''' overwritten. With an empty collection, 0 &lt;= -1 fails and the copy is appended. Pass -1 to
    ''' always append.
    ''' </summary>
    Public Function _
        SaveCurrentDisplayUnitSet _
        (ByVal name As String, _
         Optional ByVal IndexToOverwrite As Integer = 0) As Integer

        Dim DUSet As New Cc.cDisplayUnitSet(m_CurrentDisplayUnitSet)
        DUSet.Alive = True

        ' Name the Display UnitSet.
        DUSet.Name = name

        If IndexToOverwrite >= 0 And IndexToOverwrite <= m_DisplayUnitSets.Count - 1 Then
            Me.DisplayUnitSets(IndexToOverwrite) = DUSet
            Return IndexToOverwrite
        Else
            ' Add it as the last entry in the collection.
            Return Me.DisplayUnitSets.Add(DUSet)
        End If

    End Function

    Public Sub _
        ClearDisplayUnitSets()

        m_DisplayUnitSets.Clear()

    End Sub

#End Region

    ''' <summary>
    ''' Clears only the saved display unit sets; the file name, database units, current set and undo
    ''' history stay as they are.
    ''' </summary>
    Public Sub Clear()
        ClearDisplayUnitSets()
    End Sub

End Class
End Namespace
