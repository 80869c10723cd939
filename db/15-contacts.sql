-- Part: contacts and the organisation: Company, BusinessUnit, Site, Organization, Department,
-- Contact, and the record tabs these pages share (JournalEntry, Association, PreDefinedAttribute), the
-- columns the contact pages read from the related work tables, and IncidentWorkLog (EMailContact).
-- Re-runnable: CREATE TABLE IF NOT EXISTS with the key, then ADD COLUMN IF NOT EXISTS.

ALTER TABLE Company ADD COLUMN IF NOT EXISTS StreetAddress varchar(255), ADD COLUMN IF NOT EXISTS City varchar(255), ADD COLUMN IF NOT EXISTS StateProv varchar(255), ADD COLUMN IF NOT EXISTS Country varchar(255), ADD COLUMN IF NOT EXISTS PCode varchar(255), ADD COLUMN IF NOT EXISTS WebSite varchar(255), ADD COLUMN IF NOT EXISTS Phone varchar(255), ADD COLUMN IF NOT EXISTS Fax varchar(255), ADD COLUMN IF NOT EXISTS Status varchar(255), ADD COLUMN IF NOT EXISTS Category varchar(255), ADD COLUMN IF NOT EXISTS Connectivity varchar(255), ADD COLUMN IF NOT EXISTS Vendor varchar(255), ADD COLUMN IF NOT EXISTS SLAName varchar(255), ADD COLUMN IF NOT EXISTS ShortName varchar(255), ADD COLUMN IF NOT EXISTS Submitter varchar(255), ADD COLUMN IF NOT EXISTS LastModifiedBy varchar(255), ADD COLUMN IF NOT EXISTS Comments text, ADD COLUMN IF NOT EXISTS StartDate timestamp, ADD COLUMN IF NOT EXISTS EndDate timestamp, ADD COLUMN IF NOT EXISTS RenewalDate timestamp, ADD COLUMN IF NOT EXISTS ExpiryDate timestamp, ADD COLUMN IF NOT EXISTS CreateDate timestamp, ADD COLUMN IF NOT EXISTS LastModifiedDate timestamp;

ALTER TABLE BusinessUnit ADD COLUMN IF NOT EXISTS StreetAddress varchar(255), ADD COLUMN IF NOT EXISTS City varchar(255), ADD COLUMN IF NOT EXISTS StateProv varchar(255), ADD COLUMN IF NOT EXISTS Country varchar(255), ADD COLUMN IF NOT EXISTS PCode varchar(255), ADD COLUMN IF NOT EXISTS WebSite varchar(255), ADD COLUMN IF NOT EXISTS Phone varchar(255), ADD COLUMN IF NOT EXISTS Fax varchar(255), ADD COLUMN IF NOT EXISTS Status varchar(255), ADD COLUMN IF NOT EXISTS Category varchar(255), ADD COLUMN IF NOT EXISTS Connectivity varchar(255), ADD COLUMN IF NOT EXISTS Vendor varchar(255), ADD COLUMN IF NOT EXISTS SLAName varchar(255), ADD COLUMN IF NOT EXISTS ShortName varchar(255), ADD COLUMN IF NOT EXISTS Submitter varchar(255), ADD COLUMN IF NOT EXISTS LastModifiedBy varchar(255), ADD COLUMN IF NOT EXISTS Comments text, ADD COLUMN IF NOT EXISTS StartDate timestamp, ADD COLUMN IF NOT EXISTS EndDate timestamp, ADD COLUMN IF NOT EXISTS RenewalDate timestamp, ADD COLUMN IF NOT EXISTS ExpiryDate timestamp, ADD COLUMN IF NOT EXISTS CreateDate timestamp, ADD COLUMN IF NOT EXISTS LastModifiedDate timestamp;

