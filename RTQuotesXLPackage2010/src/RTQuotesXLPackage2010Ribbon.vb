' Builds an Excel ribbon tab whose buttons drive a quotes-loading manager from an external
' library, and that also offers registration, an update check, an about box, help and a choice of
' interface language. One shared manager, reached through RTQuotes, holds the running instance.
' The manager, start, update-once and new-version paths first stop and clear it, then create a new
' manager with the saved language, set the product group values and run one operation. When that
' operation returns False, the field is cleared again. On load the language drop-down is filled
' from culture-named folders beside the assembly, and the saved choice is selected and applied;
' later selections are written back to the settings.
Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Forms

Public Class RTQuotesXLPackage2010Ribbon
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' 64 + 4096 = 4160; every manager created here gets this as GroupProduct, together with
    ''' GroupNameProduct.
    ''' </summary>
    Private Const GroupProduct As Long = 64 + 4096               'идентификатор продукта - RTQuotesXL Pro
    Private Const GroupNameProduct As String = "RTQuotesXLPro"
    Private Const TitleProduct As String = "RTQuotesXL Pro"
    ''' <summary>
    ''' Shared, so the shared Start/Stop/UpdateOnce methods and every ribbon instance see the same
    ''' manager; Nothing means no manager is currently held.
    ''' </summary>
    Private Shared mRTQuotes As RTQuotesXLLibrary.RTQuotesXLManager

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' MyClass.New calls the parameterless constructor without virtual dispatch, so the
        ' designer controls exist before the ribbon is added to the container.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sits in Finally so the base ribbon is disposed even if disposing the component list
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer.
    Private components As System.ComponentModel.IContainer

    'Component Designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim RibbonDropDownItemImpl1 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl2 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Me.Tab1 = Me.Factory.CreateRibbonTab
        Me.RTQuotesXLPro = Me.Factory.CreateRibbonGroup
        Me.btnRTQuotesXL = Me.Factory.CreateRibbonButton
        Me.btnStartProcess = Me.Factory.CreateRibbonButton
        Me.btnStopProcess = Me.Factory.CreateRibbonButton
        Me.btnRTQuotesXLUpdateOnce = Me.Factory.CreateRibbonButton
        Me.MenuTools = Me.Factory.CreateRibbonMenu
        Me.Registration = Me.Factory.CreateRibbonButton
        Me.btnNewVersion = Me.Factory.CreateRibbonButton
        Me.btnAbout = Me.Factory.CreateRibbonButton
        Me.btnHelp = Me.Factory.CreateRibbonButton
        Me.cboxLanguageRTQuotesXL = Me.Factory.CreateRibbonDropDown
        Me.btnLanguage = Me.Factory.CreateRibbonButton
        Me.Tab1.SuspendLayout()
        Me.RTQuotesXLPro.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tab1
        '
        Me.Tab1.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
        Me.Tab1.Groups.Add(Me.RTQuotesXLPro)
        Me.Tab1.Label = "TabAddIns"
        Me.Tab1.Name = "Tab1"
        '
        'RTQuotesXLPro
        '
        Me.RTQuotesXLPro.Items.Add(Me.btnRTQuotesXL)
        Me.RTQuotesXLPro.Items.Add(Me.btnStartProcess)
        Me.RTQuotesXLPro.Items.Add(Me.btnStopProcess)
        Me.RTQuotesXLPro.Items.Add(Me.btnRTQuotesXLUpdateOnce)
        Me.RTQuotesXLPro.Items.Add(Me.MenuTools)
        Me.RTQuotesXLPro.Items.Add(Me.cboxLanguageRTQuotesXL)
        Me.RTQuotesXLPro.Label = "RTQuotesXL Pro"
        Me.RTQuotesXLPro.Name = "RTQuotesXLPro"
        '
        'btnRTQuotesXL
        '
        Me.btnRTQuotesXL.Label = "RTQuotesXL Manager"
        Me.btnRTQuotesXL.Name = "btnRTQuotesXL"
        '
        'btnStartProcess
        '
        Me.btnStartProcess.Image = My.Resources.Play
        Me.btnStartProcess.Label = "Start Process"
        Me.btnStartProcess.Name = "btnStartProcess"
        Me.btnStartProcess.ShowImage = True
        '
        'btnStopProcess
        '
        Me.btnStopProcess.Image = My.Resources.StopRed
        Me.btnStopProcess.Label = "Stop Process"
        Me.btnStopProcess.Name = "btnStopProcess"
        Me.btnStopProcess.ShowImage = True
        '
        'btnRTQuotesXLUpdateOnce
        '
        Me.btnRTQuotesXLUpdateOnce.Image = My.Resources.Update2
        Me.btnRTQuotesXLUpdateOnce.Label = "Update Once"
        Me.btnRTQuotesXLUpdateOnce.Name = "btnRTQuotesXLUpdateOnce"
        Me.btnRTQuotesXLUpdateOnce.ShowImage = True
        '
        'MenuTools
        '
        Me.MenuTools.Items.Add(Me.Registration)
        Me.MenuTools.Items.Add(Me.btnLanguage)
        Me.MenuTools.Items.Add(Me.btnNewVersion)
        Me.MenuTools.Items.Add(Me.btnAbout)
        Me.MenuTools.Items.Add(Me.btnHelp)
        Me.MenuTools.Label = "Tools"
        Me.MenuTools.Name = "MenuTools"
        '
        'Registration
        '
        Me.Registration.Image = My.Resources.Reg
        Me.Registration.Label = "Registration"
        Me.Registration.Name = "Registration"
        Me.Registration.ShowImage = True
        '
        'btnNewVersion
        '
        Me.btnNewVersion.Image = My.Resources.NewVersion
        Me.btnNewVersion.Label = "Check for new version"
        Me.btnNewVersion.Name = "btnNewVersion"
        Me.btnNewVersion.ShowImage = True
        '
        'btnAbout
        '
        Me.btnAbout.Image = My.Resources.ico859
        Me.btnAbout.Label = "About"
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.ShowImage = True
        '
        'btnHelp
        '
        Me.btnHelp.Image = My.Resources.help
        Me.btnHelp.Label = "Help"
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.ShowImage = True
        '
        'cboxLanguageRTQuotesXL
        '
        RibbonDropDownItemImpl1.Label = "Item0"
        RibbonDropDownItemImpl2.Label = "Item1"
        Me.cboxLanguageRTQuotesXL.Items.Add(RibbonDropDownItemImpl1)
        Me.cboxLanguageRTQuotesXL.Items.Add(RibbonDropDownItemImpl2)
        Me.cboxLanguageRTQuotesXL.Label = "Language"
        Me.cboxLanguageRTQuotesXL.Name = "cboxLanguageRTQuotesXL"
        '
        'btnLanguage
        '
        Me.btnLanguage.Label = "Language"
        Me.btnLanguage.Name = "btnLanguage"
        Me.btnLanguage.ShowImage = True
        Me.btnLanguage.Visible = False
        '
        'RTQuotesXLPackage2010Ribbon
        '
        Me.Name = "RTQuotesXLPackage2010Ribbon"
        Me.RibbonType = "Microsoft.Excel.Workbook"
        Me.Tabs.Add(Me.Tab1)
        Me.Tab1.ResumeLayout(False)
        Me.Tab1.PerformLayout()
        Me.RTQuotesXLPro.ResumeLayout(False)
        Me.RTQuotesXLPro.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' WithEvents is what lets the Handles clauses below attach the click and selection handlers to
    ''' these designer-created controls.
    ''' </summary>
    Friend WithEvents Tab1 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents RTQuotesXLPro As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents btnRTQuotesXL As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnStartProcess As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnStopProcess As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnRTQuotesXLUpdateOnce As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents cboxLanguageRTQuotesXL As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents MenuTools As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Registration As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnAbout As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnHelp As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnNewVersion As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnLanguage As Microsoft.Office.Tools.Ribbon.RibbonButton

    Private Sub RTQuotesXLPackage2010Ribbon_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles Me.Load
        LoadLanguages()
    End Sub

