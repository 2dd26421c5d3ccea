' Reads and writes registry values under one hive fixed by the constructor. Each public method
' first calls SetRegistryKeyObject with a path, which closes the subkey opened before and stores
' the newly opened one in objRegKey, then works on that key. Values read back pass through
' ConvertValueToString, which picks a formatter by the value's runtime type name.
Imports System
Imports Microsoft.Win32
Imports System.Text


Public Class RegistryHelper

  ''' <summary>
  ''' Stays Nothing for an enum value outside the five hive cases, so any later path call throws
  ''' NullReferenceException.
  ''' </summary>
  Private objRegBaseKey As RegistryKey
  ' private member to hold the BaseRegKeyObject
  Private objRegKey As RegistryKey
  ' private member to hold the RegKeyObject

  ' constants used for comparing values

  Private Const REG_BINARY As String = "System.Byte[]"
  ''' <summary>
  ''' Compared with value.GetType().ToString(); REG_SZ and REG_EXPAND_SZ hold the same text, so both
  ''' share one Case.
  ''' </summary>
  Private Const REG_DWORD As String = "System.Int32"
  Private Const REG_SZ As String = "System.String"
  Private Const REG_EXPAND_SZ As String = "System.String"
  Private Const REG_MULTI_SZ As String = "System.String[]"

  Public Enum BaseKeyReference
    HKEY_CLASSES_ROOT
    HKEY_CURRENT_USER
    HKEY_LOCAL_MACHINE
    HKEY_USERS
    HKEY_CURRENT_CONFIG
    ''' <summary>
    ''' These are aliases sharing HKEY_LOCAL_MACHINE's value, so the constructor maps them to
    ''' Registry.LocalMachine.
    ''' </summary>
    LocalMachine = HKEY_LOCAL_MACHINE
    minonexBaseKeyRef = HKEY_LOCAL_MACHINE
  End Enum

  Sub New()
    Me.New(BaseKeyReference.HKEY_LOCAL_MACHINE)
  End Sub

  Sub New(ByVal baseKey As BaseKeyReference)
    Select Case baseKey
      Case BaseKeyReference.HKEY_CLASSES_ROOT
        objRegBaseKey = Registry.ClassesRoot
      Case BaseKeyReference.HKEY_CURRENT_USER
        objRegBaseKey = Registry.CurrentUser
      Case BaseKeyReference.HKEY_LOCAL_MACHINE
        objRegBaseKey = Registry.LocalMachine
      Case BaseKeyReference.HKEY_USERS
        objRegBaseKey = Registry.Users
      Case BaseKeyReference.HKEY_CURRENT_CONFIG
        objRegBaseKey = Registry.CurrentConfig
    End Select
  End Sub

  Public Sub SetRegistryKeyObject(ByVal keyPath As String)
    ' The key is opened writable even for reads, so reading needs write access. A missing key
    ' raises RegistryKeyNotFound instead of leaving objRegKey Nothing. The key opened before is
    ' closed first.
    If Not IsNothing(objRegKey) Then objRegKey.Close()
    objRegKey = objRegBaseKey.OpenSubKey(keyPath, True)
    If IsNothing(objRegKey) Then
      Throw New RegistryHelperExceptions.RegistryKeyNotFound("RegistryKey Not Found")
    End If
  End Sub

  ''' <summary>
  ''' Closes only the subkey from the last path call; the hive root in objRegBaseKey stays open.
  ''' </summary>
  Public Sub Dispose()
    If Not IsNothing(objRegKey) Then
      objRegKey.Close()
    End If
  End Sub

  Public Function GetRegistryKeyPath() As String
    ' Name includes the hive, e.g. HKEY_LOCAL_MACHINE\SOFTWARE\ODBC; before any path call
    ' objRegKey is Nothing and this throws.
    Return objRegKey.Name
  End Function

  Public Function GetKeyValue(ByVal keyPath As String, ByVal keyName As String) As String
    SetRegistryKeyObject(keyPath)

    Return ConvertValueToString(objRegKey.GetValue(keyName))
  End Function

  Private Function GetListOfKeyNames(ByVal keyPath As String) As String()
    SetRegistryKeyObject(keyPath)
    Return objRegKey.GetValueNames()

  End Function

  Public Function GetListOfKeyNameValuePairs(ByVal keyPath As String) As Hashtable
    SetRegistryKeyObject(keyPath)
    Dim htNameValue As Hashtable
    Dim i As Integer
    Dim arrNames As String()
    arrNames = objRegKey.GetValueNames()
    htNameValue = New Hashtable()
    For i = 0 To arrNames.Length - 1
      ' The default text is returned only if a name disappears between GetValueNames and GetValue;
      ' values of types ConvertValueToString does not handle are stored as Nothing.
      htNameValue.Add(arrNames(i), ConvertValueToString(objRegKey.GetValue(arrNames(i), "Key name does not exist")))
    Next
    Return htNameValue
  End Function
  Public Function GetListOfSubKeyNames(ByVal keyPath As String) As String()
    SetRegistryKeyObject(keyPath)
    Return objRegKey.GetSubKeyNames()
  End Function

  Public Function GetListOfNamesForGivenValue(ByVal keypath As String, ByVal value As String) As String()
    SetRegistryKeyObject(keypath)
    Dim i, j As Integer
    Dim arrNames, arrNamesTemp As String()
    arrNames = objRegKey.GetValueNames()
    ReDim arrNamesTemp(arrNames.Length - 1)
    For i = 0 To arrNames.Length - 1
      ' Matching is on converted text: a binary {1, 255} equals 1 FF with its trailing space, and
      ' a DWORD 10 equals 10.
      If Me.ConvertValueToString(objRegKey.GetValue(arrNames(i))) = value Then
        arrNamesTemp(j) = arrNames(i)
        j = j + 1
      End If
    Next
    ' Trims to the j matches; with none, ReDim to -1 gives an empty array. For names A, B and C
    ' with only B matching, this returns {B}.
    ReDim Preserve arrNamesTemp(j - 1)
    Return arrNamesTemp
  End Function

  Private Function ConvertValueToString(ByVal value As Object) As String
    If Not IsNothing(value) Then
      ' Nothing and types with no Case, such as Int64 from a QWORD value, fall through and return
      ' Nothing.
      Select Case value.GetType().ToString()
        Case REG_BINARY
          Return ConvertBinaryToString(value)
        Case REG_DWORD
          Return ConvertDWordToString(value)
        Case REG_MULTI_SZ
          Return ConvertStringArrayToString(value)
        Case REG_SZ, REG_EXPAND_SZ
          Return value.ToString()
        Case Else
      End Select
    End If
  End Function


  Private Function ConvertStringArrayToString(ByVal value As Object) As String
    Dim i As Integer
    Dim sbResult As StringBuilder
    sbResult = New StringBuilder("")
    For i = 0 To CInt(value.Length - 1)
      ' Each element gets a trailing space, so {a, b} becomes a b followed by a space.
      sbResult.Append(value(i) + " ")
    Next
    Return sbResult.ToString
  End Function

  Private Function ConvertBinaryToString(ByVal value As Object) As String
    Dim i As Integer
    Dim sbResult As StringBuilder
    sbResult = New StringBuilder("")
    For i = 0 To CInt(value.Length - 1)
      sbResult.Append(Hex((Convert.ToInt32(value(i)))) & " ")
    Next
    Return sbResult.ToString
  End Function

  Private Function ConvertDWordToString(ByVal value As Object) As String
    ' A DWORD of 0xFFFFFFFF arrives as Int32 and reads back as -1.
    Return CStr(value)
  End Function

  Public Sub Deletevalue(ByVal keyPath As String, ByVal valueName As String)
    SetRegistryKeyObject(keyPath)
    ' False means a missing valueName raises no exception.
    objRegKey.DeleteValue(valueName, False)
  End Sub

  Public Sub CreateNewKey(ByVal keyPath As String, ByVal newKeyName As String)
    SetRegistryKeyObject(keyPath)
    ' Opens the subkey if it exists and otherwise creates it; the handle is closed, while
    ' objRegKey stays on the parent.
    objRegKey.CreateSubKey(newKeyName).Close()

  End Sub

  Public Sub CreateNameValuePair(ByVal keyPath As String, ByVal name As String, ByVal value As Object)
    SetRegistryKeyObject(keyPath)
    ' The registry type follows the runtime type of value: a String is written as REG_SZ, an
    ' Integer as REG_DWORD, a Byte array as REG_BINARY and a String array as REG_MULTI_SZ.
    objRegKey.SetValue(name, value)
  End Sub

  Public Sub AddListOfNameValuePairsToKeyPath(ByVal keyPath As String, ByVal htNameValue As Hashtable)
    Dim objEnumHash As IDictionaryEnumerator
    objEnumHash = htNameValue.GetEnumerator()
    SetRegistryKeyObject(keyPath)
    While objEnumHash.MoveNext()
      ' Pairs are written in the Hashtable's unspecified order; a failing SetValue leaves the
      ' earlier pairs already written.
      objRegKey.SetValue(CStr(objEnumHash.Key), objEnumHash.Value)
    End While
  End Sub

End Class
