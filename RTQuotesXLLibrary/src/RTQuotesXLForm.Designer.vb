<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RTQuotesXLForm
    Inherits System.Windows.Forms.Form

    'Для Form переопределяет метод Dispose, чтобы очистить список компонентов.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RTQuotesXLForm))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TabDownloader = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.GroupBoxGorizontal = New System.Windows.Forms.GroupBox()
        Me.ButtonExport = New System.Windows.Forms.Button()
        Me.ButtonCheckedAllToDataGrid = New System.Windows.Forms.Button()
        Me.CheckBoxFormatConditions = New System.Windows.Forms.CheckBox()
        Me.ButtonImport = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumericUpDownLimitRows = New System.Windows.Forms.NumericUpDown()
        Me.CheckBoxLimitNumberOfRowsTo = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAddVerticalQuotes = New System.Windows.Forms.CheckBox()
        Me.DataGridViewTickers = New System.Windows.Forms.DataGridView()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.ButtonDeleteAll = New System.Windows.Forms.Button()
        Me.ButtonDelete = New System.Windows.Forms.Button()
        Me.ButtonDown = New System.Windows.Forms.Button()
        Me.ButtonUp = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btnSymbolLookup = New System.Windows.Forms.LinkLabel()
        Me.LabelCommentDataSource = New System.Windows.Forms.Label()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.LabelUpdateSeconds = New System.Windows.Forms.Label()
        Me.NumericUpDownUpdate = New System.Windows.Forms.NumericUpDown()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.DataGridViewFields = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ComboBoxSourceOfData = New System.Windows.Forms.ComboBox()
        Me.LabelSourceOfData = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.cbLanguage = New System.Windows.Forms.ComboBox()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.GroupBoxLogFile = New System.Windows.Forms.GroupBox()
        Me.RadioButtonFull = New System.Windows.Forms.RadioButton()
        Me.RadioButtonShort = New System.Windows.Forms.RadioButton()
        Me.TextBoxLogSheetName = New System.Windows.Forms.TextBox()
        Me.LabelLogSheetName = New System.Windows.Forms.Label()
        Me.ButtonOff = New System.Windows.Forms.Button()
        Me.ButtonOn = New System.Windows.Forms.Button()
        Me.LabelQuotesIndicatorColor = New System.Windows.Forms.Label()
        Me.LabelVSymbol = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabelSymbol = New System.Windows.Forms.Label()
        Me.TextBoxVerticalOutputSheetName = New System.Windows.Forms.TextBox()
        Me.LabelVerticalOutputSheetName = New System.Windows.Forms.Label()
        Me.ComboBoxTableStyle = New System.Windows.Forms.ComboBox()
        Me.CheckBoxTableStyle = New System.Windows.Forms.CheckBox()
        Me.TextBoxOutputSheetName = New System.Windows.Forms.TextBox()
        Me.LabelOutputSheetName = New System.Windows.Forms.Label()
        Me.btnRestoreDefaultSettings = New System.Windows.Forms.Button()
        Me.lblDecimalPlaces = New System.Windows.Forms.Label()
        Me.NumericUpDownPredictionDecimalPlaces = New System.Windows.Forms.NumericUpDown()
        Me.ButtonStart = New System.Windows.Forms.Button()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.CD1 = New System.Windows.Forms.ColorDialog()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.TabDownloader.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBoxGorizontal.SuspendLayout()
        CType(Me.NumericUpDownLimitRows, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewTickers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.NumericUpDownUpdate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.DataGridViewFields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.GroupBoxLogFile.SuspendLayout()
        CType(Me.NumericUpDownPredictionDecimalPlaces, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabDownloader
        '
        resources.ApplyResources(Me.TabDownloader, "TabDownloader")
        Me.TabDownloader.Controls.Add(Me.TabPage1)
        Me.TabDownloader.Controls.Add(Me.TabPage2)
        Me.TabDownloader.Controls.Add(Me.TabPage4)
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
        Me.GroupBoxGorizontal.Controls.Add(Me.ButtonExport)
        Me.GroupBoxGorizontal.Controls.Add(Me.ButtonCheckedAllToDataGrid)
        Me.GroupBoxGorizontal.Controls.Add(Me.CheckBoxFormatConditions)
        Me.GroupBoxGorizontal.Controls.Add(Me.ButtonImport)
        Me.GroupBoxGorizontal.Controls.Add(Me.Label2)
        Me.GroupBoxGorizontal.Controls.Add(Me.NumericUpDownLimitRows)
        Me.GroupBoxGorizontal.Controls.Add(Me.CheckBoxLimitNumberOfRowsTo)
        Me.GroupBoxGorizontal.Controls.Add(Me.CheckBoxAddVerticalQuotes)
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
        'ButtonExport
        '
        resources.ApplyResources(Me.ButtonExport, "ButtonExport")
        Me.ButtonExport.Name = "ButtonExport"
        Me.ButtonExport.UseVisualStyleBackColor = True
        '
        'ButtonCheckedAllToDataGrid
        '
        resources.ApplyResources(Me.ButtonCheckedAllToDataGrid, "ButtonCheckedAllToDataGrid")
        Me.ButtonCheckedAllToDataGrid.Name = "ButtonCheckedAllToDataGrid"
        Me.ButtonCheckedAllToDataGrid.UseVisualStyleBackColor = True
        '
        'CheckBoxFormatConditions
        '
        resources.ApplyResources(Me.CheckBoxFormatConditions, "CheckBoxFormatConditions")
        Me.CheckBoxFormatConditions.Name = "CheckBoxFormatConditions"
        Me.CheckBoxFormatConditions.UseVisualStyleBackColor = True
        '
        'ButtonImport
        '
        resources.ApplyResources(Me.ButtonImport, "ButtonImport")
        Me.ButtonImport.Name = "ButtonImport"
        Me.ButtonImport.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'NumericUpDownLimitRows
        '
        resources.ApplyResources(Me.NumericUpDownLimitRows, "NumericUpDownLimitRows")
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
        'DataGridViewTickers
        '
        resources.ApplyResources(Me.DataGridViewTickers, "DataGridViewTickers")
        Me.DataGridViewTickers.BackgroundColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTickers.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridViewTickers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTickers.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewTickers.Name = "DataGridViewTickers"
        '
        'lblCount
        '
        resources.ApplyResources(Me.lblCount, "lblCount")
        Me.lblCount.Name = "lblCount"
        '
        'ButtonDeleteAll
        '
        resources.ApplyResources(Me.ButtonDeleteAll, "ButtonDeleteAll")
        Me.ButtonDeleteAll.Image = My.Resources.Resources.Del
        Me.ButtonDeleteAll.Name = "ButtonDeleteAll"
        Me.ButtonDeleteAll.UseVisualStyleBackColor = True
        '
        'ButtonDelete
        '
        resources.ApplyResources(Me.ButtonDelete, "ButtonDelete")
        Me.ButtonDelete.Image = My.Resources.Resources.Del
        Me.ButtonDelete.Name = "ButtonDelete"
        Me.ButtonDelete.UseVisualStyleBackColor = True
        '
        'ButtonDown
        '
        resources.ApplyResources(Me.ButtonDown, "ButtonDown")
        Me.ButtonDown.Image = My.Resources.Resources.Down
        Me.ButtonDown.Name = "ButtonDown"
        Me.ButtonDown.UseVisualStyleBackColor = True
        '
        'ButtonUp
        '
        resources.ApplyResources(Me.ButtonUp, "ButtonUp")
        Me.ButtonUp.Image = My.Resources.Resources.Up
        Me.ButtonUp.Name = "ButtonUp"
        Me.ButtonUp.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.btnSymbolLookup)
        Me.TabPage2.Controls.Add(Me.LabelCommentDataSource)
        Me.TabPage2.Controls.Add(Me.TableLayoutPanel3)
        Me.TabPage2.Controls.Add(Me.ComboBoxSourceOfData)
        Me.TabPage2.Controls.Add(Me.LabelSourceOfData)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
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
        'TableLayoutPanel3
        '
        resources.ApplyResources(Me.TableLayoutPanel3, "TableLayoutPanel3")
        Me.TableLayoutPanel3.Controls.Add(Me.Panel2, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.LabelUpdateSeconds)
        Me.Panel2.Controls.Add(Me.NumericUpDownUpdate)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'LabelUpdateSeconds
        '
        resources.ApplyResources(Me.LabelUpdateSeconds, "LabelUpdateSeconds")
        Me.LabelUpdateSeconds.Name = "LabelUpdateSeconds"
        '
        'NumericUpDownUpdate
        '
        Me.NumericUpDownUpdate.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.NumericUpDownUpdate, "NumericUpDownUpdate")
        Me.NumericUpDownUpdate.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.NumericUpDownUpdate.Name = "NumericUpDownUpdate"
        Me.NumericUpDownUpdate.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.DataGridViewFields)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'DataGridViewFields
        '
        Me.DataGridViewFields.AllowUserToAddRows = False
        Me.DataGridViewFields.AllowUserToDeleteRows = False
        resources.ApplyResources(Me.DataGridViewFields, "DataGridViewFields")
        Me.DataGridViewFields.BackgroundColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewFields.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewFields.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewFields.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewFields.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewFields.Name = "DataGridViewFields"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewFields.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        '
        'Column1
        '
        Me.Column1.Frozen = True
        resources.ApplyResources(Me.Column1, "Column1")
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'ComboBoxSourceOfData
        '
        resources.ApplyResources(Me.ComboBoxSourceOfData, "ComboBoxSourceOfData")
        Me.ComboBoxSourceOfData.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSourceOfData.FormattingEnabled = True
        Me.ComboBoxSourceOfData.Items.AddRange(New Object() {resources.GetString("ComboBoxSourceOfData.Items"), resources.GetString("ComboBoxSourceOfData.Items1"), resources.GetString("ComboBoxSourceOfData.Items2")})
        Me.ComboBoxSourceOfData.Name = "ComboBoxSourceOfData"
        '
        'LabelSourceOfData
        '
        resources.ApplyResources(Me.LabelSourceOfData, "LabelSourceOfData")
        Me.LabelSourceOfData.Name = "LabelSourceOfData"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Panel4)
        Me.TabPage4.Controls.Add(Me.GroupBoxLogFile)
        Me.TabPage4.Controls.Add(Me.ButtonOff)
        Me.TabPage4.Controls.Add(Me.ButtonOn)
        Me.TabPage4.Controls.Add(Me.LabelQuotesIndicatorColor)
        Me.TabPage4.Controls.Add(Me.LabelVSymbol)
        Me.TabPage4.Controls.Add(Me.Label1)
        Me.TabPage4.Controls.Add(Me.LabelSymbol)
        Me.TabPage4.Controls.Add(Me.TextBoxVerticalOutputSheetName)
        Me.TabPage4.Controls.Add(Me.LabelVerticalOutputSheetName)
        Me.TabPage4.Controls.Add(Me.ComboBoxTableStyle)
        Me.TabPage4.Controls.Add(Me.CheckBoxTableStyle)
        Me.TabPage4.Controls.Add(Me.TextBoxOutputSheetName)
        Me.TabPage4.Controls.Add(Me.LabelOutputSheetName)
        Me.TabPage4.Controls.Add(Me.btnRestoreDefaultSettings)
        Me.TabPage4.Controls.Add(Me.lblDecimalPlaces)
        Me.TabPage4.Controls.Add(Me.NumericUpDownPredictionDecimalPlaces)
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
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
        'GroupBoxLogFile
        '
        Me.GroupBoxLogFile.Controls.Add(Me.RadioButtonFull)
        Me.GroupBoxLogFile.Controls.Add(Me.RadioButtonShort)
        Me.GroupBoxLogFile.Controls.Add(Me.TextBoxLogSheetName)
        Me.GroupBoxLogFile.Controls.Add(Me.LabelLogSheetName)
        resources.ApplyResources(Me.GroupBoxLogFile, "GroupBoxLogFile")
        Me.GroupBoxLogFile.Name = "GroupBoxLogFile"
        Me.GroupBoxLogFile.TabStop = False
        '
        'RadioButtonFull
        '
        resources.ApplyResources(Me.RadioButtonFull, "RadioButtonFull")
        Me.RadioButtonFull.Name = "RadioButtonFull"
        Me.RadioButtonFull.UseVisualStyleBackColor = True
        '
        'RadioButtonShort
        '
        resources.ApplyResources(Me.RadioButtonShort, "RadioButtonShort")
        Me.RadioButtonShort.Checked = True
        Me.RadioButtonShort.Name = "RadioButtonShort"
        Me.RadioButtonShort.TabStop = True
        Me.RadioButtonShort.UseVisualStyleBackColor = True
        '
        'TextBoxLogSheetName
        '
        resources.ApplyResources(Me.TextBoxLogSheetName, "TextBoxLogSheetName")
        Me.TextBoxLogSheetName.Name = "TextBoxLogSheetName"
        '
        'LabelLogSheetName
        '
        resources.ApplyResources(Me.LabelLogSheetName, "LabelLogSheetName")
        Me.LabelLogSheetName.Name = "LabelLogSheetName"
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
        Me.ButtonOn.BackColor = System.Drawing.Color.Green
        Me.ButtonOn.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.ButtonOn, "ButtonOn")
        Me.ButtonOn.Name = "ButtonOn"
        Me.ButtonOn.UseVisualStyleBackColor = False
        '
        'LabelQuotesIndicatorColor
        '
        resources.ApplyResources(Me.LabelQuotesIndicatorColor, "LabelQuotesIndicatorColor")
        Me.LabelQuotesIndicatorColor.Name = "LabelQuotesIndicatorColor"
        '
        'LabelVSymbol
        '
        Me.LabelVSymbol.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.LabelVSymbol, "LabelVSymbol")
        Me.LabelVSymbol.Name = "LabelVSymbol"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'LabelSymbol
        '
        Me.LabelSymbol.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.LabelSymbol, "LabelSymbol")
        Me.LabelSymbol.Name = "LabelSymbol"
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
        'ComboBoxTableStyle
        '
        Me.ComboBoxTableStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxTableStyle.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxTableStyle, "ComboBoxTableStyle")
        Me.ComboBoxTableStyle.Name = "ComboBoxTableStyle"
        '
        'CheckBoxTableStyle
        '
        resources.ApplyResources(Me.CheckBoxTableStyle, "CheckBoxTableStyle")
        Me.CheckBoxTableStyle.Checked = True
        Me.CheckBoxTableStyle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTableStyle.Name = "CheckBoxTableStyle"
        Me.CheckBoxTableStyle.UseVisualStyleBackColor = True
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
        Me.btnRestoreDefaultSettings.MinimumSize = New System.Drawing.Size(178, 23)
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
        '
        'ButtonStart
        '
        resources.ApplyResources(Me.ButtonStart, "ButtonStart")
        Me.ButtonStart.Name = "ButtonStart"
        Me.ButtonStart.UseVisualStyleBackColor = True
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
        'RTQuotesXLForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ButtonStart)
        Me.Controls.Add(Me.TabDownloader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "RTQuotesXLForm"
        Me.TabDownloader.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.GroupBoxGorizontal.ResumeLayout(False)
        Me.GroupBoxGorizontal.PerformLayout()
        CType(Me.NumericUpDownLimitRows, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewTickers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.NumericUpDownUpdate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.DataGridViewFields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.GroupBoxLogFile.ResumeLayout(False)
        Me.GroupBoxLogFile.PerformLayout()
        CType(Me.NumericUpDownPredictionDecimalPlaces, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabDownloader As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents GroupBoxGorizontal As System.Windows.Forms.GroupBox
    Friend WithEvents DataGridViewTickers As System.Windows.Forms.DataGridView
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents ButtonDeleteAll As System.Windows.Forms.Button
    Friend WithEvents ButtonDelete As System.Windows.Forms.Button
    Friend WithEvents ButtonDown As System.Windows.Forms.Button
    Friend WithEvents ButtonUp As System.Windows.Forms.Button
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ComboBoxSourceOfData As System.Windows.Forms.ComboBox
    Friend WithEvents LabelSourceOfData As System.Windows.Forms.Label
    Friend WithEvents ButtonStart As System.Windows.Forms.Button
    Friend WithEvents NumericUpDownUpdate As System.Windows.Forms.NumericUpDown
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TextBoxVerticalOutputSheetName As System.Windows.Forms.TextBox
    Friend WithEvents LabelVerticalOutputSheetName As System.Windows.Forms.Label
    Friend WithEvents ComboBoxTableStyle As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxTableStyle As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxOutputSheetName As System.Windows.Forms.TextBox
    Friend WithEvents LabelOutputSheetName As System.Windows.Forms.Label
    Friend WithEvents btnRestoreDefaultSettings As System.Windows.Forms.Button
    Friend WithEvents lblLanguage As System.Windows.Forms.Label
    Friend WithEvents cbLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents lblDecimalPlaces As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownPredictionDecimalPlaces As System.Windows.Forms.NumericUpDown
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents NumericUpDownLimitRows As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBoxLimitNumberOfRowsTo As CheckBox
    Friend WithEvents CheckBoxAddVerticalQuotes As CheckBox
    Friend WithEvents LabelVSymbol As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents LabelSymbol As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents ErrorProvider As ErrorProvider
    Friend WithEvents TextBoxLogSheetName As TextBox
    Friend WithEvents LabelLogSheetName As Label
    Friend WithEvents ButtonOff As Button
    Friend WithEvents ButtonOn As Button
    Friend WithEvents LabelQuotesIndicatorColor As Label
    Friend WithEvents CD1 As ColorDialog
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents GroupBoxLogFile As GroupBox
    Friend WithEvents RadioButtonFull As RadioButton
    Friend WithEvents RadioButtonShort As RadioButton
    Friend WithEvents ButtonImport As Button
    Friend WithEvents OpenFileDialog As OpenFileDialog
    Friend WithEvents LabelUpdateSeconds As Label
    Friend WithEvents Panel4 As Panel
    Friend WithEvents CheckBoxFormatConditions As CheckBox
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents DataGridViewFields As DataGridView
    Friend WithEvents ButtonCheckedAllToDataGrid As Button
    Friend WithEvents ButtonExport As Button
    Friend WithEvents SaveFileDialog As SaveFileDialog
    Friend WithEvents LabelCommentDataSource As Label
    Friend WithEvents btnSymbolLookup As System.Windows.Forms.LinkLabel
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
