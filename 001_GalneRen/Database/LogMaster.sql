-- LogMaster rows for the task ids the export GUI logs itself.
INSERT INTO LogMaster (taskId, Task, ClassName, FunctionName, IsResellerNameRequired, IsDomainNameRequired, IsToDisplay) VALUES
(2602, 'Export completed', 'frmExportUtility', 'Export36Data', 0, 0, 1),
(4345, 'Invalid mail user file: @domainname', 'frmExportUtility', 'cmdExport_Click', 0, 1, 1);
