''' <summary>
''' Declares interfaces for defining types, type hierarchies and members; each method returns
''' Boolean.
''' </summary>
Public Interface IDefinableType
    Function DefineType() As Boolean
    Function DefineTypeHierarchy() As Boolean
End Interface

Public Interface IDefinableMember
    Function DefineMember() As Boolean
End Interface
