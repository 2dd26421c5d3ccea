Imports System.Text

''' <summary>
''' Reads the target Minonex Pro 10.2 appliance for the import, and encodes the site admin
''' password that the export writes into a site's info.xml.
''' </summary>
Public Class EPW40DataReader

    ''' <summary>
    ''' The password as Base64 of its UTF-8 bytes: reversible, and safe inside XML.
    ''' </summary>
    Public Shared Function SimpleEncrypt(ByVal plainText As String) As String
        Return Convert.ToBase64String(Encoding.UTF8.GetBytes(plainText))
    End Function

End Class
