-- Stand-in for the table `data` that the weather station's logger writes (the logger is not part of
-- MinimaxiBis): only the columns that Litdb, TestData and the H_minmax lookups read.
-- Probe values are DECIMAL so that the lookups `soilNtemperature = 'VN(value)'` find the reading.
CREATE TABLE IF NOT EXISTS data (
  tstamp BIGINT NOT NULL PRIMARY KEY,   -- Unix seconds
  recdatetz BIGINT NOT NULL,            -- yyyymmddhhmm, local time
  amj CHAR(8) NOT NULL,                 -- yyyymmdd, local time
  soil1temperature DECIMAL(5,1), soil2temperature DECIMAL(5,1),
  soil3temperature DECIMAL(5,1), soil4temperature DECIMAL(5,1),
  soil1moisture DECIMAL(5,1), soil2moisture DECIMAL(5,1),
  soil3moisture DECIMAL(5,1), soil4moisture DECIMAL(5,1),
  KEY amj (amj)
);
