' Options of a list, each a cell of a row (the links of a record) or a link of the page
' (the export options)
Public Class cListOptions
    Public Items As New List(Of cListOption)
    Public Tag As String = "td"

    Public Function Add(ByVal name As String) As cListOption
        Dim item As New cListOption With {.Name = name}
        Items.Add(item)
        Return item
    End Function

    Public Function GetItem(ByVal name As String) As cListOption
        For Each item As cListOption In Items
            If item.Name = name Then Return item
        Next
        Return Nothing
    End Function

    ' Writes the visible items of the part ("header" or "body") on the side given (all without one)
    Public Sub Render(ByVal part As String, Optional ByVal pos As String = "")
        For Each item As cListOption In Items
            If item.Visible AndAlso (pos = "" OrElse item.OnLeft = (pos = "left")) Then
                AspNetMaker9_Travel_System_Centralized.ew_Write("<" & Tag & ">" & If(part = "header", item.Header, item.Body) & "</" & Tag & ">")
            End If
        Next
    End Sub
End Class

Public Class cListOption
    Public Name As String
    Public Visible As Boolean = True
    Public OnLeft As Boolean = False
    Public Header As String = ""
    Public Body As String = ""
End Class