#Region " РЕГИСТРАЦИЯ "
    ''' <summary>
    ''' Uses its own manager and does not store it in RTQuotes, so a running process is neither
    ''' stopped nor replaced. GroupNameProduct is set through the class name because it is a shared
    ''' member, while GroupProduct belongs to the instance; both are set before RunRegistration.
    ''' </summary>
    Private Sub Registration_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Registration.Click
        Dim manager = New RTQuotesXLLibrary.RTQuotesXLManager

        With manager
            RTQuotesXLLibrary.RTQuotesXLManager.GroupNameProduct = GroupNameProduct
            .GroupProduct = GroupProduct
            .RunRegistration()
        End With
    End Sub
#End Region

#Region "ABOUT PRODUCT AND HELP"
    Private Sub btnAbout_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnAbout.Click
        Dim fm As AboutLibrary.AboutForm
        fm = New AboutLibrary.AboutForm()
        ' Hands the form this add-in's assembly information to show; the form is disposed once the
        ' modal dialog closes.
        fm.AssemblyInfoProgect = My.Application.Info
        fm.ShowDialog()
        fm.Dispose()
    End Sub
#End Region

#Region "LANGUAGES"
    Private Sub LoadLanguages()
        'Мы выберем язык, который соответствует нашей культуре, насколько это возможно
        Dim ecmMatch As EnumCultureMatch = EnumCultureMatch.None

        ' CodeBase is a file URI, and Uri.LocalPath turns it into a normal path whose directory
        ' holds the language folders.
        Dim strPath As String = IO.Path.GetDirectoryName(New Uri(Assembly.GetExecutingAssembly().CodeBase).LocalPath)
        ' Ищем возможные варианты для переводов
        Dim lstString As New List(Of String)
        ' Этот вид будет встречаться первым, прежде чем мы проверим больший возможный вариант когда, например, )пробуя fr-CA-L2, мы попробуем fr-CA, потом fr.
        ' Поэтому мы набираем наши самые низкие виды прежде.
        Dim ecmCurrentItem As EnumCultureMatch = EnumCultureMatch.None
        ' Этот объект будет теперь выбратьсиой текущий объект (??) как выбранный, когда мы находим совпадение
        Dim cltSelectedItem As CultureInfo = My.Settings.Language
        ' Short names such as fr are added before region names such as fr-CA, so neutral cultures
        ' take the lower drop-down slots.
        lstString.AddRange(IO.Directory.GetDirectories(strPath, "??"))
        lstString.AddRange(IO.Directory.GetDirectories(strPath, "??-??*"))
        Dim intMatchCount As Int32 = 0
        Dim intCurrentPos As Int32 = 0
        For Each strItem As String In lstString
            Try
                Dim strTag As String = IO.Path.GetFileName(strItem)
                ' A folder name that is not a valid culture throws here. The message box reports
                ' it and intCurrentPos is not advanced, so the next folder reuses that slot.
                Dim cltCurrent As New CultureInfo(strTag)
                ' Fills existing drop-down items by position rather than adding new ones; the
                ' designer creates two items.
                cboxLanguageRTQuotesXL.Items.Item(intCurrentPos).Label = cltCurrent.EnglishName
                cboxLanguageRTQuotesXL.Items.Item(intCurrentPos).Tag = cltCurrent
                If cltSelectedItem.Equals(cltCurrent) Then
                    ecmCurrentItem = EnumCultureMatch.Region
                Else
                    'Запасной вариант - ищем один и тот же язык, например, en-US не равно en-GB, но мы будем использовать его если мы найдем его
                    If cltCurrent.TwoLetterISOLanguageName = cltSelectedItem.TwoLetterISOLanguageName Then
                        If cltCurrent.IsNeutralCulture Then
                            ecmCurrentItem = EnumCultureMatch.Neutral
                        Else
                            ecmCurrentItem = EnumCultureMatch.Language
                        End If
                        ' Relies on the declaration order of EnumCultureMatch, so Region > Neutral
                        ' > Language > None.
                        If ecmCurrentItem > ecmMatch Then  'Язык точного соответствия выигрывает у нейтрального, который выигрывает у двух букв
                            ecmMatch = ecmCurrentItem
                        End If
                        ' Мы подсчитываем количество возможных языков ко вариантам
                        intMatchCount += 1
                    End If
                End If
                intCurrentPos += 1
            Catch ex As Exception
                MsgBox(ex.Message, , TitleProduct)
            End Try
        Next

        ' The saved index is a slot position, so it points to the same culture only while the same
        ' folders are found in the same order.
        cboxLanguageRTQuotesXL.SelectedItemIndex = My.Settings.LanguageIndex  'Запомним, что был ранее выбран язык

        ' Tag holds the CultureInfo stored in the loop above for that slot.
        LanguageManager.ChangeInterfaceLanguage(cboxLanguageRTQuotesXL.SelectedItem.Tag)

        ' The drop-down stays hidden until btnLanguage toggles it.
        cboxLanguageRTQuotesXL.Visible = False
    End Sub

    'Выбор языка
    Private Sub cboxLanguage_SelectionChanged(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cboxLanguageRTQuotesXL.SelectionChanged
        LanguageManager.ChangeInterfaceLanguage(cboxLanguageRTQuotesXL.SelectedItem.Tag)

        ' The index and the culture are both saved. The index restores the selection on the next
        ' load, and the culture is what each new manager is built with.
        My.Settings.LanguageIndex = cboxLanguageRTQuotesXL.SelectedItemIndex
        My.Settings.Language = cboxLanguageRTQuotesXL.SelectedItem.Tag
        My.Settings.Save()

        cboxLanguageRTQuotesXL.Visible = False
    End Sub

    ''' <summary>
    ''' Declaration order gives None = 0, Language = 1, Neutral = 2 and Region = 3. Example: with
    ''' fr-CA saved and folders fr then fr-FR, fr yields Neutral, raising the best match to 2 and
    ''' the count to 1. fr-FR then yields Language (1), which is not greater, so the best match
    ''' stays Neutral and the count becomes 2. An exact fr-CA folder sets Region without reaching
    ''' that comparison.
    ''' </summary>
    Public Enum EnumCultureMatch
        None
        Language    'Same language, different area
        Neutral     'Same language
        Region      'Same language, Same area
    End Enum