ALTER TABLE Site ADD COLUMN IF NOT EXISTS StreetAddress varchar(255), ADD COLUMN IF NOT EXISTS City varchar(255), ADD COLUMN IF NOT EXISTS StateProv varchar(255), ADD COLUMN IF NOT EXISTS Country varchar(255), ADD COLUMN IF NOT EXISTS PCode varchar(255), ADD COLUMN IF NOT EXISTS WebSite varchar(255), ADD COLUMN IF NOT EXISTS Phone varchar(255), ADD COLUMN IF NOT EXISTS Fax varchar(255), ADD COLUMN IF NOT EXISTS Status varchar(255), ADD COLUMN IF NOT EXISTS Category varchar(255), ADD COLUMN IF NOT EXISTS Connectivity varchar(255), ADD COLUMN IF NOT EXISTS Vendor varchar(255), ADD COLUMN IF NOT EXISTS SLAName varchar(255), ADD COLUMN IF NOT EXISTS ShortName varchar(255), ADD COLUMN IF NOT EXISTS Submitter varchar(255), ADD COLUMN IF NOT EXISTS LastModifiedBy varchar(255), ADD COLUMN IF NOT EXISTS Comments text, ADD COLUMN IF NOT EXISTS StartDate timestamp, ADD COLUMN IF NOT EXISTS EndDate timestamp, ADD COLUMN IF NOT EXISTS RenewalDate timestamp, ADD COLUMN IF NOT EXISTS ExpiryDate timestamp, ADD COLUMN IF NOT EXISTS CreateDate timestamp, ADD COLUMN IF NOT EXISTS LastModifiedDate timestamp;

ALTER TABLE Organization ADD COLUMN IF NOT EXISTS StreetAddress varchar(255), ADD COLUMN IF NOT EXISTS City varchar(255), ADD COLUMN IF NOT EXISTS StateProv varchar(255), ADD COLUMN IF NOT EXISTS Country varchar(255), ADD COLUMN IF NOT EXISTS PCode varchar(255), ADD COLUMN IF NOT EXISTS WebSite varchar(255), ADD COLUMN IF NOT EXISTS Phone varchar(255), ADD COLUMN IF NOT EXISTS Fax varchar(255), ADD COLUMN IF NOT EXISTS Status varchar(255), ADD COLUMN IF NOT EXISTS Category varchar(255), ADD COLUMN IF NOT EXISTS Connectivity varchar(255), ADD COLUMN IF NOT EXISTS Vendor varchar(255), ADD COLUMN IF NOT EXISTS SLAName varchar(255), ADD COLUMN IF NOT EXISTS ShortName varchar(255), ADD COLUMN IF NOT EXISTS Submitter varchar(255), ADD COLUMN IF NOT EXISTS LastModifiedBy varchar(255), ADD COLUMN IF NOT EXISTS Comments text, ADD COLUMN IF NOT EXISTS StartDate timestamp, ADD COLUMN IF NOT EXISTS EndDate timestamp, ADD COLUMN IF NOT EXISTS RenewalDate timestamp, ADD COLUMN IF NOT EXISTS ExpiryDate timestamp, ADD COLUMN IF NOT EXISTS CreateDate timestamp, ADD COLUMN IF NOT EXISTS LastModifiedDate timestamp;

