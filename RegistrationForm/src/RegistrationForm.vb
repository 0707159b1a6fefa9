' Shows a registration dialog that collects a name, an e-mail and a key code, checks that none is
' empty, and passes them to EncryptData.cReg.Register. The caller fills the message texts, the
' product group name and number, and optionally secredIDstring before showing the form. The
' isError flag links the button handlers to FormClosing: while it is True, closing is cancelled
' and the dialog stays open. Control captions are reloaded from AppResources each time MlRuntime
' raises LanguageChanged.
Imports MlRuntime

Public Class RegistrationForm

#Region "Properties"
    ''' <summary>
    ''' Message template for an empty field; IsFormValid replaces "TEXTREPLICATE" in it with the
    ''' field's label text.
    ''' </summary>
    Public Property TextErrorField() As String
        Get
            Return m_TextErrorField
        End Get
        Set(ByVal value As String)
            m_TextErrorField = value
        End Set
    End Property
    Private m_TextErrorField As String

    Public Property TextTitleProject() As String
        Get
            Return m_TextTitleProject
        End Get
        Set(ByVal value As String)
            m_TextTitleProject = value
        End Set
    End Property
    Private m_TextTitleProject As String

    Public Property TextRegistrationError() As String
        Get
            Return m_TextRegistrationError
        End Get
        Set(ByVal value As String)
            m_TextRegistrationError = value
        End Set
    End Property
    Private m_TextRegistrationError As String

    Public Property TextRegistrationSuccessfull() As String
        Get
            Return m_TextRegistrationSuccessfull
        End Get
        Set(ByVal value As String)
            m_TextRegistrationSuccessfull = value
        End Set
    End Property
    Private m_TextRegistrationSuccessfull As String
#End Region

#Region "Vars"

    ''' <summary>
    ''' Once set True, it stays True until Load, Cancel or a later save with valid fields resets it,
    ''' so every close attempt in between is cancelled.
    ''' </summary>
    Private isError As Boolean
    Public Property GroupNameProduct() As String
        Get
            Return m_GroupNameProduct
        End Get
        Set(ByVal value As String)
            m_GroupNameProduct = value
        End Set
    End Property
    Private m_GroupNameProduct As String

    Public Property GroupProduct() As Long
        Get
            Return m_GroupProduct
        End Get
        Set(ByVal value As Long)
            m_GroupProduct = value
        End Set
    End Property
    Private m_GroupProduct As Long

    Public Property secredIDstring() As String
        Get
            Return m_secredIDstring
        End Get
        Set(ByVal value As String)
            m_secredIDstring = value
        End Set
    End Property
    Private m_secredIDstring As String
