Namespace Passwordstate

    Public Class DiscoveryJob

        ' All host discovery jobs whose name contains the filter, with their site and the number of permissions that
        ' the signed-in user holds on each.
        Public Shared Function QueryHostsDiscoveryJobs(ByVal filter As String) As DataTable
            Return Query("SELECT j.*, s.SiteLocation, (SELECT COUNT(*) FROM DiscoveryJobPermissions p WHERE p.DiscoveryJobID = j.DiscoveryJobID AND p.UserID = @p0) AS PermissionCount " &
                         "FROM HostDiscoveryJobs j LEFT JOIN Sites s ON s.SiteID = j.SiteID WHERE instr(j.JobName, @p1) > 0 ORDER BY j.JobName", UserID(), filter)
        End Function

        ' Marks the job to be run now; the discovery service (site 0) or the site's agent reads the mark and runs it.
        Public Shared Sub RunDiscoveryJobNow(ByVal discoveryJobID As String, ByVal siteID As String)
            Query("UPDATE HostDiscoveryJobs SET RunNow = 1 WHERE DiscoveryJobID = @p0 AND SiteID = @p1", discoveryJobID, siteID)
        End Sub

        ' Sets Enabled to the opposite of the value passed.
        Public Shared Sub ToggleDiscoveryJob(ByVal discoveryJobID As String, ByVal jobName As String, ByVal enabled As String)
            Query("UPDATE HostDiscoveryJobs SET Enabled = @p1 WHERE DiscoveryJobID = @p0", discoveryJobID, Not CBool(enabled))
        End Sub

        Public Shared Sub DeleteDiscoveryJob(ByVal discoveryJobID As String, ByVal jobName As String)
            Query("DELETE FROM DiscoveryJobPermissions WHERE DiscoveryJobID = @p0; DELETE FROM HostDiscoveryJobs WHERE DiscoveryJobID = @p0", discoveryJobID)
        End Sub

    End Class

End Namespace
