-- LogMaster rows for the task ids BraraTor logs itself (the import GUI).
INSERT INTO LogMaster (taskId, Task, ClassName, FunctionName, IsResellerNameRequired, IsDomainNameRequired, IsToDisplay) VALUES
(4352, 'Import failed', 'frmImportUtility', 'ImportData', 0, 0, 0);
