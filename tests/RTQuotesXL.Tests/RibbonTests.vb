Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Microsoft.Office.Tools.Ribbon
Imports RTQuotesXLPackage2010
Imports Xunit
Imports Excel = Microsoft.Office.Interop.Excel

' The add-in's ribbon, made as the host example makes it: the Excel stand-in's Application with one workbook,
' ThisAddIn started, the ribbon created through the runtime's factory; clicks raised as Office raises them.
<Collection("RTQuotesXLUi")>
Public Class RibbonTests
    Implements IDisposable

    ''' <summary>
    ''' The UI culture at construction (xUnit makes one instance per fact). Loading the ribbon and
    ''' choosing a language both change it.
    ''' </summary>
    Private ReadOnly _uiCulture As CultureInfo = Thread.CurrentThread.CurrentUICulture
    Private ReadOnly _settings As RTQuotesXLPackage2010.My.MySettings = RTQuotesXLPackage2010.My.MySettings.Default

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Both the thread's UI culture and the default for new threads are reset, so a language
        ' applied here does not reach later facts.
        Thread.CurrentThread.CurrentUICulture = _uiCulture
        CultureInfo.DefaultThreadCurrentUICulture = Nothing
    End Sub

    Private Shared Function CreateRibbon() As RTQuotesXLPackage2010Ribbon
        ' Each call builds its own application and workbook, so the facts share no workbook.
        Dim excelApp As New Excel.Application()
        excelApp.Workbooks.Add()
        ' Visual Basic needs Call to invoke a method on a New expression used as a statement.
        Call New ThisAddIn(excelApp, New Microsoft.Office.Tools.Excel.ApplicationFactory()).Startup()
        Return New RTQuotesXLPackage2010Ribbon()
    End Function

    ''' <summary>A control of the ribbon by name, looked for in its groups and menus.</summary>
    Private Shared Function Find(Of T As RibbonControl)(items As IEnumerable(Of RibbonControl), name As String) As T
        ' Depth-first: an item's own name is checked before its menu is searched, and the first
        ' match wins. Nothing comes back when no item matches, and DirectCast throws if the name
        ' belongs to a control of another type.
        For Each item In items
            If item.Name = name Then Return DirectCast(item, T)
            If TypeOf item Is RibbonMenu Then
                Dim inMenu = Find(Of T)(DirectCast(item, RibbonMenu).Items, name)
                If inMenu IsNot Nothing Then Return inMenu
            End If
        Next
        Return Nothing
    End Function

    Private Shared Function Find(Of T As RibbonControl)(ribbon As RibbonBase, name As String) As T
        ' Only the first group of the first tab is searched.
        Return Find(Of T)(ribbon.Tabs(0).Groups(0).Items, name)
    End Function

    ''' <summary>Loads a ribbon beside culture folders "de" and "fr-CA" (the only ones there).</summary>
    Private Function LoadWithLanguages(savedIndex As Integer) As RTQuotesXLPackage2010Ribbon
        ' CodeBase is a file URI; LocalPath turns it into a path whose directory holds the
        ' add-in's assembly.
        Dim dir As String = Path.GetDirectoryName(New Uri(GetType(RTQuotesXLPackage2010Ribbon).Assembly.CodeBase).LocalPath)
        ' The folders are created empty, and CreateDirectory does nothing if one already exists.
        Directory.CreateDirectory(Path.Combine(dir, "de"))
        Directory.CreateDirectory(Path.Combine(dir, "fr-CA"))
        ' Stored before the ribbon is created, so that PerformLoad reads this index.
        _settings.LanguageIndex = savedIndex
        Dim ribbon = CreateRibbon()
        ' Raises the ribbon's Load as Office would. Load fills the drop-down from the folders and
        ' applies the saved index.
        ribbon.PerformLoad()
        Return ribbon
    End Function

    <Fact>
    Public Sub Load_ListsCultureFoldersAndAppliesSavedLanguage()
        Dim dropDown = Find(Of RibbonDropDown)(LoadWithLanguages(1), "cboxLanguageRTQuotesXL")

        ' The labels are the English display names of the two folder cultures, in list order.
        ' Index 1 is therefore fr-CA, which Load also made the thread's UI culture.
        Assert.Equal({"German", "French (Canada)"}, dropDown.Items.Select(Function(i) i.Label))
        Assert.Equal(1, dropDown.SelectedItemIndex)
        Assert.Equal("fr-CA", Thread.CurrentThread.CurrentUICulture.Name)
        Assert.False(dropDown.Visible)
    End Sub

    <Fact>
    Public Sub LanguageChoice_AppliesAndSavesLanguageAndIndex()
        Dim dropDown = Find(Of RibbonDropDown)(LoadWithLanguages(1), "cboxLanguageRTQuotesXL")
        Dim raised As Integer = 0
        Dim handler As MlRuntime.MlRuntime.LanguageChangedEventHandler = Sub() raised += 1
        AddHandler MlRuntime.MlRuntime.LanguageChanged, handler
        Try
            ' Index 0 is German, the first folder listed.
            dropDown.PerformSelectionChanged(0)
        Finally
            RemoveHandler MlRuntime.MlRuntime.LanguageChanged, handler
        End Try

        Assert.Equal(0, _settings.LanguageIndex)
        Assert.Equal("de", _settings.Language.Name)
        Assert.Equal("de", Thread.CurrentThread.CurrentUICulture.Name)
        ' One selection raises LanguageChanged exactly once.
        Assert.Equal(1, raised)
    End Sub

    ''' <summary>Clicks a button of the ribbon; each window it opens is noted (type, caption, texts) and closed, as a user would.</summary>
    Private Shared Function ClickAndClose(ribbon As RibbonBase, buttonName As String) As List(Of String)
        Dim seen As New List(Of String)
        ' The timer ticks inside the modal loop of whatever the click opens. Each tick records and
        ' closes every open form, so a box followed by a form is seen in order over two ticks.
        Using closer As New System.Windows.Forms.Timer() With {.Interval = 200}
            AddHandler closer.Tick,
                Sub()
                    ' ToList takes a copy first, because Close removes forms from OpenForms while
                    ' it is being iterated.
                    For Each form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form)().ToList()
                        ' Entry format: type name, caption, then the text of each top-level
                        ' control, all joined by "|". Texts of nested controls are not included.
                        seen.Add(form.GetType().Name & "|" & form.Text & "|" & String.Join("|", form.Controls.Cast(Of System.Windows.Forms.Control)().Select(Function(c) c.Text)))
                        form.Close()
                    Next
                End Sub
            closer.Start()
            ' Returns once the windows the click opened are closed, since the click blocks in
            ' their modal loops.
            Find(Of RibbonButton)(ribbon, buttonName).PerformClick()
        End Using
        Return seen
    End Function

    <Fact>
    Public Sub About_ShowsTheAddInsAssemblyInformation()
        ' Assert.Single fails unless exactly one window opened, and it returns that window's
        ' entry.
        Dim shown As String = Assert.Single(ClickAndClose(CreateRibbon(), "btnAbout"))

        Assert.StartsWith("AboutForm|About RTQuotesXL Pro|", shown)
        Assert.Contains("Version 1.0.0.0", shown)
        Assert.Contains("Copyright", shown)
        Assert.Contains("Real-time quotes in Excel worksheets", shown)
    End Sub

    <Fact>
    Public Sub Registration_OpensRegistrationFormForAnUnregisteredCopy()
        Assert.StartsWith("RegistrationForm|", Assert.Single(ClickAndClose(CreateRibbon(), "Registration")))
    End Sub

    <Fact>
    Public Sub Manager_ShowsTrialMessageThenOpensShortForm()
        Dim shown = ClickAndClose(CreateRibbon(), "btnRTQuotesXL")

        ' The trial box is closed first, and only then does the manager's dialog open.
        Assert.Equal(2, shown.Count)
        Assert.StartsWith("MessageBoxForm|", shown(0))
        Assert.StartsWith("RTQuotesXLShortForm|", shown(1))
    End Sub

    ''' <summary>
    ''' Help opens RTQuotesXL.chm beside the add-in (Mono's ShowHelp shows nothing): the file is there and its
    ''' directory names the topics the dialog's "?" opens.
    ''' </summary>
    <Fact>
    Public Sub Help_OpensTheHelpFileBesideTheAddInWithTheDialogsTopics()
        Find(Of RibbonButton)(CreateRibbon(), "btnHelp").PerformClick()

        Dim dir As String = Path.GetDirectoryName(New Uri(GetType(RTQuotesXLPackage2010Ribbon).Assembly.CodeBase).LocalPath)
        ' Read as ASCII so that the file's header and the paths stored inside it can be matched as
        ' text.
        Dim chm As String = System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(Path.Combine(dir, "RTQuotesXL.chm")))
        ' ITSF is the signature that starts a compiled HTML Help file.
        Assert.StartsWith("ITSF", chm)
        For Each topic In {"Introduction", "Tickers", "Parameters", "Preferences"}
            Assert.Contains("/HTMLs/" & topic & ".htm", chm)
        Next
    End Sub

End Class
