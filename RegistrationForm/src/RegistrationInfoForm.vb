' Shows registration details (name, e‑mail, included modules) held directly in the form's
' controls, and lets the user start a new registration. Settings the form does not display are
' only carried through to the RegistrationForm it opens. Captions come from AppResources and are
' refreshed whenever MlRuntime raises LanguageChanged. The subscription is made in the constructor
' and removed when the form is disposed.
Imports MlRuntime


Public Class RegistrationInfoForm

#Region "Properties"

    ''' <summary>
    ''' These auto-properties are not shown on this form; they are only copied onto the
    ''' RegistrationForm created in ButtonNewRegistration_Click.
    ''' </summary>
    Public Property TextErrorField() As String

    Public Property TextTitleProject() As String

    Public Property TextRegistrationError() As String

    Public Property TextRegistrationSuccessfull() As String

    Public Property GroupNameProduct() As String

    Public Property GroupProduct() As Int64


    Public Property secredIDstring() As String

    ''' <summary>
    ''' Backed by the label itself, so the value lives in the control rather than in a field.
    ''' </summary>
    Public Property TextRegisteredTo() As String
        Get
            Return LabelRegistrationName.Text
        End Get
        Set(ByVal value As String)
            LabelRegistrationName.Text = value
        End Set
    End Property

    Public Property TextEmail() As String
        Get
            Return LabelEMail.Text
        End Get
        Set(ByVal value As String)
            LabelEMail.Text = value
        End Set
    End Property

    Public Property TextIncludedModules() As String
        Get
            Return RichTextBoxModules.Text
        End Get
        Set(ByVal value As String)
            RichTextBoxModules.Text = value
        End Set
    End Property


#End Region


#Region "Private methods"

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Close()

    End Sub

    ''' <summary>
    ''' Shows the new form modally and disposes it once it returns, then closes this form whatever
    ''' the outcome of the registration.
    ''' </summary>
    Private Sub ButtonNewRegistration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNewRegistration.Click

        With New RegistrationForm
            .GroupNameProduct = Me.GroupNameProduct
            .GroupProduct = Me.GroupProduct
            .secredIDstring = Me.secredIDstring
            .TextErrorField = Me.TextErrorField
            .TextRegistrationError = Me.TextRegistrationError
            .TextRegistrationSuccessfull = Me.TextRegistrationSuccessfull
            .TextTitleProject = Me.TextTitleProject
            .ShowDialog()
            .Dispose()
        End With

        Me.Close()
    End Sub


    ''' <summary>
    ''' Each AppResources.Text call passes a numeric key together with a literal text. This runs
    ''' only when LanguageChanged fires, not at construction.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Me.Text = AppResources.Text(8, "RegistrationInfoForm")
        Me.ButtonClose.Text = AppResources.Text(12, "Fertig")
        Me.ButtonNewRegistration.Text = AppResources.Text(11, "Neue Registrierung")
        Me.LabelModules.Text = AppResources.Text(10, "Module:")
        Me.LabelRegistrationName.Text = AppResources.Text(9, "Registriert auf")
    End Sub

    ''' <summary>
    ''' Removing the handler stops the shared event from keeping this disposed form reachable or
    ''' calling into its released controls.
    ''' </summary>
    Private Sub RegistrationInfoForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
#End Region

    Public Sub New()
        ' Must come before the subscription, since ml_UpdateControls writes to controls that
        ' InitializeComponent creates.
        Me.InitializeComponent()
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
End Class
