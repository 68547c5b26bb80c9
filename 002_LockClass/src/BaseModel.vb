''' <summary>
''' Empty abstract base type with no members, so it can only be inherited, never instantiated
''' directly.
''' </summary>
Friend MustInherit Class BaseModel

End Class
