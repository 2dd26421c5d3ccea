Imports System
Imports System.DirectoryServices
Imports Scripting




'----------------------------------------------------------------------------------------------------------
''' <summary> This class will provide the Utility method for Export/Import related process.  </summary>
'------------------------------------------------------------------------------------------


''' <summary>
''' Shared helpers for the export and import tools. The class keeps no state, so every call reads
''' the environment, file system or process list afresh.
''' </summary>
Public Class Utility

  '-----------------------------------------------------------------------------------------
  ''' <summary>  This function returns the Machine Name </summary>
  ''' <remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item> Return in Machine Name </item>
  '''  </list>
  ''' </remarks>
  '-----------------------------------------------------------------------------------------

  Public Shared Function GetServerName() As String
    ' This is the local computer's NetBIOS name, not a fully qualified DNS name.
    Return Environment.MachineName
  End Function


  '-----------------------------------------------------------------------------------------
  ''' <summary> This function compares Windows Version and returns boolean </summary>
  ''' <returns> boolean True or False based on Windows platform </returns>
  ''' <remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''     <list type="bullet">
  '''        <item> Check whether platform is windows 2000 </item>
  '''     </list>
  '''   </item>
  '''   <item>
  '''     <list type="bullet">
  '''       <item> return True if Win2K else return False </item>
  '''     </list>
  '''   </item>
  '''  </list>
  ''' </remarks>
  '-----------------------------------------------------------------------------------------

  Public Shared Function IsOSVersion2000() As Boolean

    ' Depends on the exact label returned by GetWindowsVersion. Changing that text there makes
    ' this return False without any error.
    If (GetWindowsVersion() = "Windows 2000") Then
      Return True
    Else
      Return False
    End If

  End Function

  '-----------------------------------------------------------------------------------------
  ''' <summary> This function compares Windows Version and returns boolean </summary>
  ''' <returns> boolean True or False based on Windows platform </returns>
  ''' <remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''     <list type="bullet">
  '''        <item> Check whether platform is windows 2003 </item>
  '''     </list>
  '''   </item>
  '''   <item>
  '''     <list type="bullet">
  '''       <item> return True if Win2K3 else return False </item>
  '''     </list>
  '''   </item>
  '''  </list>
  ''' </remarks>
  '-----------------------------------------------------------------------------------------

  Public Shared Function IsOSVersion2003() As Boolean

    ' Depends on the exact "Windows 2003" label in GetWindowsVersion, in the same way as
    ' IsOSVersion2000.
    If (GetWindowsVersion() = "Windows 2003") Then
      Return True
    Else
      Return False
    End If

  End Function

  '-----------------------------------------------------------------------------------------
  ''' <summary>  This function returns the Current Date Time String </summary>
  ''' <remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item> Get the TimeStamp for CurrentProcess </item>
  '''  </list>
  ''' </remarks>
  '-----------------------------------------------------------------------------------------
  Public Shared Function GetDateTimeStamp() As String

    ' One reading of the clock, each part zero-padded: 9:05 on 7 March 2026 gives
    ' "20260307_0905".
    Dim stamp As DateTime = System.DateTime.Now
    Dim strYMD, strHM As String
    strYMD = stamp.ToString("yyyyMMdd")
    strHM = stamp.ToString("HHmm")
    Return strYMD & "_" & strHM
  End Function

  '-----------------------------------------------------------------------------------------
  ''' <summary>    
  ''' purpose : Returns the absoulte dns file path with domainname and extension    
  ''' </summary>    
  ''' <remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''    <list type="bullet">
  '''         Get windows system directory
  '''         Add Path related to dns under system directory
  '''         Add DomainName with Path
  '''         Add Extension for given domain
  '''       </list>   
  '''   </item>
  '''   <item> 
  '''       <list type="bullet">
  '''         Return Absolute dns path as string
  '''       </list>   
  '''   </item>
  '''  </list>
  ''' </remarks>
  '-----------------------------------------------------------------------------------------

  Public Shared Function GetDNSFilePath(ByVal domainName As String) As String
    ' The result is the system directory, then "\dns\etc\", then the domain name as given, then
    ' ".hosts". The domain name is not checked, so separators inside it change the path.
    Dim sysDir As String = Environment.SystemDirectory
    ' Mono has no system directory (it is empty); the setting MINONEX_SYSTEMDIR names the folder then.
    If sysDir = "" Then sysDir = Environment.GetEnvironmentVariable("MINONEX_SYSTEMDIR")
    Dim importPath As String = "\dns\etc\"
    Dim extension As String = ".hosts"
    Return sysDir & importPath & domainName & extension
  End Function

  '-----------------------------------------------------------------------------------------
  ''' <summary>  This function returns path on the export server where all dns files are exported. </summary>
  ''' <returns>string The path on the export server where all dns files are exported. </returns>
  ''' <remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''      <list type="bullet">
  '''         Get windows system directory
  '''         Add Path related to dns files under system directory
  '''       </list>
  '''   </item>
  '''  </list>
  ''' </remarks>
  '-----------------------------------------------------------------------------------------

  Public Shared Function GetImportDNSFilesPath() As String
    ' Ends with a backslash so callers can append a file name directly. This is the "\dns"
    ' folder itself, one level above the folder GetDNSFilePath uses.
    Dim sysDir As String = Environment.SystemDirectory
    Dim importPath As String = "\dns\"
    Return sysDir & importPath
  End Function

  '--------------------------------------------------------------------------------------------------
  ''' <summary>  Utility function to identify the Windows Operating System Version. </summary>
  ''' <returns>string - Current Windows Operating System Version.</returns>
  ''' <remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''     <list type="bullet">
  '''       <item> Fetch the Windows OS Version Details from the environment.</item>
  '''       <item> Parse the Windows OS Version Details. </item>
  '''       <item> Return the OS Version name.</item> 
  '''     </list>
  '''   </item>
  '''  </list>
  ''' </remarks>
  '--------------------------------------------------------------------------------------------------
  Public Shared Function GetWindowsVersion() As String
    ' The platform is decided first, then the version numbers. A platform value with no case
    ' here returns Nothing.
    Select Case Environment.OSVersion.Platform
      Case PlatformID.Win32S
        Return "Windows 3.1"

      ' Only the minor number tells 95, 98 and ME apart; the major number is not checked.
      Case PlatformID.Win32Windows
        ' The running OS is Windows 95 / 98 / ME 
        Select Case Environment.OSVersion.Version.Minor
          Case 0
            Return "Windows 95"
          Case 10
            Return "Windows 98"
          Case 90
            Return "Windows ME"
          Case Else
            Return "Unknown"
        End Select

      Case PlatformID.Win32NT
        ' The running OS is Windows NT / 2000 / XP / 2003

        Select Case Environment.OSVersion.Version.Major
          Case 3
            Return "Windows NT 3.51"
          Case 4
            Return "Windows NT 4.0"
          Case 5
            ' Major 5 with a minor number other than 0, 1 or 2 leaves this inner Select without
            ' a Return. The function then returns Nothing, not "Unknown".
            Select Case Environment.OSVersion.Version.Minor
              Case 0
                Return "Windows 2000"
              Case 1
                Return "Windows XP"
              Case 2
                Return "Windows 2003"
            End Select
          ' NT versions are told apart by major number, so major 6 and above return "Unknown".
          Case Else
            Return "Unknown"
        End Select
    End Select
  End Function

  '--------------------------------------------------------------------------------------------------
  ''' <summary>  Utility function to identify the Toolkit directory 'Bin' parent Folder Path in User Interface Mode. </summary>
  ''' <returns>string - Path of the tool kit.</returns>
  ''' <Exceptions cref="None">None</Exceptions>
  ''' <remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''     <list type="bullet">
  '''       <item> Obtains the location of the GUI exe file.</item>
  '''       <item> Gets the substring before the '\Bin' of the obtained location. </item>
  '''       <item> Returns the obtained substring.</item> 
  '''     </list>
  '''   </item>
  '''  </list>
  ''' </remarks>
  '--------------------------------------------------------------------------------------------------
  Public Shared Function GetToolPathForUI() As String

    ' StartupPath is the folder holding the running executable, without a trailing backslash.
    Dim Path As String = System.Windows.Forms.Application.StartupPath

    ' The search is case-sensitive and takes the last "\bin", so "C:\Tool\bin\Debug" gives
    ' "C:\Tool". If "\bin" is absent, LastIndexOf yields -1 and Substring throws
    ' ArgumentOutOfRangeException.
    Return Path.Substring(0, Path.LastIndexOf(IO.Path.DirectorySeparatorChar & "bin"))
  End Function

  '-----------------------------------------------------------------------------------------
  ''' <summary>    
  ''' purpose : Returns the location where tool kit(Bin Folder and CLI exe) is located.     
  ''' </summary>
  ''' <remarks>
  ''' <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''     <list type="bullet">
  '''       <item> Obtains the location of the CLI exe file.</item>
  '''       <item> Gets the substring before the '\Bin' of the obtained location. </item> 
  '''     </list>
  '''   </item>
  '''   <item>
  '''     <list type="bullet">
  '''       <item> Returns the obtained substring.</item>
  '''     </list>
  '''   </item>
  '''  </list>
  ''' </remarks>
  '-----------------------------------------------------------------------------------------
  Public Shared Function GetToolPathForCLI() As String
    ' StartupPath is the folder holding the CLI executable, whatever the working directory.
    Dim Path As String = System.Windows.Forms.Application.StartupPath
    Return Path.Substring(0, Path.LastIndexOf(IO.Path.DirectorySeparatorChar & "bin"))

  End Function


  '-----------------------------------------------------------------------------------------
  ''' <summary>    
  ''' purpose : Checks whether the drive of the given path has enough free space.     
  ''' </summary>
  ''' <remarks>
  ''' <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item><list type="bullet">
  '''       <item> Check Drive for free space</item> 
  '''     </list>
  '''   </item>
  '''   <item><list type="bullet">
  '''       <item> Throw Exception if space not available</item> 
  '''     </list>
  '''   </item>
  '''  </list>
  ''' </remarks>
  '-----------------------------------------------------------------------------------------
  Public Shared Sub CheckIfSpaceAvailableOnDrive(ByVal p_SourceDriveName As String)
    ' The limit is 10^9 bytes, about 0.93 GiB, not 1 GiB.
    Const MIN_DISK_SPACE As Integer = 1000000000
    Dim objFSO As FileSystemObject = New FileSystemObject()
    Try

      ' GetDriveName reduces a full path to its drive part, for example "D:\Export\Data" to
      ' "D:". Errors from GetDrive for a missing or unready drive come up as COM exceptions, not
      ' as InvalidDriveInfoException.
      Dim objDrive As Drive = objFSO.GetDrive(objFSO.GetDriveName(p_SourceDriveName))
      If (objDrive.FreeSpace < MIN_DISK_SPACE) Then
        ' A normal return means the drive has at least the limit free.
        Throw New UtilityExceptions.InvalidDriveInfoException("Free space on the given path should be " & MIN_DISK_SPACE & " bytes aganist actual free space of " & objDrive.FreeSpace & " bytes.")
      End If

    Finally
      ' This clears the reference only; the COM object is freed when its runtime callable
      ' wrapper is collected.
      objFSO = Nothing
    End Try

  End Sub


  '-----------------------------------------------------------------------------------------
  ''' <summary>  Function to put check so that GUI and CLI of Export Utility do not run simultanously. </summary>
  ''' <returns>boolean - Whether GUI and CLI Application is already running or not.</returns>
  ''' <remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''     <list type="bullet">
  '''       <item> Check weather exe file name contains exe name of same utility.</item>
  '''       <item> Check weather more than one instance of exe is present.</item>
  '''       <item> If yes then return TRUE </item> 
  '''       <item> Otherwise return FALSE.</item>
  '''     </list>
  '''   </item>
  '''  </list>
  ''' </remarks>
  '-----------------------------------------------------------------------------------------
  Public Shared Function IsExportUtilityApplicationAlreadyRunning() As Boolean


    'since both the GUI/CLI Export Utility should run mutually exclusively
    'the name of the GUI and CLI exe should not be same
    'Get a count of the GUI and CLI exe processes present on the server
    'GUI - GalneRen.exe
    'CLI - MinonexPro36ExportCLI.exe
    'if the count gets more than 1, return true

    Dim prcs, prcs1 As System.Diagnostics.Process()

    ' GetProcessesByName takes the name without ".exe". When called from one of these two
    ' executables, the count includes the caller. Two or more therefore means another export
    ' instance, GUI or CLI, is running.
    prcs = System.Diagnostics.Process.GetProcessesByName("GalneRen")
    prcs1 = System.Diagnostics.Process.GetProcessesByName("MinonexPro36ExportCLI")

    If ((prcs.Length + prcs1.Length) >= 2) Then
      Return True
    Else
      Return False
    End If

  End Function

  '-----------------------------------------------------------------------------------------
  ''' <summary>  Function to put check so that GUI and CLI of Import Utility do not run simultanously. </summary>
  ''' <returns>boolean - Whether GUI and CLI of import application is already running or not.</returns>
  ''' <remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''     <list type="bullet">
  '''       <item> Check weather exe file name contains exe name of same utility.</item>
  '''       <item> Check weather more than one instance of exe is present.</item>
  '''       <item> If yes then return TRUE </item> 
  '''       <item> Otherwise return FALSE.</item>
  '''     </list>
  '''   </item>
  '''  </list>
  ''' </remarks>
  '-----------------------------------------------------------------------------------------
  Public Shared Function IsImportUtilityApplicationAlreadyRunning() As Boolean


    'since both the GUI/CLI Import Utility should run mutually exclusively
    'the name of the GUI and CLI exe should not be same
    'Get a count of the GUI and CLI exe processes present on the server
    'GUI - BraraTor.exe
    'CLI - FenvoMex.exe
    'if the count gets more than 1, return true

    Dim prcs, prcs1 As System.Diagnostics.Process()

    ' Same rule as the export check. The import and export names differ, so an import run and an
    ' export run are not counted together.
    prcs = System.Diagnostics.Process.GetProcessesByName("BraraTor")
    prcs1 = System.Diagnostics.Process.GetProcessesByName("FenvoMex")
    If ((prcs.Length + prcs1.Length) >= 2) Then
      Return True
    Else
      Return False
    End If

  End Function

End Class

''' <summary>
''' Only a container; its nested type is referenced as
''' UtilityExceptions.InvalidDriveInfoException.
''' </summary>
Public Class UtilityExceptions
  Public Class InvalidDriveInfoException : Inherits Exception
    Private m_message As String
    ''' <summary>
    ''' The base constructor is not given the text, so Message is overridden below to return it.
    ''' </summary>
    Public Sub New(ByVal strMessage As String)
      m_message = strMessage
    End Sub


    Public Overrides ReadOnly Property Message() As String
      Get
        Return m_message
      End Get
    End Property
  End Class
End Class