ALTER TABLE Department ADD COLUMN IF NOT EXISTS StreetAddress varchar(255), ADD COLUMN IF NOT EXISTS City varchar(255), ADD COLUMN IF NOT EXISTS StateProv varchar(255), ADD COLUMN IF NOT EXISTS Country varchar(255), ADD COLUMN IF NOT EXISTS PCode varchar(255), ADD COLUMN IF NOT EXISTS WebSite varchar(255), ADD COLUMN IF NOT EXISTS Phone varchar(255), ADD COLUMN IF NOT EXISTS Fax varchar(255), ADD COLUMN IF NOT EXISTS Status varchar(255), ADD COLUMN IF NOT EXISTS Category varchar(255), ADD COLUMN IF NOT EXISTS Connectivity varchar(255), ADD COLUMN IF NOT EXISTS Vendor varchar(255), ADD COLUMN IF NOT EXISTS SLAName varchar(255), ADD COLUMN IF NOT EXISTS ShortName varchar(255), ADD COLUMN IF NOT EXISTS Submitter varchar(255), ADD COLUMN IF NOT EXISTS LastModifiedBy varchar(255), ADD COLUMN IF NOT EXISTS Comments text, ADD COLUMN IF NOT EXISTS StartDate timestamp, ADD COLUMN IF NOT EXISTS EndDate timestamp, ADD COLUMN IF NOT EXISTS RenewalDate timestamp, ADD COLUMN IF NOT EXISTS ExpiryDate timestamp, ADD COLUMN IF NOT EXISTS CreateDate timestamp, ADD COLUMN IF NOT EXISTS LastModifiedDate timestamp;

ALTER TABLE Contact ADD COLUMN IF NOT EXISTS Title varchar(255), ADD COLUMN IF NOT EXISTS Role varchar(255), ADD COLUMN IF NOT EXISTS Pager varchar(100), ADD COLUMN IF NOT EXISTS Workstation varchar(255), ADD COLUMN IF NOT EXISTS CompanyID integer, ADD COLUMN IF NOT EXISTS BusinessUnitID integer, ADD COLUMN IF NOT EXISTS BusinessUnitName varchar(255), ADD COLUMN IF NOT EXISTS SiteID integer, ADD COLUMN IF NOT EXISTS SiteName varchar(255), ADD COLUMN IF NOT EXISTS OrganizationID integer, ADD COLUMN IF NOT EXISTS OrganizationName varchar(255), ADD COLUMN IF NOT EXISTS DepartmentID integer, ADD COLUMN IF NOT EXISTS DepartmentName varchar(255), ADD COLUMN IF NOT EXISTS StreetAddress varchar(255), ADD COLUMN IF NOT EXISTS City varchar(255), ADD COLUMN IF NOT EXISTS StateProv varchar(255), ADD COLUMN IF NOT EXISTS Country varchar(255), ADD COLUMN IF NOT EXISTS PCode varchar(255), ADD COLUMN IF NOT EXISTS Fax varchar(255), ADD COLUMN IF NOT EXISTS Status varchar(255), ADD COLUMN IF NOT EXISTS SLAName varchar(255), ADD COLUMN IF NOT EXISTS Submitter varchar(255), ADD COLUMN IF NOT EXISTS LastModifiedBy varchar(255), ADD COLUMN IF NOT EXISTS Comments text, ADD COLUMN IF NOT EXISTS StartDate timestamp, ADD COLUMN IF NOT EXISTS EndDate timestamp, ADD COLUMN IF NOT EXISTS RenewalDate timestamp, ADD COLUMN IF NOT EXISTS ExpiryDate timestamp, ADD COLUMN IF NOT EXISTS CreateDate timestamp, ADD COLUMN IF NOT EXISTS LastModifiedDate timestamp;

-- Record tabs the organisation and contact pages share.
CREATE TABLE IF NOT EXISTS JournalEntry (JournalEntryID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY);
ALTER TABLE JournalEntry ADD COLUMN IF NOT EXISTS EAModule varchar(100), ADD COLUMN IF NOT EXISTS EAModuleID integer,
    ADD COLUMN IF NOT EXISTS JournalEntry text, ADD COLUMN IF NOT EXISTS JournalEntryDate timestamp,
    ADD COLUMN IF NOT EXISTS Agent varchar(100), ADD COLUMN IF NOT EXISTS Submitter varchar(100),
    ADD COLUMN IF NOT EXISTS CreateDate timestamp, ADD COLUMN IF NOT EXISTS LastModifiedBy varchar(100),
    ADD COLUMN IF NOT EXISTS LastModifiedDate timestamp;

