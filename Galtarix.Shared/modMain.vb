Imports System.IO

''' <summary>
''' Paths of the product and small helpers for its dialogs.
''' </summary>
Public Module modMain

    ''' <summary>
    ''' Widens the drop-down list of a combo box to its widest item.
    ''' </summary>
    Public Sub AutoDropDownWidth(ByVal oCombo As ComboBox)
        Dim iWidth As Integer = oCombo.Width
        For Each oItem As Object In oCombo.Items
            iWidth = Math.Max(iWidth, TextRenderer.MeasureText(oCombo.GetItemText(oItem), oCombo.Font).Width + SystemInformation.VerticalScrollBarWidth)
        Next
        oCombo.DropDownWidth = iWidth
    End Sub

    ''' <summary>
    ''' The product's local data folder, for files such as its logs.
    ''' </summary>
    Public Function LocalPath() As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Galtarix", "Transformation")
    End Function

    ''' <summary>
    ''' The product's program folder: the folder of the running program.
    ''' </summary>
    Public Function ExePath() As String
        Return Path.GetDirectoryName(AppDomain.CurrentDomain.BaseDirectory)
    End Function

End Module