#End Region

    ''' <summary>
    ''' Shared accessor for the single manager field; the Start, Stop and UpdateOnce methods read
    ''' and replace it.
    ''' </summary>
    Public Shared Property RTQuotes() As RTQuotesXLLibrary.RTQuotesXLManager
        Get
            Return mRTQuotes
        End Get
        Set(value As RTQuotesXLLibrary.RTQuotesXLManager)
            mRTQuotes = value
        End Set
    End Property


#Region " ПРОГРАММА ЗАГРУЗКИ ДАННЫХ RTQuotesXL "
    Private Sub btnRTQuotesXL_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnRTQuotesXL.Click
        ' Stops and clears any current manager first, so the field is never overwritten while one
        ' is still running in real time.
        StopProcessRTQuotesXL()

        'Создаем экземпляр и запускаем программу RTQuotesXL
        RTQuotes = New RTQuotesXLLibrary.RTQuotesXLManager(My.Settings.Language)
        With RTQuotes
            RTQuotesXLLibrary.RTQuotesXLManager.GroupNameProduct = GroupNameProduct
            .GroupProduct = GroupProduct
            ' On a False result the new manager is dropped, so a later stop call skips it.
            If Not .RunManager() Then
                RTQuotes = Nothing
            End If
        End With
    End Sub
