''' <summary>
''' Turns a bitmap into the picture that MapWinGIS.Image.Picture takes (here the image itself).
''' </summary>
Public Class ImageConverter
    Public Function ImageToIPictureDisp(ByVal Image As System.Drawing.Image) As System.Drawing.Image
        Return Image
    End Function
End Class

Public Class FolderUtils
    ''' <summary>Lets the user choose a folder; "" when cancelled.</summary>
    Public Shared Function BrowseForFolder(ByVal Title As String) As String
        Using dlg As New FolderBrowserDialog
            dlg.Description = Title
            If dlg.ShowDialog() = DialogResult.OK Then Return dlg.SelectedPath
        End Using
        Return ""
    End Function
End Class
