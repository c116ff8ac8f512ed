' Groups a dimension ID with two string-list containers, each starting with an empty list and a
' Nothing extra value, so items can be added without null checks.
#Region "Imports"
#End Region
Friend Class DimError
    Property ID As String
    Property Doubles As New ClsDoubles With {.ExtraValue = Nothing, .Items = New List(Of String)}

    Property Strings As New ClsStrings With {.ExtraValue = Nothing, .Items = New List(Of String)}

End Class
Friend Class ClsDoubles
    Property ExtraValue As String
    Property Items As List(Of String)
End Class

Friend Class ClsStrings
    Property ExtraValue As String
    Property Items As List(Of String)

End Class
