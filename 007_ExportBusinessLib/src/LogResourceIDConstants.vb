''' <summary>
''' Task ids (LogMaster rows) of the steps DataManager and ApplianceODBCExportHelper log.
''' </summary>
Public Enum LogResourceIDConstants
    ''' <summary>
    ''' Members come in pairs: a step's id, then its _End id one higher. They run from 2686 to 2723
    ''' with no gaps, and the value, not the name, is what points at the row. A new step therefore
    ''' takes the next free pair above the last, and existing values stay as they are.
    ''' </summary>
    Log_Export_Appliance_Ctor_Start = 2686
    Log_Export_Appliance_Ctor_End = 2687
    Log_Export_Appliance_PopulateExcludeFolderList = 2688
    Log_Export_Appliance_PopulateExcludeFolderList_End = 2689
    Log_Export_Appliance_PopulateExcludeFileList = 2690
    Log_Export_Appliance_PopulateExcludeFileList_End = 2691
    Log_Export_Appliance_AddUnWantedSQLFilesToExcludeFileList = 2692
    Log_Export_Appliance_AddUnWantedSQLFilesToExcludeFileList_End = 2693
    Log_Export_Appliance_AddCustomErrorFilesToExcludeFileList = 2694
    Log_Export_Appliance_AddCustomErrorFilesToExcludeFileList_End = 2695
    ''' <summary>
    ''' Each pair's start id is even and its end id odd, as in CopySiteData 2696 and
    ''' CopySiteData_End 2697. A start and its end differ only in the lowest bit.
    ''' </summary>
    Log_Export_Appliance_CopySiteData = 2696
    Log_Export_Appliance_CopySiteData_End = 2697
    Log_Export_Appliance_CopyFSData = 2698
    Log_Export_Appliance_CopyFSData_End = 2699
    Log_Export_Appliance_CopyWWWServiceData = 2700
    Log_Export_Appliance_CopyWWWServiceData_End = 2701
    Log_Export_Appliance_CopyFTPData = 2702
    Log_Export_Appliance_CopyFTPData_End = 2703
    Log_Export_Appliance_CopyUrchinData = 2704
    Log_Export_Appliance_CopyUrchinData_End = 2705
    Log_Export_Appliance_CopyMySQLData = 2706
    Log_Export_Appliance_CopyMySQLData_End = 2707
    Log_Export_Appliance_CopyMailData = 2708
    Log_Export_Appliance_CopyMailData_End = 2709
    ''' <summary>
    ''' The DSN and site-admin pairs continue the same run from 2710. Every integer from 2686 to
    ''' 2723 is taken, so a member added between existing ones would need a value outside this run
    ''' or a renumbering.
    ''' </summary>
    Log_Export_Appliance_ExportDSNs = 2710
    Log_Export_Appliance_ExportDSNs_End = 2711
    Log_Export_Appliance_AppendAccessDSNTOODBCXML = 2712
    Log_Export_Appliance_AppendAccessDSNTOODBCXML_End = 2713
    Log_Export_Appliance_AppendSQLDSNTOODBCXML = 2714
    Log_Export_Appliance_AppendSQLDSNTOODBCXML_End = 2715
    Log_Export_Appliance_GetSQLDSNTemplate = 2716
    Log_Export_Appliance_GetSQLDSNTemplate_End = 2717
    Log_Export_Appliance_GetListOfApplianceDSNs = 2718
    Log_Export_Appliance_GetListOfApplianceDSNs_End = 2719
    Log_Export_Appliance_IsApplianceSQLDSNASiteDSN = 2720
    Log_Export_Appliance_IsApplianceSQLDSNASiteDSN_End = 2721
    Log_Export_Appliance_GetListOfSiteAdmins = 2722
    Log_Export_Appliance_GetListOfSiteAdmins_End = 2723
End Enum
