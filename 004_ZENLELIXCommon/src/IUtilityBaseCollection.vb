''' <summary>
''' Contracts for collections of utility objects, parallel to the model collection interfaces but
''' typed on cUtilityBase and cUtilityNamed and without Clean. The named variant inherits the base
''' one, redeclares the default indexer with the named type, and adds name lookup, default naming
''' and duplicate-name checks.
''' </summary>
Public Interface IUtilityBaseCollection

    Sub Initialize()
    Sub InitializeFrom(ByVal value As cUtilityBase)
    Function Clone() As cUtilityBase
    ReadOnly Property ItemType() As String
    ReadOnly Property Count() As Integer
    Property Capacity() As Integer
    Property FormCaption() As String

    Default Property Item(ByVal n As Integer) As cUtilityBase
    Function Add(ByVal value As cUtilityBase) As Integer

    Sub Clear()

End Interface


Public Interface IUtilityNamedCollection
    Inherits IUtilityBaseCollection
    Default Property Item(ByVal n As Integer) As cUtilityNamed
    Function GetDefaultName(Optional ByVal RootName As String = "") As String
    Function IsDuplicateName(ByVal NewName As String, Optional ByVal CurrentIndex As Integer = -1, Optional ByVal SkipMessage As Boolean = False) As Boolean
    Function GetIndex(ByVal name As String) As Integer

End Interface
