Imports System.Reflection
Imports System.Windows.Forms
Imports RTQuotesXLLibrary
Imports Xunit
Imports RegForm = RegistrationForm.RegistrationForm

''' <summary>
''' The ribbon's Registration job: RTQuotesXLManager.RunRegistration on an STA thread, for a product
''' group that is not registered, so it opens RegistrationForm. One timer runs the steps on the shown
''' dialog, one per tick and only while it is open; another answers Mono's message box with OK and
''' keeps its text (two timers, as Mono fires no timer again while its own Tick runs).
''' </summary>
<Collection("RTQuotesXLUi")>
Public Class RegistrationTests
    ''' <summary>
    ''' Texts of the message boxes the boxes timer answered, in order. They are filled on the STA
    ''' thread and read by the facts only after Join has returned.
    ''' </summary>
    Private ReadOnly messages As New List(Of String)

    ''' <summary>The steps not run, plus 1 if the driver had to close the dialog itself.</summary>
    Private Function RunRegistration(ParamArray steps As Action(Of RegForm)()) As Integer
        ' Steps are taken front to back, one per stepper tick. If a step closes the dialog early,
        ' the later steps stay queued and count in the return value.
        Dim pending As New Queue(Of Action(Of RegForm))(steps)
        Dim err As Exception = Nothing
        Dim forced As Integer
        Dim th As New Threading.Thread(
            Sub()
                Try
                    ' Makes a tick that arrives while a step is still running return at once, so
                    ' steps never overlap.
                    Dim busy As Boolean
                    Dim started = Date.Now
                    ' These timers tick only while a message loop on this thread pumps, that is,
                    ' while the dialog or one of its boxes is shown. Using disposes them once
                    ' RunRegistration returns.
                    Using boxes As New Timer With {.Interval = 50}, stepper As New Timer With {.Interval = 50}
                        AddHandler boxes.Tick,
                            Sub()
                                Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(o) o.GetType().Name = "MessageBoxForm" AndAlso o.Visible)
                                If box Is Nothing Then Return
                                messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box)))
                                ' Invokes the box's private OK handler with the box as sender, as
                                ' a click would. The modal loop that showed the box then returns.
                                box.GetType().GetMethod("OkClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(box, {box, EventArgs.Empty})
                            End Sub
                        AddHandler stepper.Tick,
                            Sub()
                                ' Only a visible RegistrationForm is driven. Before it is shown,
                                ' and after it is disposed, the tick does nothing.
                                Dim f = Application.OpenForms.OfType(Of RegForm)().FirstOrDefault(Function(o) o.Visible)
                                If f Is Nothing OrElse busy Then Return
                                busy = True
                                Try
                                    ' While steps remain and under 30 seconds have passed, the
                                    ' next step runs on the form. Otherwise the driver disposes
                                    ' the form and sets forced. Example: three steps ending with
                                    ' Cancel return 0; without the Cancel, a fourth tick finds the
                                    ' dialog still open, disposes it, and the result is 1.
                                    If pending.Count = 0 OrElse (Date.Now - started).TotalSeconds > 30 Then forced = 1 : f.Dispose() Else pending.Dequeue()(f)
                                Catch ex As Exception
                                    ' A failing step is kept for rethrow, and the dialog is
                                    ' disposed so that RunRegistration returns instead of waiting.
                                    err = ex
                                    f.Dispose()
                                End Try
                                busy = False
                            End Sub
                        boxes.Start()
                        stepper.Start()
                        RTQuotesXLManager.GroupNameProduct = "RegistrationTests"
                        Dim culture = Globalization.CultureInfo.CurrentUICulture
                        Dim m As New RTQuotesXLManager(culture) With {.GroupProduct = 64 + 4096}
                        m.RunRegistration()
                    End Using
                Catch ex As Exception
                    err = ex
                End Try
            End Sub)
        ' Windows Forms dialogs need a single-threaded apartment, so the whole run is on a new STA
        ' thread.
        th.SetApartmentState(Threading.ApartmentState.STA)
        th.Start()
        th.Join()
        ' An error from a step or from the manager is rethrown on the test thread, so the fact
        ' fails with its message.
        If err IsNot Nothing Then Throw New Exception(err.Message, err)
        Return pending.Count + forced
    End Function

    <Fact>
    Public Sub EmptyFieldsAreMarkedOneAtATimeAndTheDialogStays()
        Dim marks As New List(Of String)
        ' Each Save with empty fields marks only the first empty one and keeps the dialog open, so
        ' the next step reads that mark. The last step cancels, which leaves no steps and no
        ' forced close.
        Dim left = RunRegistration(
            Sub(f) f.ButtonSave.PerformClick(),
            Sub(f)
                marks.Add(f.ErrorProvider.GetError(f.TextBoxName))
                f.TextBoxName.Text = "A User"
                f.ButtonSave.PerformClick()
            End Sub,
            Sub(f)
                marks.Add(f.ErrorProvider.GetError(f.TextBoxEMail))
                f.TextBoxEMail.Text = "user@mail.example"
                f.ButtonSave.PerformClick()
            End Sub,
            Sub(f)
                marks.Add(f.ErrorProvider.GetError(f.TextBoxKeyKod))
                f.ButtonCancel.PerformClick()
            End Sub)

        Assert.Equal(0, left)
        Assert.Equal({"'Name' field is mandatory ", "'E-mail' field is mandatory ", "'Key Code' field is mandatory "}, marks)
        ' Empty fields are shown only through the error provider, never in a box.
        Assert.Empty(messages)
    End Sub

    <Fact>
    Public Sub MadeUpKeyIsRefusedAndTheDialogKeepsTheValuesTillCancel()
        Dim values As String() = Nothing
        ' The first step saves with a key that is refused. The boxes timer answers the refusal,
        ' and the dialog stays open for the second step.
        Dim left = RunRegistration(
            Sub(f)
                f.TextBoxName.Text = "A User"
                f.TextBoxEMail.Text = "user@mail.example"
                f.TextBoxKeyKod.Text = "0123456789ABCDEF0123"
                f.ButtonSave.PerformClick()
            End Sub,
            Sub(f)
                values = {f.TextBoxName.Text, f.TextBoxEMail.Text, f.TextBoxKeyKod.Text}
                f.ButtonCancel.PerformClick()
            End Sub)

        Assert.Equal(0, left)
        Assert.Equal({"Sorry, your registration information is not valid!"}, messages)
        ' The fields are read after the refusal box closed, and they still hold what was typed.
        Assert.Equal({"A User", "user@mail.example", "0123456789ABCDEF0123"}, values)
    End Sub
End Class