CREATE TABLE IF NOT EXISTS Association (AssociationID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY);
ALTER TABLE Association ADD COLUMN IF NOT EXISTS EAModule varchar(100), ADD COLUMN IF NOT EXISTS EAModuleID integer,
    ADD COLUMN IF NOT EXISTS AssociatedEAModule varchar(100), ADD COLUMN IF NOT EXISTS AssociatedEAModuleID integer,
    ADD COLUMN IF NOT EXISTS PrimaryAssociationType varchar(255), ADD COLUMN IF NOT EXISTS SecondaryAssociationType varchar(255),
    ADD COLUMN IF NOT EXISTS Status varchar(100);

CREATE TABLE IF NOT EXISTS PreDefinedAttribute (PreDefinedAttributeID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY);
ALTER TABLE PreDefinedAttribute ADD COLUMN IF NOT EXISTS EAModule varchar(100), ADD COLUMN IF NOT EXISTS AttributeName varchar(255),
    ADD COLUMN IF NOT EXISTS AttributeValue varchar(255);

ALTER TABLE Attribute ADD COLUMN IF NOT EXISTS LastModifiedBy varchar(100), ADD COLUMN IF NOT EXISTS LastModifiedDate timestamp;

-- The related-record grids of the organisation and contact pages read these columns.
CREATE TABLE IF NOT EXISTS Project (ProjectID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY);
ALTER TABLE Project ADD COLUMN IF NOT EXISTS Comments text, ADD COLUMN IF NOT EXISTS CompanyName varchar(255),
    ADD COLUMN IF NOT EXISTS SiteName varchar(255), ADD COLUMN IF NOT EXISTS OrganizationName varchar(255),
    ADD COLUMN IF NOT EXISTS Manager varchar(100), ADD COLUMN IF NOT EXISTS Owner varchar(100),
    ADD COLUMN IF NOT EXISTS Priority integer, ADD COLUMN IF NOT EXISTS Status varchar(50);
CREATE TABLE IF NOT EXISTS Asset (AssetID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY);
ALTER TABLE Asset ADD COLUMN IF NOT EXISTS Asset varchar(255), ADD COLUMN IF NOT EXISTS Comments text,
    ADD COLUMN IF NOT EXISTS Company varchar(255), ADD COLUMN IF NOT EXISTS Site varchar(255),
    ADD COLUMN IF NOT EXISTS Organization varchar(255), ADD COLUMN IF NOT EXISTS Location varchar(255),
    ADD COLUMN IF NOT EXISTS Owner varchar(100);
ALTER TABLE Categorizations ADD COLUMN IF NOT EXISTS FirstName varchar(100), ADD COLUMN IF NOT EXISTS Site varchar(255),
    ADD COLUMN IF NOT EXISTS Organization varchar(255);

-- E-mail to a contact writes a work-log entry on the incident.
ALTER TABLE IncidentWorkLog
    ADD COLUMN IF NOT EXISTS Comments text,
    ADD COLUMN IF NOT EXISTS HoursWorked numeric,
    ADD COLUMN IF NOT EXISTS Agent varchar(100),
    ADD COLUMN IF NOT EXISTS CreateDate timestamp,
    ADD COLUMN IF NOT EXISTS Submitter varchar(100),
    ADD COLUMN IF NOT EXISTS LastModifiedBy varchar(100),
    ADD COLUMN IF NOT EXISTS LastModifiedDate timestamp;

-- The state list of the address fields.
INSERT INTO States (State, ShortName)
SELECT v.s, v.n FROM (VALUES ('Alberta', 'AB'), ('British Columbia', 'BC'), ('California', 'CA'), ('New York', 'NY'),
    ('Ontario', 'ON'), ('Quebec', 'QC'), ('Texas', 'TX'), ('Washington', 'WA')) AS v(s, n)
WHERE NOT EXISTS (SELECT 1 FROM States WHERE State = v.s);
