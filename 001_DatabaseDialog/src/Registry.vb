''' <summary>
''' The per-user settings store of the dialogs (Visual Basic's application settings in the
''' current user's registry).
''' </summary>
Friend Class Registry

    Friend Shared Sub SaveUserSettings(ByVal sSection As String, ByVal sSubsection As String, ByVal sKey As String, ByVal sValue As String)
        SaveSetting(sSection, sSubsection, sKey, sValue)
    End Sub

    Friend Shared Function GetUserSettings(ByVal sSection As String, ByVal sSubsection As String, ByVal sKey As String, ByVal sDefault As String) As String
        Return GetSetting(sSection, sSubsection, sKey, sDefault)
    End Function

End Class