#End Region

    Public Sub New()
        InitializeComponent()
        ' The constructor does not call ml_UpdateControls, so the designer captions stay until the
        ' first LanguageChanged.
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf Me.ml_UpdateControls
    End Sub

    ''' <summary>
    ''' Reads only isError; Save and Cancel set it before calling Close so this handler decides
    ''' whether the close goes through.
    ''' </summary>
    Private Sub RegistrationForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If isError Then
            e.Cancel = True
        Else
            e.Cancel = False
        End If

    End Sub

    Private Sub RegistrationForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        isError = False

    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        ' Cleared first so FormClosing lets Cancel close even after a failed save.
        isError = False
        Me.Close()
    End Sub

    Private Sub ButtonSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonSave.Click

        Dim IsOk As Boolean
        Dim CReg As EncryptData.cReg = Nothing

        ' Returning before Close leaves the form open with the first empty field marked and
        ' focused.
        If Not IsFormValid() Then
            isError = True
            Return
        End If

        isError = False

        ' A Nothing secredIDstring selects the one-argument constructor; an empty string still
        ' takes the two-argument one.
        If Me.secredIDstring IsNot Nothing Then
            CReg = New EncryptData.cReg(Me.GroupNameProduct, Me.secredIDstring)
        Else
            CReg = New EncryptData.cReg(Me.GroupNameProduct)
        End If

        ' Copied onto the cReg object before Register is called.
        CReg.GroupProduct = GroupProduct
        ' Arguments go in the order key code, e-mail, name, then an empty string.
        IsOk = CReg.Register(TextBoxKeyKod.Text, TextBoxEMail.Text, TextBoxName.Text, String.Empty)
        If IsOk Then
            MsgBox(TextRegistrationSuccessfull, MsgBoxStyle.OkOnly, TextTitleProject)
        Else
            MsgBox(TextRegistrationError)
            ' Set after the message so the following Close is cancelled and the user can correct
            ' the entries.
            isError = True
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks Name, then E-mail, then Key Code and stops at the first empty one. A field that
    ''' passes has its error cleared only when the check reaches it. Any exception makes it return
    ''' False, the value set at the start.
    ''' </summary>
    Private Function IsFormValid() As Boolean

        Dim MsgError As String

        IsFormValid = False

        Try

            MsgError = Nothing
            If Len(TextBoxName.Text) = 0 Then
                ' With TextErrorField "'TEXTREPLICATE' field is mandatory" and label "Name" this gives
                ' "'Name' field is mandatory"; {field_value} is always blanked because the field is empty.
                MsgError = Replace(Me.TextErrorField, "TEXTREPLICATE", LabelName.Text)
                MsgError = Replace(MsgError, "{field_value}", String.Empty)
                Me.ErrorProvider.SetError(TextBoxName, MsgError)
                TextBoxName.Focus()
                Exit Function
            Else
                ErrorProvider.SetError(TextBoxName, String.Empty)
            End If

            If Len(TextBoxEMail.Text) = 0 Then
                MsgError = Replace(Me.TextErrorField, "TEXTREPLICATE", LabelEMail.Text)
                MsgError = Replace(MsgError, "{field_value}", String.Empty)
                Me.ErrorProvider.SetError(TextBoxEMail, MsgError)
                TextBoxEMail.Focus()
                Exit Function
            Else
                ErrorProvider.SetError(TextBoxEMail, String.Empty)
            End If

            If Len(TextBoxKeyKod.Text) = 0 Then
                MsgError = Replace(Me.TextErrorField, "TEXTREPLICATE", LabelKeyKod.Text)
                MsgError = Replace(MsgError, "{field_value}", String.Empty)
                Me.ErrorProvider.SetError(TextBoxKeyKod, MsgError)
                TextBoxKeyKod.Focus()
                Exit Function
            Else
                ErrorProvider.SetError(TextBoxKeyKod, String.Empty)
            End If

            Return True

        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Removes a field's error as soon as the user types in it, without waiting for the next save.
    ''' </summary>
    Private Sub TextBoxName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxName.TextChanged
        ErrorProvider.SetError(TextBoxName, String.Empty)
    End Sub

    Private Sub TextBoxKeyKod_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxKeyKod.TextChanged
        ErrorProvider.SetError(TextBoxKeyKod, String.Empty)
    End Sub

    Private Sub TextBoxEMail_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxEMail.TextChanged
        ErrorProvider.SetError(TextBoxEMail, String.Empty)
    End Sub

    Private Sub ButtonBuy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonBuy.Click

        ' Passes an empty argument string, so only the page address is handed to Process.Start.
        System.Diagnostics.Process.Start("http://www.vendor.example/desktop/order.html", String.Empty)

    End Sub

    ''' <summary>
    ''' Ids 1 to 7 match the "_1" to "_7" resources. The second argument is used when the current UI
    ''' culture has no such string. Overridable, so derived forms can update their own controls too.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Me.Text = AppResources.Item(1, "Registration")
        ButtonBuy.Text = AppResources.Item(7, "Buy")
        ButtonCancel.Text = AppResources.Item(6, "Cancel")
        ButtonSave.Text = AppResources.Item(5, "OK")
        LabelEMail.Text = AppResources.Item(3, "E-mail")
        LabelKeyKod.Text = AppResources.Item(4, "Key Code")
        LabelName.Text = AppResources.Item(2, "Name")
    End Sub

    ''' <summary>
    ''' Detaching on Disposed stops LanguageChanged from calling ml_UpdateControls on a disposed
    ''' form.
    ''' </summary>
    Private Sub ml_Unhook(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf Me.ml_UpdateControls
    End Sub

End Class
