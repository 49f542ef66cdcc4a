Imports Microsoft.Win32
Imports System.IO
Imports System.Security.Cryptography


Partial Public Class frmPluginKey

    ''' <summary>
    ''' Builds the dialog with a caption and icon from the caller; the caption is also used as the
    ''' title of the message box shown when a key is rejected.
    ''' </summary>
    Public Sub New(ByVal title As String, ByVal icon As System.Drawing.Icon)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.Text = title
        Me.Icon = icon


    End Sub

#Region "Events"
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The plugin is identified by its assembly file name without extension. SetPluginKey,
        ' GetPluginKey and the link handler derive it the same way, so renaming the DLL changes
        ' the expected key.
        Dim strPlugin As String = Path.GetFileNameWithoutExtension(Me.GetType.Assembly.Location)

        ' Both sides are uppercased before comparing, so the typed key may differ in letter case
        ' from the Base64 text CreatePluginKey produces.
        If Me.txtDataKey.Text.ToUpper <> CreatePluginKey(strPlugin).ToUpper Then
            MsgBox("This is not a valid key for this plugin", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
        Else
            ' The registry is written only after a match, and the dialog closes with OK so the
            ' caller can tell a success from a cancel.
            SetPluginKey()
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If

    End Sub
#End Region

#Region "Methods"

    Public Function PluginKeyExist() As Boolean
        'If a correct key is entered then PluginKeyExist is automatically set to true.
        Return True
    End Function

    ''' <summary>
    ''' Stores the computed key, not the typed text, under the plugin name in the local-machine
    ''' PluginKeys subkey. It returns False when CreateSubKey gives Nothing.
    ''' </summary>
    Public Function SetPluginKey() As Boolean
        Dim key As RegistryKey
        Dim nspace As String

        nspace = Path.GetFileNameWithoutExtension(Me.GetType.Assembly.Location)
        key = Registry.LocalMachine.CreateSubKey("SOFTWARE\PluginKeys")
        If Not key Is Nothing Then

            Dim strKey As String = CreatePluginKey(nspace)
            key.SetValue(nspace, strKey)
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' A missing subkey and a missing value both yield an empty string, so callers can compare the
    ''' result directly with CreatePluginKey.
    ''' </summary>
    Public Function GetPluginKey() As String
        Dim key As RegistryKey
        Dim nspace As String

        nspace = Path.GetFileNameWithoutExtension(Me.GetType.Assembly.Location)
        key = Registry.LocalMachine.OpenSubKey("SOFTWARE\PluginKeys")
        If Not key Is Nothing Then
            Return CStr(key.GetValue(nspace, String.Empty))
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Derives a key deterministically. It lowercases and trims the name, pads it toward 15
    ''' characters with an ascending letter run, encrypts it with a fixed secret, then cuts the
    ''' Base64 result to 15 characters.
    ''' </summary>
    Public Function CreatePluginKey(ByVal PluginName As String) As String
        Dim strKey As String = PluginName.ToLower.Trim 'Filename has to be lowercase
        Dim intPadSpaces As Integer
        Dim i As Integer
        ' Padding is measured on the untrimmed name. For example, "viewer" has 6 characters and
        ' gains the 9 letters A through I, giving "viewerABCDEFGHI". A name of 15 or more
        ' characters gets none, because the loop then runs from 0 to -2.
        If PluginName.Length < 15 Then
            intPadSpaces = 15 - PluginName.Length
        Else
            intPadSpaces = -1
        End If

        For i = 0 To intPadSpaces - 1
            strKey = strKey & Chr(Asc("A") + i)
        Next i

        strKey = Encryptor.Encrypt(strKey, "<plugin-key-secret>")
        ' Fifteen ASCII bytes pad to one 16-byte block, which is 24 Base64 characters; only the
        ' first 15 are kept.
        If strKey.Length > 15 Then strKey = strKey.Substring(0, 15)
        Return strKey
    End Function

#End Region

    ''' <summary>
    ''' Opens the vendor's plugin page, anchored at this plugin's name; any failure to start the
    ''' browser is ignored.
    ''' </summary>
    Private Sub lbAlteDor_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lbAlteDor.LinkClicked
        Try
            Dim pluginName As String = Path.GetFileNameWithoutExtension(Me.GetType.Assembly.Location)
            System.Diagnostics.Process.Start("http://www.plugin-vendor.example/plugins.html#" & pluginName)
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' Performs Rijndael encryption with a key normalized to 32 ASCII characters (256 bits) and a fixed
''' shared IV. Equal inputs therefore always produce equal output, which CreatePluginKey depends on.
''' </summary>
Public Class Encryptor

#Region "Declarations"
    ''' <summary>
    ''' Encrypt and Decrypt share this IV, so values round-trip only while both use it.
    ''' </summary>
    Private Shared bytIV() As Byte = {&H79, &HF1, &HA, &H1, &H5A, &H4A, &HB, &H27, &H9, &H5B, &H2D, &H4E, &HBD, &HD3, &H85, &H3E}
#End Region

#Region "Public Methods"

    Public Shared Function Encrypt(ByVal sValue As String, ByVal sKey As String) As String
        Dim bytResult() As Byte = Nothing
        Dim bytey() As Byte
        Dim bytValue() As Byte
        Dim iLen As Integer
        Dim desEncrypt As CryptoStream
        Dim desStream As New MemoryStream
        bytValue = System.Text.Encoding.ASCII.GetBytes(sValue.ToCharArray)

        'make sure the key length is 32
        iLen = Len(sKey)

        ' For example, a 10-character key gets 22 X characters appended, and a 40-character key
        ' keeps only its first 32.
        If iLen >= 32 Then
            'truncate
            sKey = Strings.Left(sKey, 32)
        Else
            'pad right with X
            iLen = Len(sKey)
            Dim iDif As Integer = 32 - iLen
            sKey = sKey & StrDup(iDif, "X")
        End If

        bytey = System.Text.Encoding.ASCII.GetBytes(sKey.ToCharArray)

        Dim desRM As New RijndaelManaged

        Try

            desEncrypt = New CryptoStream(desStream, desRM.CreateEncryptor(bytey, bytIV), _
            CryptoStreamMode.Write)


            desEncrypt.Write(bytValue, 0, bytValue.Length)

            ' FlushFinalBlock writes the padded last block; calling ToArray before it would lose
            ' that block.
            desEncrypt.FlushFinalBlock()
            bytResult = desStream.ToArray()
            desStream.Close()
            desEncrypt.Close()
        Catch ex As Exception
        End Try

        Return Convert.ToBase64String(bytResult)
    End Function

    ''' <summary>
    ''' Reverses Encrypt with the same key normalization and IV, reading the plaintext through a
    ''' decrypting stream over the Base64-decoded bytes.
    ''' </summary>
    Public Shared Function Decrypt(ByVal sEncryptedValue As String, ByVal sKey As String) As String

        Dim dyIN() As Byte

        Dim dyKey() As Byte

        Dim dyOUT() As Byte

        Dim desRM As New RijndaelManaged

        Dim desEncrypt As CryptoStream

        Dim desStream As MemoryStream

        dyIN = Convert.FromBase64String(sEncryptedValue)


        Dim iLen As Integer
        'make sure the key length is 32
        iLen = Len(sKey)

        If iLen >= 32 Then
            'truncate
            sKey = Strings.Left(sKey, 32)
        Else
            'pad right with X
            iLen = Len(sKey)
            Dim iDif As Integer = 32 - iLen
            sKey = sKey & StrDup(iDif, "X")
        End If

        dyKey = System.Text.Encoding.ASCII.GetBytes(sKey.ToCharArray)
        ' Decrypted data is never longer than the ciphertext, so this buffer is large enough; any
        ' bytes left unread stay zero.
        ReDim dyOUT(dyIN.Length)

        desStream = New MemoryStream(dyIN)


        Try

            desEncrypt = New CryptoStream(desStream, desRM.CreateDecryptor( _
            dyKey, bytIV), CryptoStreamMode.Read)


            desEncrypt.Read(dyOUT, 0, dyOUT.Length)

            desEncrypt.FlushFinalBlock()
            desStream.Close()
            desEncrypt.Close()
        Catch e As Exception

        End Try
        Return System.Text.Encoding.ASCII.GetString(dyOUT)
    End Function

#End Region
End Class
