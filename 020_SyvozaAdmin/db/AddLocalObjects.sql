-- AddLocalObjects.sql: objects added only on a local SQL Server (not on Azure), after
-- CreateDetail.sql. Admin's "create database" command runs it from StartupPath\db\.

-- Admin's "Optimiser la base": refreshes the statistics the query plans use.
CREATE PROCEDURE dbo.OptimizeDatabase
AS
BEGIN
    SET NOCOUNT ON
    EXEC sp_updatestats
END
GO
