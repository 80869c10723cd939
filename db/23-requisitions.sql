-- Requisitions: the columns the requisition pages read and write beyond db/01-core.sql's
-- Requisition, and the worklog, approval, association, attachment and purchase-order columns they use.
-- Re-runnable.

ALTER TABLE Requisition
    ADD COLUMN IF NOT EXISTS Sequence varchar(50),
    ADD COLUMN IF NOT EXISTS Impact varchar(100),
    ADD COLUMN IF NOT EXISTS Urgency varchar(100),
    ADD COLUMN IF NOT EXISTS Manager varchar(100),
    ADD COLUMN IF NOT EXISTS Ticket varchar(100),
    ADD COLUMN IF NOT EXISTS ServiceType varchar(100),
    ADD COLUMN IF NOT EXISTS RequisitionAssetID varchar(50),
    ADD COLUMN IF NOT EXISTS AssignedDate timestamp,
    ADD COLUMN IF NOT EXISTS CompletionDate timestamp,
    ADD COLUMN IF NOT EXISTS VendorSLA varchar(255),
    ADD COLUMN IF NOT EXISTS VendorName varchar(255),
    ADD COLUMN IF NOT EXISTS VendorContact varchar(255),
    ADD COLUMN IF NOT EXISTS VendorEmail varchar(255),
    ADD COLUMN IF NOT EXISTS VendorPhone varchar(100);

-- A requester and an organisation chain and a categorisation for requisitions, so that the requisition
-- page's cascades have something to offer on a fresh database.
INSERT INTO Company (CompanyName, Status)
SELECT 'Requisition Supplies', 'Active' WHERE NOT EXISTS (SELECT 1 FROM Company WHERE CompanyName = 'Requisition Supplies');
INSERT INTO BusinessUnit (BusinessUnitName, CompanyName, CompanyID, Status)
SELECT 'Purchasing', 'Requisition Supplies', (SELECT min(CompanyID) FROM Company WHERE CompanyName = 'Requisition Supplies'), 'Active'
WHERE NOT EXISTS (SELECT 1 FROM BusinessUnit WHERE BusinessUnitName = 'Purchasing' AND CompanyName = 'Requisition Supplies');
INSERT INTO Site (SiteName, BusinessUnitName, CompanyName, CompanyID, BusinessUnitID, Status)
SELECT 'Head Office', 'Purchasing', 'Requisition Supplies', b.CompanyID, b.BusinessUnitID, 'Active'
FROM BusinessUnit b WHERE b.BusinessUnitName = 'Purchasing' AND b.CompanyName = 'Requisition Supplies'
  AND NOT EXISTS (SELECT 1 FROM Site WHERE SiteName = 'Head Office' AND BusinessUnitName = 'Purchasing') LIMIT 1;
INSERT INTO Organization (OrganizationName, SiteName, BusinessUnitName, CompanyName, CompanyID, BusinessUnitID, SiteID, Status)
SELECT 'Procurement', s.SiteName, s.BusinessUnitName, s.CompanyName, s.CompanyID, s.BusinessUnitID, s.SiteID, 'Active'
FROM Site s WHERE s.SiteName = 'Head Office' AND s.BusinessUnitName = 'Purchasing'
  AND NOT EXISTS (SELECT 1 FROM Organization WHERE OrganizationName = 'Procurement' AND SiteName = 'Head Office') LIMIT 1;
INSERT INTO Department (DepartmentName, OrganizationName, SiteName, BusinessUnitName, CompanyName, CompanyID, BusinessUnitID, SiteID, OrganizationID, Status)
SELECT 'Buying', o.OrganizationName, o.SiteName, o.BusinessUnitName, o.CompanyName, o.CompanyID, o.BusinessUnitID, o.SiteID, o.OrganizationID, 'Active'
FROM Organization o WHERE o.OrganizationName = 'Procurement' AND o.SiteName = 'Head Office'
  AND NOT EXISTS (SELECT 1 FROM Department WHERE DepartmentName = 'Buying' AND OrganizationName = 'Procurement') LIMIT 1;
INSERT INTO Contact (ContactID, FirstName, LastName, Phone, EMail, CompanyName, BusinessUnitName, SiteName, OrganizationName, DepartmentName, Status)
SELECT 'reqrequester', 'Robin', 'Requester', '555-0142', 'robin.requester@localhost', 'Requisition Supplies', 'Purchasing', 'Head Office', 'Procurement', 'Buying', 'Active'
WHERE NOT EXISTS (SELECT 1 FROM Contact WHERE ContactID = 'reqrequester');
INSERT INTO Categorizations (Product, Version, Platform, DB, EAModule)
SELECT 'Office Supplies', 'Furniture', 'Chair', 'Ergonomic', 'Requisition'
WHERE NOT EXISTS (SELECT 1 FROM Categorizations WHERE EAModule = 'Requisition' AND Product = 'Office Supplies' AND Version = 'Furniture');

-- The requisition console (a copy of the project console) lists projects and project items.
ALTER TABLE Project
    ADD COLUMN IF NOT EXISTS ProjectName varchar(255),
    ADD COLUMN IF NOT EXISTS ActualStart timestamp,
    ADD COLUMN IF NOT EXISTS ActualEnd timestamp,
    ADD COLUMN IF NOT EXISTS ProposedEnd timestamp;
ALTER TABLE ProjectItem
    ADD COLUMN IF NOT EXISTS Description text,
    ADD COLUMN IF NOT EXISTS ActualStartDate timestamp,
    ADD COLUMN IF NOT EXISTS ActualEndDate timestamp,
    ADD COLUMN IF NOT EXISTS ProposedEndDate timestamp;
