Namespace Passwordstate

    Public Class FeaturePermission

        ' The features granted to the signed-in user, one a row in the column Feature.
        Public Shared Function QueryAllFeaturesAccess() As DataTable
            Return Query("SELECT Feature FROM FeaturePermissions WHERE UserID = @p0", UserID())
        End Function

    End Class

End Namespace
