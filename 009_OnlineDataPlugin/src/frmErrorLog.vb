' Shows a window that collects exceptions and can post them as an error report. Add drops aborts,
' time-outs and a few known messages, shows two known cases as message boxes, and appends the rest
' as timestamped lines before showing the form. Button1 sends the log with a version string and
' the last server used, and Button2 discards it. Closing by the user only hides the form, so the
' log lives on. The window's bounds are saved to the current user's registry on each move or
' resize and restored on load.
Imports Microsoft.Win32
Imports System.Reflection

Partial Public Class frmErrorLog
    Dim m_e As Exception = Nothing
    Public Sub Add(ByVal m_e As Exception)

        ' Filters run in order and each one returns silently, so none of these exceptions reach
        ' the log or a message box.
        If TypeOf (m_e) Is Threading.ThreadAbortException = True Then Exit Sub

        ' Matching uses the full lowercased ToString text, which includes the stack trace and
        ' inner exceptions, so a timeout in an inner exception is dropped too.
        If m_e.ToString.ToLower.Contains("time-out") = True Or m_e.ToString.ToLower.Contains("timed out") = True Then
            Exit Sub
        End If
        ' Unlike the checks around it, this one is case-sensitive.
        If m_e.ToString.Contains("Empty String") = True Then Exit Sub
        If m_e.ToString.ToLower.Contains("respond after a period of time") = True Then Exit Sub
        ' An aborted fetch thread's error: its own message holds both words.
        If m_e.Message.ToLower.Contains("thread") = True And m_e.Message.ToLower.Contains("aborted") = True Then Exit Sub

        ' These two cases are told to the user in a message box and are not added to the log.
        If m_e.ToString.ToLower.Contains("could not be resolved") = True Then
            MsgBox("The server address could not be resolved. This could indicate that the remote server is under maintenance or unavailable." & vbCrLf & vbCrLf & "Full Error:" & vbCrLf & m_e.Message, MsgBoxStyle.Exclamation, "Server Cannot Be Resolved")
        ElseIf m_e.ToString.ToLower.Contains("parameter is not valid") = True Then
            MsgBox("The server didn't respond with an image as expected. Consider using 'Force This URL?' option as a possible fix.", MsgBoxStyle.Exclamation, "Server Response Not Understood")
        Else
            ' Line breaks are stripped so each error is one line, started by a newline and the
            ' time, with no separator before the text.
            TextBox1.Text &= vbCrLf & Now.ToString & m_e.ToString.Replace(vbCrLf, "")
            Me.Show()
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The text is cleared before closing because the close only hides the form.
        TextBox1.Text = ""
        Me.Close()
    End Sub
    Private Function GetVersionString() As String
        Try
            ' Reads the version from this assembly's own file, and any failure falls back to a
            ' fixed string.
            GetVersionString = Assembly.ReflectionOnlyLoadFrom(Assembly.GetExecutingAssembly.Location).GetName.Version.ToString
        Catch
            GetVersionString = "Unknown-Likely-2.1"
        End Try
    End Function
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A blank or whitespace-only log sends nothing.
        If TextBox1.Text.Trim = "" Then Exit Sub
        Dim m_comms As New clsCommunications(Nothing)
        ' The log text and server name are URL-encoded, while the "Last Server: " prefix is sent
        ' as it is.
        Dim strPostData As String = "prog=OnlineDataPlugin-" & GetVersionString() & _
            "-&ex=" & System.Web.HttpUtility.UrlEncode(TextBox1.Text) & _
            "&comments=" & "Last Server: " & System.Web.HttpUtility.UrlEncode(clsUnhandledExceptionHandler.m_LastServerUsed)
        Try
            m_comms.ExecuteUrlTextNoPrg("http://www.errorreports.example/sitetools/AutoReportError.php", strPostData, True)
        Catch ex As Exception
            ' A report that could not be sent is not told as submitted, and the log is kept.
            MsgBox("The error data could not be sent: " & ex.Message, MsgBoxStyle.Exclamation, "Error Data Not Sent")
            Exit Sub
        End Try
        MsgBox("Thank you! The data has been submitted.", MsgBoxStyle.Information, "Thank you!")
        TextBox1.Text = ""
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only an application exit call, a Windows shutdown or Task Manager really close the form. Any
    ''' other close, Me.Close included, is cancelled and the form is hidden, so the same instance
    ''' keeps its text.
    ''' </summary>
    Private Sub frmErrorLog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason <> System.Windows.Forms.CloseReason.ApplicationExitCall Then
            If e.CloseReason <> System.Windows.Forms.CloseReason.WindowsShutDown And _
                e.CloseReason <> System.Windows.Forms.CloseReason.TaskManagerClosing Then
                e.Cancel = True
                Me.Hide()
            End If
        End If
    End Sub

    Private Sub frmErrorLog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Cursor = Cursors.Default
        Try
            ' The key is opened read-only. A missing key or value throws, and the empty Catch
            ' keeps the designer's bounds.
            Dim regMWSettings As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\\MapWindowODP", False)
            If regMWSettings.GetValue(Me.Name & "_x").ToString() <> "" And _
               regMWSettings.GetValue(Me.Name & "_y").ToString() <> "" And _
               regMWSettings.GetValue(Me.Name & "_w").ToString() <> "" And _
                regMWSettings.GetValue(Me.Name & "_h").ToString() <> "" Then
                ' Values are stored as integers, read back as text and parsed with the invariant
                ' culture.
                Me.Location = New Point(Double.Parse(regMWSettings.GetValue(Me.Name & "_x").ToString, System.Globalization.CultureInfo.InvariantCulture), Double.Parse(regMWSettings.GetValue(Me.Name & "_y").ToString, System.Globalization.CultureInfo.InvariantCulture))
                Me.Size = New Size(Double.Parse(regMWSettings.GetValue(Me.Name & "_w").ToString, System.Globalization.CultureInfo.InvariantCulture), Double.Parse(regMWSettings.GetValue(Me.Name & "_h").ToString, System.Globalization.CultureInfo.InvariantCulture))
            End If
        Catch
        End Try
    End Sub
    Private Sub form_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        Dim regOADF As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\\MapWindowODP")
        ' Bounds are saved only while the form is visible and not minimized, so a minimized window
        ' does not overwrite the last normal bounds.
        If Me.Visible = True And Me.WindowState <> FormWindowState.Minimized Then
            regOADF.SetValue(Me.Name & "_x", Me.Location.X)
            regOADF.SetValue(Me.Name & "_y", Me.Location.Y)
            regOADF.SetValue(Me.Name & "_w", Me.Size.Width)
            regOADF.SetValue(Me.Name & "_h", Me.Size.Height)
        End If
        regOADF.Close()
    End Sub

    Private Sub form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' This is the same save as on Move. CreateSubKey opens the key or creates it, and the key
        ' is closed whether or not values were written.
        Dim regOADF As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\\MapWindowODP")
        If Me.Visible = True And Me.WindowState <> FormWindowState.Minimized Then
            regOADF.SetValue(Me.Name & "_x", Me.Location.X)
            regOADF.SetValue(Me.Name & "_y", Me.Location.Y)
            regOADF.SetValue(Me.Name & "_w", Me.Size.Width)
            regOADF.SetValue(Me.Name & "_h", Me.Size.Height)
        End If
        regOADF.Close()
    End Sub
End Class
