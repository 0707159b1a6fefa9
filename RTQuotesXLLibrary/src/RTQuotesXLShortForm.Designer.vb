<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RTQuotesXLShortForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RTQuotesXLShortForm))
        Me.ButtonStart = New System.Windows.Forms.Button()
        Me.TabDownloader = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.GroupBoxGorizontal = New System.Windows.Forms.GroupBox()
        Me.btnSymbolLookup = New System.Windows.Forms.LinkLabel()
        Me.LabelCommentDataSource = New System.Windows.Forms.Label()
        Me.ComboBoxSourceOfData = New System.Windows.Forms.ComboBox()
        Me.LabelSourceOfData = New System.Windows.Forms.Label()
        Me.ButtonExport = New System.Windows.Forms.Button()
        Me.ButtonImport = New System.Windows.Forms.Button()
        Me.DataGridViewTickers = New System.Windows.Forms.DataGridView()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.ButtonDeleteAll = New System.Windows.Forms.Button()
        Me.ButtonDelete = New System.Windows.Forms.Button()
        Me.ButtonDown = New System.Windows.Forms.Button()
        Me.ButtonUp = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.LabelOutputData = New System.Windows.Forms.Label()
        Me.DataGridViewFields = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.NumericUpDownUpdate = New System.Windows.Forms.ComboBox()
        Me.CheckBoxEnableLogging = New System.Windows.Forms.CheckBox()
        Me.GroupBoxVerticalTapes = New System.Windows.Forms.GroupBox()
        Me.TextBoxVerticalOutputSheetName = New System.Windows.Forms.TextBox()
        Me.LabelVerticalOutputSheetName = New System.Windows.Forms.Label()
        Me.CheckBoxFormatConditions = New System.Windows.Forms.CheckBox()
        Me.NumericUpDownLimitRows = New System.Windows.Forms.NumericUpDown()
        Me.CheckBoxLimitNumberOfRowsTo = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAddVerticalQuotes = New System.Windows.Forms.CheckBox()
        Me.LabelSeconds = New System.Windows.Forms.Label()
        Me.LabelUpdateSeconds = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.cbLanguage = New System.Windows.Forms.ComboBox()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.ButtonOff = New System.Windows.Forms.Button()
        Me.ButtonOn = New System.Windows.Forms.Button()
        Me.LabelTableStyle = New System.Windows.Forms.Label()
        Me.LabelQuotesIndicatorColor = New System.Windows.Forms.Label()
        Me.ComboBoxTableStyle = New System.Windows.Forms.ComboBox()
        Me.TextBoxOutputSheetName = New System.Windows.Forms.TextBox()
        Me.LabelOutputSheetName = New System.Windows.Forms.Label()
        Me.btnRestoreDefaultSettings = New System.Windows.Forms.Button()
        Me.lblDecimalPlaces = New System.Windows.Forms.Label()
        Me.NumericUpDownPredictionDecimalPlaces = New System.Windows.Forms.NumericUpDown()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.lnkAlphaVantage = New System.Windows.Forms.LinkLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtApiKey = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CD1 = New System.Windows.Forms.ColorDialog()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.ButtonHelp = New System.Windows.Forms.Button()
        Me.TabDownloader.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBoxGorizontal.SuspendLayout()
        CType(Me.DataGridViewTickers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.DataGridViewFields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.GroupBoxVerticalTapes.SuspendLayout()
        CType(Me.NumericUpDownLimitRows, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        CType(Me.NumericUpDownPredictionDecimalPlaces, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonStart
        '
        resources.ApplyResources(Me.ButtonStart, "ButtonStart")
        Me.ButtonStart.Name = "ButtonStart"
        Me.ButtonStart.UseVisualStyleBackColor = True
        '
        'TabDownloader
        '
        resources.ApplyResources(Me.TabDownloader, "TabDownloader")
        Me.TabDownloader.Controls.Add(Me.TabPage1)
        Me.TabDownloader.Controls.Add(Me.TabPage2)
        Me.TabDownloader.Controls.Add(Me.TabPage4)
        Me.TabDownloader.Controls.Add(Me.TabPage3)
        Me.TabDownloader.Name = "TabDownloader"
        Me.TabDownloader.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TableLayoutPanel2)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        resources.ApplyResources(Me.TableLayoutPanel2, "TableLayoutPanel2")
        Me.TableLayoutPanel2.Controls.Add(Me.Panel3, 0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.GroupBoxGorizontal)
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'GroupBoxGorizontal
        '
        Me.GroupBoxGorizontal.Controls.Add(Me.btnSymbolLookup)
        Me.GroupBoxGorizontal.Controls.Add(Me.LabelCommentDataSource)
        Me.GroupBoxGorizontal.Controls.Add(Me.ComboBoxSourceOfData)
        Me.GroupBoxGorizontal.Controls.Add(Me.LabelSourceOfData)
        Me.GroupBoxGorizontal.Controls.Add(Me.ButtonExport)
        Me.GroupBoxGorizontal.Controls.Add(Me.ButtonImport)
        Me.GroupBoxGorizontal.Controls.Add(Me.DataGridViewTickers)
        Me.GroupBoxGorizontal.Controls.Add(Me.lblCount)
        Me.GroupBoxGorizontal.Controls.Add(Me.ButtonDeleteAll)
        Me.GroupBoxGorizontal.Controls.Add(Me.ButtonDelete)
        Me.GroupBoxGorizontal.Controls.Add(Me.ButtonDown)
        Me.GroupBoxGorizontal.Controls.Add(Me.ButtonUp)
        resources.ApplyResources(Me.GroupBoxGorizontal, "GroupBoxGorizontal")
        Me.GroupBoxGorizontal.Name = "GroupBoxGorizontal"
        Me.GroupBoxGorizontal.TabStop = False
        '
        'btnSymbolLookup
        '
        resources.ApplyResources(Me.btnSymbolLookup, "btnSymbolLookup")
        Me.btnSymbolLookup.Name = "btnSymbolLookup"
        Me.btnSymbolLookup.TabStop = True
        '
        'LabelCommentDataSource
        '
        resources.ApplyResources(Me.LabelCommentDataSource, "LabelCommentDataSource")
        Me.LabelCommentDataSource.Name = "LabelCommentDataSource"
        '
        'ComboBoxSourceOfData
        '
        resources.ApplyResources(Me.ComboBoxSourceOfData, "ComboBoxSourceOfData")
        Me.ComboBoxSourceOfData.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSourceOfData.FormattingEnabled = True
        Me.ComboBoxSourceOfData.Items.AddRange(New Object() {resources.GetString("ComboBoxSourceOfData.Items"), resources.GetString("ComboBoxSourceOfData.Items1")})
        Me.ComboBoxSourceOfData.Name = "ComboBoxSourceOfData"
        '
        'LabelSourceOfData
        '
        resources.ApplyResources(Me.LabelSourceOfData, "LabelSourceOfData")
        Me.LabelSourceOfData.Name = "LabelSourceOfData"
        '
        'ButtonExport
        '
        resources.ApplyResources(Me.ButtonExport, "ButtonExport")
        Me.ButtonExport.Name = "ButtonExport"
        Me.ButtonExport.UseVisualStyleBackColor = True
        '
        'ButtonImport
        '
        resources.ApplyResources(Me.ButtonImport, "ButtonImport")
        Me.ButtonImport.Name = "ButtonImport"
        Me.ButtonImport.UseVisualStyleBackColor = True
        '
        'DataGridViewTickers
        '
        resources.ApplyResources(Me.DataGridViewTickers, "DataGridViewTickers")
        Me.DataGridViewTickers.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DataGridViewTickers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewTickers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column4})
        Me.DataGridViewTickers.Name = "DataGridViewTickers"
        '
        'Column4
        '
        resources.ApplyResources(Me.Column4, "Column4")
        Me.Column4.Name = "Column4"
        '
        'lblCount
        '
        resources.ApplyResources(Me.lblCount, "lblCount")
        Me.lblCount.Name = "lblCount"
        '
        'ButtonDeleteAll
        '
        resources.ApplyResources(Me.ButtonDeleteAll, "ButtonDeleteAll")
        Me.ButtonDeleteAll.Name = "ButtonDeleteAll"
        Me.ButtonDeleteAll.UseVisualStyleBackColor = True
        '
        'ButtonDelete
        '
        resources.ApplyResources(Me.ButtonDelete, "ButtonDelete")
        Me.ButtonDelete.Image = Global.RTQuotesXLLibrary.My.Resources.Resources.Del
        Me.ButtonDelete.Name = "ButtonDelete"
        Me.ButtonDelete.UseVisualStyleBackColor = True
        '
        'ButtonDown
        '
        resources.ApplyResources(Me.ButtonDown, "ButtonDown")
        Me.ButtonDown.Image = Global.RTQuotesXLLibrary.My.Resources.Resources.Down
        Me.ButtonDown.Name = "ButtonDown"
        Me.ButtonDown.UseVisualStyleBackColor = True
        '
        'ButtonUp
        '
        resources.ApplyResources(Me.ButtonUp, "ButtonUp")
        Me.ButtonUp.Image = Global.RTQuotesXLLibrary.My.Resources.Resources.Up
        Me.ButtonUp.Name = "ButtonUp"
        Me.ButtonUp.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.LabelOutputData)
        Me.TabPage2.Controls.Add(Me.DataGridViewFields)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'LabelOutputData
        '
        resources.ApplyResources(Me.LabelOutputData, "LabelOutputData")
        Me.LabelOutputData.Name = "LabelOutputData"
        '
        'DataGridViewFields
        '
        Me.DataGridViewFields.AllowUserToAddRows = False
        Me.DataGridViewFields.AllowUserToDeleteRows = False
        resources.ApplyResources(Me.DataGridViewFields, "DataGridViewFields")
        Me.DataGridViewFields.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DataGridViewFields.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewFields.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3})
        Me.DataGridViewFields.MultiSelect = False
        Me.DataGridViewFields.Name = "DataGridViewFields"
        '
        'Column1
        '
        Me.Column1.Frozen = True
        resources.ApplyResources(Me.Column1, "Column1")
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column2
        '
        resources.ApplyResources(Me.Column2, "Column2")
        Me.Column2.Name = "Column2"
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'Column3
        '
        resources.ApplyResources(Me.Column3, "Column3")
        Me.Column3.Name = "Column3"
        Me.Column3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.NumericUpDownUpdate)
        Me.TabPage4.Controls.Add(Me.CheckBoxEnableLogging)
        Me.TabPage4.Controls.Add(Me.GroupBoxVerticalTapes)
        Me.TabPage4.Controls.Add(Me.LabelSeconds)
        Me.TabPage4.Controls.Add(Me.LabelUpdateSeconds)
        Me.TabPage4.Controls.Add(Me.Panel4)
        Me.TabPage4.Controls.Add(Me.ButtonOff)
        Me.TabPage4.Controls.Add(Me.ButtonOn)
        Me.TabPage4.Controls.Add(Me.LabelTableStyle)
        Me.TabPage4.Controls.Add(Me.LabelQuotesIndicatorColor)
        Me.TabPage4.Controls.Add(Me.ComboBoxTableStyle)
        Me.TabPage4.Controls.Add(Me.TextBoxOutputSheetName)
        Me.TabPage4.Controls.Add(Me.LabelOutputSheetName)
        Me.TabPage4.Controls.Add(Me.btnRestoreDefaultSettings)
        Me.TabPage4.Controls.Add(Me.lblDecimalPlaces)
        Me.TabPage4.Controls.Add(Me.NumericUpDownPredictionDecimalPlaces)
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'NumericUpDownUpdate
        '
        Me.NumericUpDownUpdate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NumericUpDownUpdate.FormattingEnabled = True
        Me.NumericUpDownUpdate.Items.AddRange(New Object() {resources.GetString("NumericUpDownUpdate.Items"), resources.GetString("NumericUpDownUpdate.Items1"), resources.GetString("NumericUpDownUpdate.Items2"), resources.GetString("NumericUpDownUpdate.Items3"), resources.GetString("NumericUpDownUpdate.Items4")})
        resources.ApplyResources(Me.NumericUpDownUpdate, "NumericUpDownUpdate")
        Me.NumericUpDownUpdate.Name = "NumericUpDownUpdate"
        '
        'CheckBoxEnableLogging
        '
        resources.ApplyResources(Me.CheckBoxEnableLogging, "CheckBoxEnableLogging")
        Me.CheckBoxEnableLogging.Checked = True
        Me.CheckBoxEnableLogging.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxEnableLogging.Name = "CheckBoxEnableLogging"
        Me.CheckBoxEnableLogging.UseVisualStyleBackColor = True
        '
        'GroupBoxVerticalTapes
        '
        resources.ApplyResources(Me.GroupBoxVerticalTapes, "GroupBoxVerticalTapes")
        Me.GroupBoxVerticalTapes.Controls.Add(Me.TextBoxVerticalOutputSheetName)
        Me.GroupBoxVerticalTapes.Controls.Add(Me.LabelVerticalOutputSheetName)
        Me.GroupBoxVerticalTapes.Controls.Add(Me.CheckBoxFormatConditions)
        Me.GroupBoxVerticalTapes.Controls.Add(Me.NumericUpDownLimitRows)
        Me.GroupBoxVerticalTapes.Controls.Add(Me.CheckBoxLimitNumberOfRowsTo)
        Me.GroupBoxVerticalTapes.Controls.Add(Me.CheckBoxAddVerticalQuotes)
        Me.GroupBoxVerticalTapes.Name = "GroupBoxVerticalTapes"
        Me.GroupBoxVerticalTapes.TabStop = False
        '
        'TextBoxVerticalOutputSheetName
        '
        resources.ApplyResources(Me.TextBoxVerticalOutputSheetName, "TextBoxVerticalOutputSheetName")
        Me.TextBoxVerticalOutputSheetName.Name = "TextBoxVerticalOutputSheetName"
        '
        'LabelVerticalOutputSheetName
        '
        resources.ApplyResources(Me.LabelVerticalOutputSheetName, "LabelVerticalOutputSheetName")
        Me.LabelVerticalOutputSheetName.Name = "LabelVerticalOutputSheetName"
        '
        'CheckBoxFormatConditions
        '
        resources.ApplyResources(Me.CheckBoxFormatConditions, "CheckBoxFormatConditions")
        Me.CheckBoxFormatConditions.Name = "CheckBoxFormatConditions"
        Me.CheckBoxFormatConditions.UseVisualStyleBackColor = True
        '
        'NumericUpDownLimitRows
        '
        resources.ApplyResources(Me.NumericUpDownLimitRows, "NumericUpDownLimitRows")
        Me.NumericUpDownLimitRows.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.NumericUpDownLimitRows.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDownLimitRows.Name = "NumericUpDownLimitRows"
        Me.NumericUpDownLimitRows.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'CheckBoxLimitNumberOfRowsTo
        '
        resources.ApplyResources(Me.CheckBoxLimitNumberOfRowsTo, "CheckBoxLimitNumberOfRowsTo")
        Me.CheckBoxLimitNumberOfRowsTo.Name = "CheckBoxLimitNumberOfRowsTo"
        Me.CheckBoxLimitNumberOfRowsTo.UseVisualStyleBackColor = True
        '
        'CheckBoxAddVerticalQuotes
        '
        resources.ApplyResources(Me.CheckBoxAddVerticalQuotes, "CheckBoxAddVerticalQuotes")
        Me.CheckBoxAddVerticalQuotes.Name = "CheckBoxAddVerticalQuotes"
        Me.CheckBoxAddVerticalQuotes.UseVisualStyleBackColor = True
        '
        'LabelSeconds
        '
        resources.ApplyResources(Me.LabelSeconds, "LabelSeconds")
        Me.LabelSeconds.Name = "LabelSeconds"
        '
        'LabelUpdateSeconds
        '
        resources.ApplyResources(Me.LabelUpdateSeconds, "LabelUpdateSeconds")
        Me.LabelUpdateSeconds.Name = "LabelUpdateSeconds"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.cbLanguage)
        Me.Panel4.Controls.Add(Me.lblLanguage)
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.Name = "Panel4"
        '
        'cbLanguage
        '
        Me.cbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLanguage.FormattingEnabled = True
        resources.ApplyResources(Me.cbLanguage, "cbLanguage")
        Me.cbLanguage.Name = "cbLanguage"
        '
        'lblLanguage
        '
        resources.ApplyResources(Me.lblLanguage, "lblLanguage")
        Me.lblLanguage.Name = "lblLanguage"
        '
        'ButtonOff
        '
        Me.ButtonOff.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        resources.ApplyResources(Me.ButtonOff, "ButtonOff")
        Me.ButtonOff.Name = "ButtonOff"
        Me.ButtonOff.UseVisualStyleBackColor = False
        '
        'ButtonOn
        '
        Me.ButtonOn.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ButtonOn.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.ButtonOn, "ButtonOn")
        Me.ButtonOn.Name = "ButtonOn"
        Me.ButtonOn.UseVisualStyleBackColor = False
        '
        'LabelTableStyle
        '
        resources.ApplyResources(Me.LabelTableStyle, "LabelTableStyle")
        Me.LabelTableStyle.Name = "LabelTableStyle"
        '
        'LabelQuotesIndicatorColor
        '
        resources.ApplyResources(Me.LabelQuotesIndicatorColor, "LabelQuotesIndicatorColor")
        Me.LabelQuotesIndicatorColor.Name = "LabelQuotesIndicatorColor"
        '
        'ComboBoxTableStyle
        '
        resources.ApplyResources(Me.ComboBoxTableStyle, "ComboBoxTableStyle")
        Me.ComboBoxTableStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxTableStyle.FormattingEnabled = True
        Me.ComboBoxTableStyle.Name = "ComboBoxTableStyle"
        '
        'TextBoxOutputSheetName
        '
        resources.ApplyResources(Me.TextBoxOutputSheetName, "TextBoxOutputSheetName")
        Me.TextBoxOutputSheetName.Name = "TextBoxOutputSheetName"
        '
        'LabelOutputSheetName
        '
        resources.ApplyResources(Me.LabelOutputSheetName, "LabelOutputSheetName")
        Me.LabelOutputSheetName.Name = "LabelOutputSheetName"
        '
        'btnRestoreDefaultSettings
        '
        resources.ApplyResources(Me.btnRestoreDefaultSettings, "btnRestoreDefaultSettings")
        Me.btnRestoreDefaultSettings.Name = "btnRestoreDefaultSettings"
        Me.btnRestoreDefaultSettings.UseVisualStyleBackColor = True
        '
        'lblDecimalPlaces
        '
        resources.ApplyResources(Me.lblDecimalPlaces, "lblDecimalPlaces")
        Me.lblDecimalPlaces.Name = "lblDecimalPlaces"
        '
        'NumericUpDownPredictionDecimalPlaces
        '
        resources.ApplyResources(Me.NumericUpDownPredictionDecimalPlaces, "NumericUpDownPredictionDecimalPlaces")
        Me.NumericUpDownPredictionDecimalPlaces.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDownPredictionDecimalPlaces.Name = "NumericUpDownPredictionDecimalPlaces"
        Me.NumericUpDownPredictionDecimalPlaces.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.lnkAlphaVantage)
        Me.TabPage3.Controls.Add(Me.Label2)
        Me.TabPage3.Controls.Add(Me.txtApiKey)
        Me.TabPage3.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'lnkAlphaVantage
        '
        resources.ApplyResources(Me.lnkAlphaVantage, "lnkAlphaVantage")
        Me.lnkAlphaVantage.Name = "lnkAlphaVantage"
        Me.lnkAlphaVantage.TabStop = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'txtApiKey
        '
        resources.ApplyResources(Me.txtApiKey, "txtApiKey")
        Me.txtApiKey.Name = "txtApiKey"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog1"
        resources.ApplyResources(Me.OpenFileDialog, "OpenFileDialog")
        '
        'SaveFileDialog
        '
        resources.ApplyResources(Me.SaveFileDialog, "SaveFileDialog")
        '
        'ButtonHelp
        '
        resources.ApplyResources(Me.ButtonHelp, "ButtonHelp")
        Me.ButtonHelp.FlatAppearance.BorderSize = 0
        Me.ButtonHelp.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonHelp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonHelp.Image = Global.RTQuotesXLLibrary.My.Resources.Resources.Help1
        Me.ButtonHelp.Name = "ButtonHelp"
        Me.ButtonHelp.UseVisualStyleBackColor = True
        '
        'RTQuotesXLShortForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ButtonHelp)
        Me.Controls.Add(Me.ButtonStart)
        Me.Controls.Add(Me.TabDownloader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "RTQuotesXLShortForm"
        Me.TabDownloader.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.GroupBoxGorizontal.ResumeLayout(False)
        Me.GroupBoxGorizontal.PerformLayout()
        CType(Me.DataGridViewTickers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.DataGridViewFields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBoxVerticalTapes.ResumeLayout(False)
        Me.GroupBoxVerticalTapes.PerformLayout()
        CType(Me.NumericUpDownLimitRows, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.NumericUpDownPredictionDecimalPlaces, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonStart As System.Windows.Forms.Button
    Friend WithEvents TabDownloader As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents GroupBoxGorizontal As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonExport As System.Windows.Forms.Button
    Friend WithEvents ButtonImport As System.Windows.Forms.Button
    Friend WithEvents DataGridViewTickers As System.Windows.Forms.DataGridView
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents ButtonDeleteAll As System.Windows.Forms.Button
    Friend WithEvents ButtonDelete As System.Windows.Forms.Button
    Friend WithEvents ButtonDown As System.Windows.Forms.Button
    Friend WithEvents ButtonUp As System.Windows.Forms.Button
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridViewFields As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents cbLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents lblLanguage As System.Windows.Forms.Label
    Friend WithEvents ButtonOff As System.Windows.Forms.Button
    Friend WithEvents ButtonOn As System.Windows.Forms.Button
    Friend WithEvents LabelQuotesIndicatorColor As System.Windows.Forms.Label
    Friend WithEvents ComboBoxTableStyle As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxOutputSheetName As System.Windows.Forms.TextBox
    Friend WithEvents LabelOutputSheetName As System.Windows.Forms.Label
    Friend WithEvents btnRestoreDefaultSettings As System.Windows.Forms.Button
    Friend WithEvents lblDecimalPlaces As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownPredictionDecimalPlaces As System.Windows.Forms.NumericUpDown
    Friend WithEvents CD1 As System.Windows.Forms.ColorDialog
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnSymbolLookup As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelCommentDataSource As System.Windows.Forms.Label
    Friend WithEvents ComboBoxSourceOfData As System.Windows.Forms.ComboBox
    Friend WithEvents LabelSourceOfData As System.Windows.Forms.Label
    Friend WithEvents CheckBoxEnableLogging As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxVerticalTapes As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxVerticalOutputSheetName As System.Windows.Forms.TextBox
    Friend WithEvents LabelVerticalOutputSheetName As System.Windows.Forms.Label
    Friend WithEvents CheckBoxFormatConditions As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDownLimitRows As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBoxLimitNumberOfRowsTo As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAddVerticalQuotes As System.Windows.Forms.CheckBox
    Friend WithEvents LabelSeconds As System.Windows.Forms.Label
    Friend WithEvents LabelUpdateSeconds As System.Windows.Forms.Label
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents LabelOutputData As System.Windows.Forms.Label
    Friend WithEvents LabelTableStyle As System.Windows.Forms.Label
    Friend WithEvents ButtonHelp As System.Windows.Forms.Button
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtApiKey As System.Windows.Forms.TextBox
    Friend WithEvents NumericUpDownUpdate As System.Windows.Forms.ComboBox
    Friend WithEvents lnkAlphaVantage As System.Windows.Forms.LinkLabel

End Class
