' Lets the user edit the plugin's configuration options, which are held on the plugin object
' passed to the constructor. Load copies those options into the controls and restores the window's
' last position and size from the current user's registry. Move and Resize keep that stored
' position and size up to date. Button1 checks the three numeric fields and then writes every
' option back, while Button2 closes without saving.
Imports System.Globalization.CultureInfo

Partial Public Class frmConfigOpts

    ''' <summary>
    ''' Set only by the constructor; Load and Button1_Click both use ConfigOpts on it.
    ''' </summary>
    Private m_MainPlugin As clsODPMWInterface

    Private Sub frmConfigOpts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Get the current values of the settings and preferences
        txtMaxAttrLength.Text = m_MainPlugin.ConfigOpts.MAXFIELDVALUELENGTH.ToString
        txtMaxPreviewFeatures.Text = m_MainPlugin.ConfigOpts.PREVIEWMAXFEATURES.ToString
        ' ACTIONTIMEOUT is held in milliseconds but shown in seconds in the current culture, as Save
        ' reads it, so 30000 displays as 30 and 1500 as 1.5 (1,5 with a decimal comma).
        txtTimeout.Text = (m_MainPlugin.ConfigOpts.ACTIONTIMEOUT / 1000).ToString

        txtProxyServer.Text = m_MainPlugin.ConfigOpts.PROXYSERVER
        ' A NumericUpDown rejects a Value outside its Minimum to Maximum range, so a stored port
        ' outside that range makes this assignment throw.
        nudProxyPort.Value = m_MainPlugin.ConfigOpts.PROXYPORT
        txtProxyUsername.Text = m_MainPlugin.ConfigOpts.PROXYUSERNAME
        txtProxyPassword.Text = m_MainPlugin.ConfigOpts.PROXYPASSWORD

        'Try to the position and size of the form from the registry
        Dim rkScalarValue As Microsoft.Win32.RegistryKey

        ' Any failure here is ignored and the designer's default placement is kept. This covers a
        ' missing key (OpenSubKey returns Nothing), a missing value (GetValue returns Nothing) and
        ' an unparsable number.
        Try

            rkScalarValue = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\MapWindowODP", False)
            ' All four values must be non-empty before either Location or Size is applied, so a
            ' partial record is never used. VB's And evaluates every operand.
            If (Not rkScalarValue.GetValue(Me.Name & "_x").ToString = "") And _
                (Not rkScalarValue.GetValue(Me.Name & "_y").ToString = "") And _
                (Not rkScalarValue.GetValue(Me.Name & "_w").ToString = "") And _
                (Not rkScalarValue.GetValue(Me.Name & "_h").ToString = "") Then

                ' Move and Resize store these values as integers, so parsing with the invariant
                ' culture does not depend on the user's locale.
                Me.Location = New Point(Double.Parse(rkScalarValue.GetValue(Me.Name & "_x").ToString, InvariantCulture), Double.Parse(rkScalarValue.GetValue(Me.Name & "_y").ToString, InvariantCulture))
                Me.Size = New Size(Double.Parse(rkScalarValue.GetValue(Me.Name & "_w").ToString, InvariantCulture), Double.Parse(rkScalarValue.GetValue(Me.Name & "_h").ToString, InvariantCulture))
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Closes without writing anything, so the edits are discarded.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub form_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move

        Dim rkScalarValue As Microsoft.Win32.RegistryKey
        rkScalarValue = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\MapWindowODP")
        ' A minimized or hidden form reports a placement that is not worth restoring, so nothing
        ' is stored in that state.
        If Me.Visible And Not Me.WindowState = FormWindowState.Minimized Then
            rkScalarValue.SetValue(Me.Name & "_x", Me.Location.X)
            rkScalarValue.SetValue(Me.Name & "_y", Me.Location.Y)
            rkScalarValue.SetValue(Me.Name & "_w", Me.Size.Width)
            rkScalarValue.SetValue(Me.Name & "_h", Me.Size.Height)
        End If
        rkScalarValue.Close()
    End Sub
    ''' <summary>
    ''' Does the same as form_Move, so the stored record stays complete whichever event fires.
    ''' </summary>
    Private Sub form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Dim rkScalarValue As Microsoft.Win32.RegistryKey
        rkScalarValue = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\MapWindowODP")
        If Me.Visible And Not Me.WindowState = FormWindowState.Minimized Then
            rkScalarValue.SetValue(Me.Name & "_x", Me.Location.X)
            rkScalarValue.SetValue(Me.Name & "_y", Me.Location.Y)
            rkScalarValue.SetValue(Me.Name & "_w", Me.Size.Width)
            rkScalarValue.SetValue(Me.Name & "_h", Me.Size.Height)
        End If
        rkScalarValue.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        'Check to see that valid values have been entered
        If Not IsNumeric(txtMaxAttrLength.Text) Then
            MsgBox("Please enter only numbers for the maximum attribute value length.", MsgBoxStyle.Exclamation, "Numbers Only, Please!")
            Exit Sub
        End If

        If Not IsNumeric(txtMaxPreviewFeatures.Text) Then
            MsgBox("Please enter only numbers for the maximum number of preview features.", MsgBoxStyle.Exclamation, "Numbers Only, Please!")
            Exit Sub
        End If

        If Not IsNumeric(txtTimeout.Text) Then
            MsgBox("Please enter only numbers for the communications timeout.", MsgBoxStyle.Exclamation, "Numbers Only, Please!")
            Exit Sub
        End If

        ' Nothing is written until all three numeric checks pass, so a failed check leaves every
        ' setting unchanged. The numbers are read in the current culture, as IsNumeric checks them
        ' and Load shows them.
        m_MainPlugin.ConfigOpts.MAXFIELDVALUELENGTH = CInt(Math.Abs(Double.Parse(txtMaxAttrLength.Text, CurrentCulture)))
        m_MainPlugin.ConfigOpts.PREVIEWMAXFEATURES = CInt(Math.Abs(Double.Parse(txtMaxPreviewFeatures.Text, CurrentCulture)))
        m_MainPlugin.ConfigOpts.ACTIONTIMEOUT = CInt(1000 * Math.Abs(Double.Parse(txtTimeout.Text, CurrentCulture)))
        m_MainPlugin.ConfigOpts.PROXYSERVER = txtProxyServer.Text
        m_MainPlugin.ConfigOpts.PROXYPORT = nudProxyPort.Value
        m_MainPlugin.ConfigOpts.PROXYUSERNAME = txtProxyUsername.Text
        m_MainPlugin.ConfigOpts.PROXYPASSWORD = txtProxyPassword.Text

        Me.Close()
    End Sub

    ''' <summary>
    ''' InitializeComponent builds the controls first. The Load handler runs later, when the form is
    ''' shown, and by then m_MainPlugin has been set.
    ''' </summary>
    Public Sub New(ByVal MainPlugin As clsODPMWInterface)

        Me.InitializeComponent()

        m_MainPlugin = MainPlugin
    End Sub
End Class
