-- LogMaster rows for the task ids the export console logs itself.
INSERT INTO LogMaster (taskId, Task, ClassName, FunctionName, IsResellerNameRequired, IsDomainNameRequired, IsToDisplay) VALUES
(4331, 'Export stopped on an error', 'MinonexPro36ExportCLI', 'Main', 0, 0, 0);
