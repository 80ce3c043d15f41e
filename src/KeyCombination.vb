''' <summary>
''' Declares an empty type whose only use shown is LinkNode.HotKey.
''' </summary>
Public Class KeyCombination

End Class
