-- .Biz database upgrade from v1.0 to v1.1 (PostgreSQL schema of this repository).
-- One statement a line; the Upgrade page runs each line in turn after "Are you sure?".
ALTER TABLE EAConfiguration ADD COLUMN IF NOT EXISTS LicenseCount integer
ALTER TABLE EAModule ADD COLUMN IF NOT EXISTS RecordlockMessage varchar(500)
ALTER TABLE EAModule ADD COLUMN IF NOT EXISTS StatusTransition varchar(50)
UPDATE EAConfiguration SET Version = '1.1' WHERE ConfigurationID = 1
