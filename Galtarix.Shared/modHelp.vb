''' <summary>
''' Opens the product's help.
''' </summary>
Public Module modHelp

    ''' <summary>
    ''' Shows the topic TopicId of HelpFile. Without a help file or viewer nothing is shown and the
    ''' caller goes on.
    ''' </summary>
    Public Sub ShowHelp(ByVal Parent As Integer, ByVal TopicId As Integer, ByVal Caption As String, ByVal HelpFile As String)
        Try
            Help.ShowHelp(Nothing, HelpFile, HelpNavigator.TopicId, TopicId.ToString())
        Catch ex As Exception
        End Try
    End Sub

End Module
