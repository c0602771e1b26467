Imports System.Globalization
Imports System.Threading
Imports Microsoft.Win32

''' <summary>
''' The user interface language of the product.
''' </summary>
Public Class Culture

    ''' <summary>
    ''' Sets the UI culture to the "Language" recorded under the HKLM key KeyPath, when one is.
    ''' </summary>
    Public Shared Sub InitializeCulture(ByVal KeyPath As String)
        Using oKey As RegistryKey = Registry.LocalMachine.OpenSubKey(KeyPath)
            If oKey Is Nothing Then Return
            Dim sLanguage As String = CStr(oKey.GetValue("Language", ""))
            If sLanguage <> "" Then Thread.CurrentThread.CurrentUICulture = New CultureInfo(sLanguage)
        End Using
    End Sub

End Class
