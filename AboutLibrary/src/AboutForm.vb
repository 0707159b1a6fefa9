' The maker's About box (its library is not to be had; written here from the ribbon's About
' button): shows the title, version, copyright and description of the assembly information it is given.
Public Class AboutForm
    Inherits Form

    Private ReadOnly LabelTitle As New Label()
    Private ReadOnly LabelVersion As New Label()
    Private ReadOnly LabelCopyright As New Label()
    Private ReadOnly TextBoxDescription As New TextBox()
    Private ReadOnly ButtonOK As New Button()

    ''' <summary>The assembly information shown (the caller passes My.Application.Info).</summary>
    Public Property AssemblyInfoProgect As ApplicationServices.AssemblyInfo

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(400, 220)

        Dim y As Integer = 12
        For Each lbl As Label In New Label() {LabelTitle, LabelVersion, LabelCopyright}
            lbl.SetBounds(12, y, 376, 20)
            y += 26
            Me.Controls.Add(lbl)
        Next
        LabelTitle.Font = New Font(Me.Font, FontStyle.Bold)

        TextBoxDescription.Multiline = True
        TextBoxDescription.ReadOnly = True
        TextBoxDescription.ScrollBars = ScrollBars.Vertical
        TextBoxDescription.SetBounds(12, y, 376, 180 - y)
        Me.Controls.Add(TextBoxDescription)

        ButtonOK.Text = "OK"
        ButtonOK.DialogResult = DialogResult.OK
        ButtonOK.SetBounds(313, 188, 75, 24)
        Me.Controls.Add(ButtonOK)
        Me.AcceptButton = ButtonOK
        Me.CancelButton = ButtonOK
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        If AssemblyInfoProgect IsNot Nothing Then
            With AssemblyInfoProgect
                Me.Text = "About " & .Title
                LabelTitle.Text = .Title
                LabelVersion.Text = "Version " & .Version.ToString()
                LabelCopyright.Text = .Copyright
                TextBoxDescription.Text = .Description
            End With
        End If
        MyBase.OnLoad(e)
    End Sub

End Class
