-- The report catalog: each report's name, description and the query whose rows it shows.
CREATE TABLE Reports (
    ReportID INT NOT NULL PRIMARY KEY,
    ReportName NVARCHAR(100) NOT NULL,
    ReportDescription NVARCHAR(500) NULL,
    ReportQuery NVARCHAR(4000) NOT NULL
);
