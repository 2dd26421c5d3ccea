-- LogMaster rows for the task ids the import console logs itself.
INSERT INTO LogMaster (taskId, Task, ClassName, FunctionName, IsResellerNameRequired, IsDomainNameRequired, IsToDisplay) VALUES
(3228, 'Minonex Pro 10.2 is not installed on this server', 'FenvoMex', 'Main', 0, 0, 0),
(3230, 'Import utility setup has missing files', 'FenvoMex', 'Main', 0, 0, 0),
(4329, 'Invalid parameter XML', 'FenvoMex', 'Main', 0, 0, 0);
