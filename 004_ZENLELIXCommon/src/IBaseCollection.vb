' Contracts for collections of model objects: a base interface for an indexed, sized collection
' that can be cleared, cloned and initialized, and a named variant that adds lookup by name,
' default naming and duplicate checks. The named interface inherits the base one, so any
' implementation must provide both sets of members.
Option Strict On
Option Explicit On
Public Interface IBaseCollection
    Sub Initialize()
    Sub InitializeFrom(ByVal value As cModelBase)
    Function Clone() As cModelBase
    ReadOnly Property ItemType() As String
    ReadOnly Property Count() As Integer
    Property Capacity() As Integer
    Property FormCaption() As String

    Default Property Item(ByVal n As Integer) As cModelBase
    Function Add(ByVal value As cModelBase) As Integer
    ''' <summary>
    ''' The ByRef array lets an implementation hand a new array back to the caller.
    ''' </summary>
    Sub Clean(ByRef newPointers() As Integer)
    Sub Clear()

End Interface


Friend Interface INamedCollection
    Inherits IBaseCollection
    ''' <summary>
    ''' Redeclares the default indexer with the cModelNamed type, so callers using this interface
    ''' get named items without a cast.
    ''' </summary>
    Default Property Item(ByVal n As Integer) As cModelNamed
    Function GetDefaultName(Optional ByVal RootName As String = "") As String
    Function IsDuplicateName(ByVal NewName As String, Optional ByVal CurrentIndex As Integer = -1,
            Optional ByVal SkipMessage As Boolean = False) As Boolean
    Function GetIndex(ByVal name As String) As Integer

End Interface
