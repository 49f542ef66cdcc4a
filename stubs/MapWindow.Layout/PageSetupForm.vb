' Stand-in for the layout library's page-setup dialog (MapWindow.Forms.PageSetupForm): it edits
' the paper size and the margins (hundredths of an inch) of the printer settings it is given.
Imports System.Drawing.Printing

Namespace MapWindow.Forms
    Public Class PageSetupForm
        Inherits Form

        Private ReadOnly m_Settings As PrinterSettings
        Private ReadOnly cmbPaperSize As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .DisplayMember = "PaperName", .Width = 200}
        ''' <summary>Left, right, top and bottom margin.</summary>
        Private ReadOnly numMargins() As NumericUpDown = Enumerable.Range(0, 4).Select(Function(i) New NumericUpDown With {.Maximum = 1000, .Width = 60}).ToArray()

        Public Sub New(ByVal Settings As PrinterSettings)
            m_Settings = Settings
            Name = "PageSetupForm"
            Text = "Page Setup"
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(300, 170)
            Dim page As PageSettings = Settings.DefaultPageSettings
            For Each p As PaperSize In Settings.PaperSizes
                cmbPaperSize.Items.Add(p)
                If p.PaperName = page.PaperSize.PaperName Then cmbPaperSize.SelectedItem = p
            Next
            If cmbPaperSize.SelectedIndex < 0 Then cmbPaperSize.SelectedIndex = cmbPaperSize.Items.Add(page.PaperSize)
            Dim m As Margins = page.Margins
            Dim values() As Integer = {m.Left, m.Right, m.Top, m.Bottom}
            Dim captions() As String = {"Left", "Right", "Top", "Bottom"}
            Controls.Add(New Label With {.Text = "Paper size:", .Location = New Point(10, 13), .AutoSize = True})
            cmbPaperSize.Location = New Point(90, 10)
            Controls.Add(cmbPaperSize)
            Controls.Add(New Label With {.Text = "Margins (1/100 in):", .Location = New Point(10, 45), .AutoSize = True})
            For i As Integer = 0 To 3
                Controls.Add(New Label With {.Text = captions(i), .Location = New Point(10 + 140 * (i Mod 2), 73 + 30 * (i \ 2)), .AutoSize = True})
                numMargins(i).Value = values(i)
                numMargins(i).Location = New Point(65 + 140 * (i Mod 2), 70 + 30 * (i \ 2))
                Controls.Add(numMargins(i))
            Next
            Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(130, 135)}
            Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(215, 135)}
            AddHandler btnOK.Click, AddressOf btnOK_Click
            Controls.Add(btnOK)
            Controls.Add(btnCancel)
            AcceptButton = btnOK
            CancelButton = btnCancel
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
            m_Settings.DefaultPageSettings.PaperSize = CType(cmbPaperSize.SelectedItem, PaperSize)
            m_Settings.DefaultPageSettings.Margins = New Margins(CInt(numMargins(0).Value), CInt(numMargins(1).Value), CInt(numMargins(2).Value), CInt(numMargins(3).Value))
        End Sub
    End Class
End Namespace
