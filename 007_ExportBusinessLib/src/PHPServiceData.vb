Imports System
Imports System.Collections
Imports System.Runtime.Serialization.Formatters.Soap
Imports WindowsUtilityLib

''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
' Module Purpose     : Create PHP Data
''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
''' <summary>
''' Exports the PHP service settings for one site. The class name "PHPServiceData" passed to the
''' base selects its Class node in PropertyValueRegistryPath.xml.
''' </summary>
Public Class PHPServiceData : Inherits ServiceInfoBase

    ''' <summary>
    ''' Fixed at 0 and never read from the registry or defaults, so every exported site gets
    ''' PhpType 0.
    ''' </summary>
    Private Const m_PhpType As Integer = 0

    Public ReadOnly Property PhpType() As Integer
        Get
            Return m_PhpType
        End Get
    End Property

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal domainName As String, ByVal siteRootFolder As String)
        MyBase.New(domainName, "PHPServiceData", siteRootFolder)
    End Sub

    ''' <summary>
    '''     Return the PHP settings data through a collection of DictionaryEntry.
    ''' </summary>
    ''' <returns>
    '''     DictionaryEntry collection
    ''' </returns>
    Private Function GetPHPPropertiesData() As DictionaryEntry()
        m_objExportLog.AddToLog(2424)

        ' One-element array. The key "PhpType" is the name carried into the SOAP payload.
        Dim arrPHPData(0) As DictionaryEntry

        arrPHPData(0) = New DictionaryEntry("PhpType", m_PhpType)

        m_objExportLog.AddToLog(2426)

        Return arrPHPData
    End Function

    ''' <summary>
    ''' Writes PHP Data to the template xmls
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function WritePHPServiceData() As Object
        m_objExportLog.AddToLog(2428)

        WriteClassDataToXMLFile(GetPHPPropertiesData)

        m_objExportLog.AddToLog(2430)

    End Function

End Class
