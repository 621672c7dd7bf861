Namespace Passwordstate

    ' A grid's page size, saved for each user, grid and screen resolution: a number is the page size, "0" turns paging off.
    Public Class GridSetting

        Public Shared Sub LoadGridSettings(ByVal gridName As String, ByVal screenResolution As String, ByVal grid As RadGrid)
            Dim table = Query("SELECT Value FROM GridSettings WHERE UserID = @p0 AND GridName = @p1 AND ScreenResolution = @p2", UserID(), gridName, screenResolution & "")
            If table.Rows.Count = 0 Then Return
            If table.Rows(0)("Value") = "0" Then grid.AllowPaging = False Else grid.PageSize = table.Rows(0)("Value")
        End Sub

        Public Shared Sub SaveGridSettings(ByVal gridName As String, ByVal screenResolution As String, ByVal grid As RadGrid, ByVal value As String)
            Query("INSERT OR REPLACE INTO GridSettings (UserID, GridName, ScreenResolution, Value) VALUES (@p0, @p1, @p2, @p3)", UserID(), gridName, screenResolution & "", value)
        End Sub

    End Class

End Namespace
