' Stand-in for Interop.CERTOBJLib.dll, the interop assembly of IIS 6's certificate object
' (certobj.dll), and for the server certificate store behind it. Each site instance's certificate
' is a .pfx file in the folder named by the environment setting MINONEX_CERTSTORE, named after
' the instance ("W3svc/1" is w3svc_1.pfx). The .pfx password is not checked. Only the members the
' kit calls.
Imports System.IO

Namespace CERTOBJLib

    Public Class IISCertObj
        Public Property ServerName As String
        Public Property UserName As String
        Public Property UserPassword As String
        Public Property InstanceName As String

        Private ReadOnly Property StoreFile() As String
            Get
                Return Path.Combine(Environment.GetEnvironmentVariable("MINONEX_CERTSTORE"), InstanceName.Replace("/", "_").ToLowerInvariant() & ".pfx")
            End Get
        End Property

        Public Function IsInstalled() As Boolean
            Return File.Exists(StoreFile)
        End Function

        Public Sub Export(ByVal pfxFile As String, ByVal password As String, ByVal privateKey As Boolean, ByVal certChain As Boolean, ByVal removeCert As Boolean)
            If Not IsInstalled() Then Throw New System.Runtime.InteropServices.COMException("Cannot find the certificate for " & InstanceName, -2146885628)
            File.Copy(StoreFile, pfxFile, True)
            If removeCert Then File.Delete(StoreFile)
        End Sub

        Public Sub Import(ByVal pfxFile As String, ByVal password As String, ByVal allowExport As Boolean, ByVal overwriteExisting As Boolean)
            If IsInstalled() AndAlso Not overwriteExisting Then Throw New System.Runtime.InteropServices.COMException("A certificate is already installed on " & InstanceName, -2147024713)
            Directory.CreateDirectory(Path.GetDirectoryName(StoreFile))
            File.Copy(pfxFile, StoreFile, True)
        End Sub
    End Class

    Public Class IISCertObjClass
        Inherits IISCertObj
    End Class

End Namespace