#End Region

#Region " ОСТАНОВИТЬ ПРОЦЕСС ЗАГРУЗКИ ДАННЫХ "
    Private Sub btnStopProcess_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnStopProcess.Click
        StopProcessRTQuotesXL()

        'Изменение состояния кнопок
        Me.btnStartProcess.Enabled = True
    End Sub

    ''' <summary>
    ''' Shared, so it can be called without a ribbon instance. Afterwards RTQuotes is always
    ''' Nothing, whether or not a manager existed.
    ''' </summary>
    Public Shared Sub StopProcessRTQuotesXL()
        If RTQuotes IsNot Nothing Then
            RTQuotes.StopRealTime()
            RTQuotes = Nothing
        End If
    End Sub
#End Region

#Region " ЗАПУСТИТЬ ПРОЦЕСС ЗАГРУЗКИ ДАННЫХ "
    Private Sub btnStartProcess_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnStartProcess.Click
        StartProcessRTQuotesXL()
    End Sub

    Public Shared Sub StartProcessRTQuotesXL()
        StopProcessRTQuotesXL()

        'Создаем экземпляр и запускаем программу RTQuotesXL
        RTQuotes = New RTQuotesXLLibrary.RTQuotesXLManager(My.Settings.Language)
        With RTQuotes
            RTQuotesXLLibrary.RTQuotesXLManager.GroupNameProduct = GroupNameProduct
            .GroupProduct = GroupProduct
            If Not .RunStartProcess() Then
                RTQuotes = Nothing
            End If
        End With
    End Sub
