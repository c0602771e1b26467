Imports Microsoft.Win32

Namespace Global.Galtarix.OEM

    ''' <summary>
    ''' Branding of the Project Builder: the OEM product name.
    ''' </summary>
    Public Interface IOEM_ProjectBuilder
        ReadOnly Property ProductName() As String
    End Interface

    ''' <summary>
    ''' Branding of the server modules: the OEM product name.
    ''' </summary>
    Public Interface IOEM_Server
        ReadOnly Property ProductName() As String
    End Interface

    ''' <summary>
    ''' Loads the OEM branding that the installation recorded (ProductName under
    ''' HKLM\SOFTWARE\Galtarix\Transformation) for the programs in the given folder.
    ''' </summary>
    Public Class OEMInfo

        Public Function InitProjectBuilderResources(ByVal sPath As String) As IOEM_ProjectBuilder
            Return New OEMResources(RecordedProductName(sPath))
        End Function

        Public Function InitServerResources(ByVal sPath As String) As IOEM_Server
            Return New OEMResources(RecordedProductName(sPath))
        End Function

        Private Shared Function RecordedProductName(ByVal sPath As String) As String
            If Not IO.Directory.Exists(sPath) Then Throw New IO.DirectoryNotFoundException(sPath)
            Using oKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Galtarix\Transformation")
                Dim sName As String = If(oKey Is Nothing, "", CStr(oKey.GetValue("ProductName", "")))
                If sName = "" Then Throw New InvalidOperationException("No OEM product name is recorded.")
                Return sName
            End Using
        End Function

        Private Class OEMResources
            Implements IOEM_ProjectBuilder, IOEM_Server

            Private ReadOnly m_sProductName As String

            Public Sub New(ByVal sProductName As String)
                m_sProductName = sProductName
            End Sub

            Public ReadOnly Property ProductName() As String Implements IOEM_ProjectBuilder.ProductName, IOEM_Server.ProductName
                Get
                    Return m_sProductName
                End Get
            End Property
        End Class

    End Class

End Namespace
