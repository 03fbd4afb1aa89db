''' <summary>
''' Declares an empty class that adds no members, fields or behavior.
''' </summary>
Class DelegateUnresolvedType
End Class
