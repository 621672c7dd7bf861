DELETE FROM Sites;
DELETE FROM HostDiscoveryJobs;
DELETE FROM DiscoveryJobPermissions;
DELETE FROM FeaturePermissions;
DELETE FROM GridSettings;
INSERT INTO Sites (SiteID, SiteLocation) VALUES (0, 'Internal'), (1, 'Branch Office');
INSERT INTO HostDiscoveryJobs (DiscoveryJobID, JobName, JobDescription, JobType, SiteID, DiscoveryTime, ScheduleType, InProgress, DiscoveryTook, SimulationMode, Enabled) VALUES
    (1, 'Windows Servers', 'Servers OU', 'Active Directory', 0, '02:00', 'Daily', 0, '00:01:12', 0, 1),
    (2, 'Linux Hosts', 'Hosts in DNS', 'Active Directory', 1, '03:00', 'Weekly', 1, '00:00:40', 1, 0),
    (3, 'Workstations', 'Workstations OU', 'Active Directory', 0, '04:00', 'Monthly', 0, '', 0, 1);
INSERT INTO DiscoveryJobPermissions (DiscoveryJobID, UserID) VALUES (1, 'admin'), (2, 'admin');
INSERT INTO FeaturePermissions (UserID, Feature) VALUES ('admin', 'Host Permissions');
