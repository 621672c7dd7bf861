CREATE TABLE Sites (
    SiteID INTEGER PRIMARY KEY,
    SiteLocation TEXT NOT NULL
);

CREATE TABLE HostDiscoveryJobs (
    DiscoveryJobID INTEGER PRIMARY KEY,
    JobName TEXT NOT NULL,
    JobDescription TEXT,
    JobType TEXT,
    SiteID INTEGER NOT NULL DEFAULT 0 REFERENCES Sites (SiteID),
    DiscoveryTime TEXT,
    ScheduleType TEXT,
    InProgress BOOLEAN NOT NULL DEFAULT 0,
    DiscoveryTook TEXT,
    SimulationMode BOOLEAN NOT NULL DEFAULT 0,
    Enabled BOOLEAN NOT NULL DEFAULT 1,
    RunNow BOOLEAN NOT NULL DEFAULT 0
);

CREATE TABLE DiscoveryJobPermissions (
    DiscoveryJobID INTEGER NOT NULL REFERENCES HostDiscoveryJobs (DiscoveryJobID),
    UserID TEXT NOT NULL
);

CREATE TABLE FeaturePermissions (
    UserID TEXT NOT NULL,
    Feature TEXT NOT NULL
);

CREATE TABLE GridSettings (
    UserID TEXT NOT NULL,
    GridName TEXT NOT NULL,
    ScreenResolution TEXT NOT NULL,
    Value TEXT NOT NULL,
    PRIMARY KEY (UserID, GridName, ScreenResolution)
);