#End Region

#Region " AUTOUPDATE"
    Private Sub btnNewVersion_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnNewVersion.Click
        StopProcessRTQuotesXL()

        ' StopProcessRTQuotesXL has just left RTQuotes as Nothing, so a new manager is always
        ' created here.
        If RTQuotes Is Nothing Then
            'Создаем экземпляр и запускаем программу RTQuotesXL
            RTQuotes = New RTQuotesXLLibrary.RTQuotesXLManager(My.Settings.Language)
        End If

        With RTQuotes
            RTQuotesXLLibrary.RTQuotesXLManager.GroupNameProduct = GroupNameProduct
            .GroupProduct = GroupProduct
            .RunAutoupdate(True)
            ' Cleared whatever RunAutoupdate does, so the update manager is never kept as the
            ' running one.
            RTQuotes = Nothing
        End With
    End Sub
#End Region

#Region "Update Once"
    Private Sub btnRTQuotesXLUpdateOnce_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnRTQuotesXLUpdateOnce.Click
        UpdateOnceProcess()
    End Sub

    ''' <summary>
    ''' Same sequence as StartProcessRTQuotesXL: stop the old manager, create one with the saved
    ''' language, set the group values, run, and clear on False.
    ''' </summary>
    Public Shared Sub UpdateOnceProcess()
        StopProcessRTQuotesXL()

        'Создаем экземпляр и запускаем программу RTQuotesXL
        RTQuotes = New RTQuotesXLLibrary.RTQuotesXLManager(My.Settings.Language)
        With RTQuotes
            RTQuotesXLLibrary.RTQuotesXLManager.GroupNameProduct = GroupNameProduct
            .GroupProduct = GroupProduct
            If Not .RunUpdateOnce() Then
                RTQuotes = Nothing
            End If
        End With
    End Sub
#End Region

    Private Sub btnLanguage_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnLanguage.Click
        ' Only shows or hides the drop-down; selecting an item in it hides it again.
        cboxLanguageRTQuotesXL.Visible = Not cboxLanguageRTQuotesXL.Visible
    End Sub

#Region "HELP"
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnHelp.Click
        Dim openPath As String

        ' Looks for RTQuotesXL.chm in the assembly's folder, converting the CodeBase URI to a
        ' local path the same way LoadLanguages does.
        openPath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(New Uri(Assembly.GetExecutingAssembly().GetName().CodeBase).LocalPath), "RTQuotesXL.chm")

        ' Display the help.
        Help.ShowHelp(Nothing, openPath, HelpNavigator.TableOfContents)
    End Sub
#End Region

End Class
