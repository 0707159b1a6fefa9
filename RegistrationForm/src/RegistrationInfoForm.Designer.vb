<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegistrationInfoForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RegistrationInfoForm))
        Me.LabelRegistrationName = New System.Windows.Forms.Label()
        Me.LabelModules = New System.Windows.Forms.Label()
        Me.RichTextBoxModules = New System.Windows.Forms.RichTextBox()
        Me.ButtonNewRegistration = New System.Windows.Forms.Button()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.LabelEMail = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LabelRegistrationName
        '
        resources.ApplyResources(Me.LabelRegistrationName, "LabelRegistrationName")
        Me.LabelRegistrationName.Name = "LabelRegistrationName"
        '
        'LabelModules
        '
        resources.ApplyResources(Me.LabelModules, "LabelModules")
        Me.LabelModules.Name = "LabelModules"
        '
        'RichTextBoxModules
        '
        resources.ApplyResources(Me.RichTextBoxModules, "RichTextBoxModules")
        Me.RichTextBoxModules.Name = "RichTextBoxModules"
        Me.RichTextBoxModules.ReadOnly = True
        '
        'ButtonNewRegistration
        '
        resources.ApplyResources(Me.ButtonNewRegistration, "ButtonNewRegistration")
        Me.ButtonNewRegistration.Name = "ButtonNewRegistration"
        Me.ButtonNewRegistration.UseVisualStyleBackColor = True
        '
        'ButtonClose
        '
        Me.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.ButtonClose, "ButtonClose")
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'LabelEMail
        '
        resources.ApplyResources(Me.LabelEMail, "LabelEMail")
        Me.LabelEMail.Name = "LabelEMail"
        '
        'RegistrationInfoForm
        '
        Me.AcceptButton = Me.ButtonClose
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonClose
        Me.Controls.Add(Me.LabelEMail)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.ButtonNewRegistration)
        Me.Controls.Add(Me.RichTextBoxModules)
        Me.Controls.Add(Me.LabelModules)
        Me.Controls.Add(Me.LabelRegistrationName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RegistrationInfoForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelRegistrationName As System.Windows.Forms.Label
    Friend WithEvents LabelModules As System.Windows.Forms.Label
    Friend WithEvents RichTextBoxModules As System.Windows.Forms.RichTextBox
    Friend WithEvents ButtonNewRegistration As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents LabelEMail As System.Windows.Forms.Label
End Class
